/*
 * Shows the EtherCAT configuration held by the shared application instance as a tree: one
 * top-level node per device, with that device's slaves listed beneath it. Commands from the
 * right-click menus and from double-clicks change the configuration through the instance and then
 * call UpdateTreeView. That refresh reuses existing nodes and rebuilds the image list, so tree
 * positions and image keys always match the current configuration. Editing goes to a DeviceEditor
 * that is supplied from outside. Project files (.ecc) and ENI XML files are read and written
 * through the configuration's own stream methods, and the last opened or saved project path is
 * remembered for later saves.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Drawing;

using EcCore;

using EcEniEngine;
using DY.Core.Forms;

namespace Evmenex.DMCMotion.EtherCAT
{
    public partial class ProjectExplorerControl : UserControl
    {
        #region Properties
        /// <summary>
        /// Stays null until SetDeviceEditor is called; DoEdit does nothing while it is null.
        /// </summary>
        private DeviceEditor _DeviceEditor = null;
        /// <summary>
        /// Holds the click count of the latest mouse-down. The expand and collapse handlers read it
        /// to tell a double-click apart from a single click.
        /// </summary>
        private int _MouseClickNum = 0;
        /// <summary>
        /// Set by a successful open or by the first save dialog. Once set, SaveProject writes to it
        /// without asking again.
        /// </summary>
        private string _ProjectPath = null;

        /// <summary>
        /// Hidden from the designer property grid. The value lives in the static EtherCATContext,
        /// so it may be null until InitAppInstance has run.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public EcCore.EcAppInstance AppInstance
        {
            get { return EtherCATContext.AppInstance; }
        }

        public DeviceEditor DeviceEditor
        {
            get { return _DeviceEditor; }
        }
        #endregion

        #region Constructor
        public ProjectExplorerControl()
        {
            InitializeComponent();
        }
        #endregion

        #region Override
        /// <summary>
        /// The app instance is created before base.OnLoad because base.OnLoad raises Load, and the
        /// Load handler reads AppInstance.Configuration. The tree is refreshed once more after
        /// Load, in case no default master was added.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            EtherCATContext.InitAppInstance();

            base.OnLoad(e);

            UpdateTreeView();
        }
        #endregion

        #region Events
        private void ProjectExplorerControl_Load(object sender, EventArgs e)
        {
            // An empty configuration gets one master, so the tree is never blank on first show
            // when an EMI is available.
            if (AppInstance.Configuration.Devices.Count <= 0)
            {
                AddDefaultMaster();
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Hook for subclasses. DoEdit calls it just before reading the editor, so an override can
        /// create or show the editor here. The base version does nothing.
        /// </summary>
        protected virtual void ShowDeviceEditorForm()
        {
        }

        protected virtual DeviceEditor GetDeviceEditor()
        {
            return _DeviceEditor;
        }

        public void SetDeviceEditor(DeviceEditor editor)
        {
            _DeviceEditor = editor;
        }

        /// <summary>
        /// 刷新树形视图到最佳状态
        /// </summary>
        public void UpdateTreeView()
        {
            // With no app instance, the tree is emptied. The image list is left untouched in that
            // case.
            TreeView tv = this.treeView1;
            if (this.AppInstance == null)
            {
                tv.Nodes.Clear();
                return;
                    
            }

            // Every device and slave image is added again below under keys built from tree
            // positions, so the old entries are dropped first.
            this.imageList1.Images.Clear();

            EcConfiguration configuration = AppInstance.Configuration;
            // Null entries in the configuration are skipped. Node index i therefore matches
            // position i in this filtered list, not the raw configuration index.
            List<EcDevice> devices = new List<EcDevice>();
            for (int i = 0; i < configuration.Devices.Count; i++)
            {
                EcDevice device = configuration.Devices[i];
                if (device != null)
                {
                    devices.Add(device);
                }
            }

            // Existing nodes are kept and only the surplus is trimmed or the shortfall added, so
            // their child nodes carry over. Example: 3 nodes and 1 device gives num = 2, and the
            // last two nodes are removed.
            int num = tv.Nodes.Count - devices.Count;
            if (num > 0)
            {
                for (int i = 0; i < num; i++)
                {
                    tv.Nodes.RemoveAt(tv.Nodes.Count - 1);
                }
            }
            else if (num < 0)
            {
                num = -num;
                for (int i = 0; i < num; i++)
                {
                    TreeNode node = new TreeNode();
                    tv.Nodes.Add(node);
                }
            }
            for (int i = 0; i < devices.Count; i++)
            {
                EcDevice device = devices[i];
                TreeNode node = tv.Nodes[i];
                node.Tag = device;
                node.Text = device.Name ?? "Device";

                // The device icon comes from the EMI's 16x14 image bytes. If they cannot be turned
                // into an image, the built-in resource is used instead.
                byte[] bytes = device.Emi.ImageData16X14;
                Image image = Utility.ArrayToImage(bytes);
                if (image == null)
                {
                    image = Evmenex.DMCMotion.EtherCAT.Properties.Resources.at;
                }
                // Device keys are the bare index, such as "0". Slave keys always contain an
                // underscore, so the two kinds never collide.
                string key = string.Format("{0}", i);
                this.imageList1.Images.Add(key, image);
                node.ImageKey = key;
                node.SelectedImageKey = key;
                UpdateTreeViewNodeDevice(node);
            }
        }
        private void UpdateTreeViewNodeDevice(TreeNode node)
        {
            // Assumes the node's Tag is an EcDevice. Enabled slaves come first. Then each disabled
            // group follows as its head and then its children. Example: slaves A, B plus a
            // disabled group with head C and child D gives child order A, B, C, D.
            EcDevice device = node.Tag as EcDevice;
            List<EcSlave> devSlaves = new List<EcSlave>();
            devSlaves.AddRange(device.Slaves);
            foreach (EcDevice.DisabledSlave dSlave in device.DisabledSlaves)
            {
                devSlaves.Add(dSlave.Head);
                devSlaves.AddRange(dSlave.Children);
            }
            this.AppendTreeViewNodeSlaves(node, devSlaves);
        }
        private void AppendTreeViewNodeSlaves(TreeNode pnode, List<EcSlave> slaves)
        {
            // Uses the same trim-or-pad reuse as UpdateTreeView, applied to the child nodes of one
            // device.
            int num = pnode.Nodes.Count - slaves.Count;
            if (num > 0)
            {
                for (int i = 0; i < num; i++)
                {
                    pnode.Nodes.RemoveAt(pnode.Nodes.Count - 1);
                }
            }
            else if (num < 0)
            {
                num = -num;
                for (int i = 0; i < num; i++)
                {
                    TreeNode node = new TreeNode();
                    pnode.Nodes.Add(node);
                }
            }
            for (int i = 0; i < slaves.Count; i++)
            {
                EcSlave slave = slaves[i];
                TreeNode node = pnode.Nodes[i];
                node.Tag = slave;
                // The display name is preferred, and an unnamed root slave gets a fixed label.
                // When neither applies, the node keeps whatever text it had before.
                if (!string.IsNullOrEmpty(slave.DisplayName))
                {
                    node.Text = slave.DisplayName;
                }
                else if (slave.IsRootSlave)
                {
                    node.Text = "EtherCAT-Master";
                }

                // The built-in icon is used unless the slave has icon bytes. If those bytes cannot
                // be converted, the built-in icon is kept.
                Bitmap icon = Evmenex.DMCMotion.EtherCAT.Properties.Resources.ecat;
                if (slave != null && slave.EniSlave!=null && slave.EniSlave.IconAsBytes!=null)
                {
                    byte[] bytes = slave.EniSlave.IconAsBytes;
                    icon = Utility.ArrayToImage(bytes) ?? Evmenex.DMCMotion.EtherCAT.Properties.Resources.ecat;
                }
                // The key combines the device node's index and the slave's position. Example: the
                // third slave under the first device gets "0_2".
                string key = string.Format("{0}_{1}", pnode.Index, i);
                this.imageList1.Images.Add(key, icon);
                node.ImageKey = key;
                node.SelectedImageKey = key;

                // Disabled slaves are shown in gray. Reused nodes are reset to black so an earlier
                // gray does not stick.
                if (slave.IsDisabled)
                {
                    node.ForeColor = Color.Gray;
                }
                else
                {
                    node.ForeColor = Color.Black;
                }
            }
        }
        /// <summary>
        /// 节点的显示文本刷新
        /// </summary>
        internal void RefreshNodeText(TreeNode node)
        {
            // Only the text is updated; the icon and the child nodes are left as they are. Device
            // nodes fall back to "Device" like UpdateTreeView does. Slave nodes take DisplayName
            // as is, even when it is empty.
            if (node.Tag is EcDevice)
            {
                EcDevice d = node.Tag as EcDevice;
                node.Text = d.Name ?? "Device";
            }
            else if (node.Tag is EcSlave)
            {
                EcSlave slave = node.Tag as EcSlave;
                node.Text = slave.DisplayName;
            }
        }
        internal void RefreshNodeText()
        {
            // Does nothing when no node is selected.
            if (treeView1.SelectedNode == null) return;

            this.RefreshNodeText(treeView1.SelectedNode);
        }

        public EcDevice AddDevice(EcEmi emi, string name)
        {
            // The device is built from the EMI by the configuration and then added to it. A null
            // or empty name keeps whatever name CreateDevice gave it.
            EcDevice dev = this.AppInstance.Configuration.CreateDevice(emi);
            if (!string.IsNullOrEmpty(name))
            {
                dev.Name = name;
            }
            AppInstance.Configuration.AddDevice(dev);
            this.UpdateTreeView();
            return dev;
        }
        public EcSlave AppendSlave(EcDevice device, uint vendorId, uint productCode, uint revisionNo)
        {
            // The slave is identified by vendor id, product code and revision. It is added to the
            // end of the device's slave list before the tree is refreshed.
            EcSlave slave = device.CreateSlave(vendorId, productCode, revisionNo);
            device.AddSlave(slave);
            this.UpdateTreeView();
            return slave;
        }
        /// <summary>
        /// 添加一个缺省Master
        /// </summary>
        protected void AddDefaultMaster()
        {
            // Picks the first available EMI and uses its description as the device name. Nothing
            // is added when the list is empty.
            List<EcEmi> masters = this.AppInstance.EmiManager.Emis;
            if (masters.Count <= 0) return;

            EcEmi emi = masters[0];
            AddDevice(emi, emi.Description);
        }
        protected void AddMaster()
        {
            // The dialog picks the EMI and the name. The device is only added when the dialog
            // returns OK.
            MasterAddForm form = new MasterAddForm(this.AppInstance);
            DialogResult dlgret = form.ShowDialog();
            if (dlgret == DialogResult.OK)
            {
                EcDevice dev = AddDevice(form.Emi, form.EmiName);
            }

        }
        protected bool CanRemoveMaster(EcSlave slave)
        {
            // Only an enabled root slave qualifies, which is what GetSelectedSlave returns for a
            // device node.
            if (slave == null || slave.IsDisabled) return false;
            return slave.IsRootSlave;
        }
        /// <summary>
        /// 移除
        /// </summary>
        protected void RemoveMaster()
        {
            TreeNode node = this.treeView1.SelectedNode;
            // Only device nodes can be removed this way. The user must confirm before the device
            // leaves the configuration.
            if (!(node.Tag is EcDevice)) return;

            EcDevice dev = node.Tag as EcDevice;
            string quest = string.Format("是否移除主站设备:{0}?", dev.Name);
            if (!MessageBoxEx.ShowSystemQuestion(quest))
            {
                return;
            }
            
            AppInstance.Configuration.RemoveDevice(dev);
            this.UpdateTreeView();
        }

        /// <summary>
        /// 获取当前选中从站
        /// </summary>
        protected EcSlave GetSelectedSlave()
        {
            // A device node maps to its root slave, so the menus treat a device and its master the
            // same way. A node whose Tag is neither kind yields null.
            TreeNode node = this.treeView1.SelectedNode;
            if (node == null)
            {
                return null;
            }

            EcSlave slave = null;
            if (node.Tag is EcDevice)
            {
                EcDevice dev = node.Tag as EcDevice;
                slave = dev.RootSlave;
            }
            else if (node.Tag is EcSlave)
            {
                slave = node.Tag as EcSlave;
            }
            return slave;
        }
        protected bool CanAppend(EcSlave slave)
        {
            if (slave == null || slave.IsDisabled) return false;

            // Appending is allowed either by the slave's own rules or through an MDP slot.
            return slave.CanAppendSlaves() || CanMdpAppend(slave);
        }
        protected bool CanMdpAppend(EcSlave slave)
        {
            if (slave == null || slave.IsDisabled) return false;

            EcSlaveCfgMdp cfgMdp = null;
            // Only slaves with the MDP feature qualify. Their MDP data must exist and
            // GetLastUsedSlotIdx must return -1.
            if (slave.IsSupportedByEniSlave(EcEniEngine.EcEniSlave.EFeature.MDP))
            {
                cfgMdp = slave.MdpData;
            }
            else
            {
                return false;
            }
            return cfgMdp != null && cfgMdp.GetLastUsedSlotIdx() == -1;
        }
        protected void Append()
        {
            EcSlave slave = this.GetSelectedSlave();
            if (slave == null)
            {
                MessageBoxEx.ShowErrorMessage("请先选择设备!");
                return;
            }
            // The master's slave limit is only checked for a normal append. An MDP append skips
            // that check and passes the first slot to the dialog.
            if (!CanMdpAppend(slave))
            {
                if (!CheckMaxSlaveCount(slave, 1, false))
                {
                    return;
                }
            }
            EcSlaveCfgMdp.Slot slot = null;
            if (CanMdpAppend(slave))
            {
                slot = slave.MdpData.Slots[0];
            }
            // The dialog adds the slave itself. This method only refreshes the tree when the
            // dialog returns OK.
            SlaveAddForm form = new SlaveAddForm(this.AppInstance, SlaveAddForm.EMode.ESlaveSelectAppend, slave, slot);
            DialogResult dlgret = form.ShowDialog();
            if (dlgret == DialogResult.OK)
            {
                UpdateTreeView();
            }
        }
        protected bool CanInsert(EcSlave slave)
        {
            if (slave == null || slave.IsDisabled) return false;

            return slave.CanInsertAfterSlaves();
        }
        protected void Insert()
        {
            EcSlave slave = this.GetSelectedSlave();
            if (slave == null)
            {
                MessageBoxEx.ShowErrorMessage("请先选择设备!");
                return;
            }
            // Unlike Append, the slave limit is always checked here. Example: a limit of 8 with 8
            // slaves present stops the insert before the dialog opens.
            if (!CheckMaxSlaveCount(slave, 1, false)) return;

            SlaveAddForm form = new SlaveAddForm(this.AppInstance, SlaveAddForm.EMode.ESlaveSelectInsert, slave, null);
            DialogResult dlgret = form.ShowDialog();
            if (dlgret == DialogResult.OK)
            {
                UpdateTreeView();
            }
        }
        protected bool CanRemove(EcSlave slave)
        {
            // Root slaves, disabled slaves and LinkedCopyLinkSlave slaves cannot be removed. Every
            // slave that GetSlaveToRemove reports must also pass the same checks. A null set
            // blocks removal; an empty set allows it.
            if (slave == null || slave.IsDisabled) return false;
            if (slave.LinkedCopyLinkSlave) return false;
            if (slave.IsRootSlave) return false;
            IEnumerable<EcSlave> coll = slave.GetSlaveToRemove();
            if (coll == null) return false;
            foreach (EcSlave subSlave in coll)
            {
                if (subSlave.IsDisabled) return false;
                if (subSlave.LinkedCopyLinkSlave) return false;
            }
            return true;
        }
        protected void Remove(bool skipAskUser = false)
        {
            EcSlave slave = this.GetSelectedSlave();
            if (slave == null)
            {
                return;
            }
            // The confirmation dialog is skipped only when the caller passes skipAskUser.
            if (!skipAskUser)
            {
                SlaveDeleteForm form = new SlaveDeleteForm(slave);
                DialogResult dlgret = form.ShowDialog();
                if (dlgret != DialogResult.OK)
                {
                    return;
                }
            }
            slave.Device.RemoveSlave(slave, false);
            UpdateTreeView();
        }

        private void treeView1_BeforeCollapse(object sender, TreeViewCancelEventArgs e)
        {
            // On a double-click the count is 2 or more, so the expand or collapse is cancelled.
            // The node stays as it was while the double-click opens the editor.
            if (this._MouseClickNum > 1)
            {
                e.Cancel = true;
            }
        }
        private void treeView1_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            if (this._MouseClickNum > 1)
            {
                e.Cancel = true;
            }
        }
        private void treeView1_MouseDown(object sender, MouseEventArgs e)
        {
            // The click count is stored on every button, because the expand and collapse handlers
            // that follow read it.
            this._MouseClickNum = e.Clicks;
            if (e.Button == MouseButtons.Right)
            {
                // Right-clicking selects the node under the cursor, so the menu and
                // GetSelectedSlave act on that node rather than on the previous selection.
                TreeViewHitTestInfo hti=treeView1.HitTest(e.Location);
                if (hti.Node != null)
                {
                    treeView1.SelectedNode = hti.Node;
                }

                // An empty tree gets the small menu with only open-project and add-master. Any
                // other tree gets the full menu, swapped in before the menu appears.
                if (treeView1.Nodes.Count <= 0)
                {
                    treeView1.ContextMenuStrip = this.contextMenuStrip2;
                }
                else
                {
                    treeView1.ContextMenuStrip = this.contextMenuStrip1;
                }
            }
        }
        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            // With no device or slave selected, the menu is not shown at all.
            EcSlave slave = this.GetSelectedSlave();
            if (slave == null)
            {
                e.Cancel = true;
                return;
            }
            this.toolStripMenuItem_masterremove.Visible = CanRemoveMaster(slave);
            this.toolStripMenuItem_slaveappend.Visible = CanAppend(slave);
            this.toolStripMenuItem_slaveinsert.Visible = CanInsert(slave);
            this.toolStripMenuItem_slaveremove.Visible = CanRemove(slave);
            this.toolStripMenuItem_masteradd.Visible = false;
            // For a master, the edit item reads "edit master", and scan and the ENI group are
            // shown. For any other slave, the item reads "edit slave" and the debug submenu is
            // shown.
            if (slave.IsRootSlave)
            {
                toolStripMenuItem_scan.Visible = true;

                toolStripMenuItem_edit.Text = "编辑主站";
                toolStripSeparator3.Visible = true;
                toolStripMenuItem_eni_exp.Visible = true;
                toolStripMenuItem_eni_imp.Visible = true;
                toolStripMenuItem_test.Visible = false;
            }
            else
            {
                toolStripMenuItem_scan.Visible = false;
                toolStripMenuItem_edit.Text = "编辑从站";
                toolStripSeparator3.Visible = false;
                toolStripMenuItem_eni_exp.Visible = false;
                toolStripMenuItem_eni_imp.Visible = false;
                toolStripMenuItem_test.Visible = true;
            }

            // Whichever branch ran above, these items and the remove-master item end up hidden
            // each time this menu opens.
            toolStripMenuItem_eni_exp.Visible = false;
            toolStripMenuItem_eni_imp.Visible = false;
            toolStripMenuItem_project_open.Visible = false;
            toolStripMenuItem_project_open1.Visible = false;
            toolStripMenuItem_project_close.Visible = false;
            toolStripMenuItem_project_save.Visible = false;
            toolStripMenuItem_project_saveas.Visible = false;
            toolStripMenuItem_eni_upload.Visible = false;
            toolStripMenuItem_eni_download.Visible = false;

            toolStripMenuItem_masterremove.Visible = false;
        }
        private void toolStripMenuItem_masteradd_Click(object sender, EventArgs e)
        {
            AddMaster();
        }
        private void toolStripMenuItem_masterremove_Click(object sender, EventArgs e)
        {
            RemoveMaster();
        }
        private void toolStripMenuItem_slaveappend_Click(object sender, EventArgs e)
        {
            Append();
        }
        private void toolStripMenuItem_slaveinsert_Click(object sender, EventArgs e)
        {
            Insert();
        }
        private void toolStripMenuItem_slaveremove_Click(object sender, EventArgs e)
        {
            Remove();
        }
        private void toolStripMenuItem_edit_Click(object sender, EventArgs e)
        {
            // Both this item and a double-click go through DoEdit, and both need a selected node.
            if (treeView1.SelectedNode != null)
            {
                DoEdit();
            }
        }
        private void toolStripMenuItem_eni_exp_Click(object sender, EventArgs e)
        {
            TreeNode node = this.treeView1.SelectedNode;
            if (node == null) return;

            // ENI export only works from a device node. Slave nodes do nothing here.
            EcDevice dev = node.Tag as EcDevice;
            if (dev == null) return;

            SaveFileDialog dlg = new SaveFileDialog();
            dlg.Filter = "xml|*.xml";
            dlg.FileName = "eni.xml";
            DialogResult dlgret = dlg.ShowDialog();
            if (dlgret != DialogResult.OK) return;

            // The result of the export is not checked, so a failed write gives the user no
            // message.
            this.GenerateEni(dev, dlg.FileName);
            return;
        }
        private void toolStripMenuItem_eni_imp_Click(object sender, EventArgs e)
        {
            TreeNode node = this.treeView1.SelectedNode;
            if (node == null) return;

            EcDevice dev = node.Tag as EcDevice;
            if (dev == null) return;

            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = "xml|*.xml";
            dlg.FileName = "eni.xml";
            DialogResult dlgret = dlg.ShowDialog();
            if (dlgret != DialogResult.OK)
            {
                return;
            }
            string filename = dlg.FileName;
            // After the import, only this device's slave children are rebuilt. The device node's
            // own text and icon are left as they were.
            this.ImportEni(dev, filename);
            UpdateTreeViewNodeDevice(node);
            return;
        }
        private void treeView1_DoubleClick(object sender, EventArgs e)
        {
            if (treeView1.SelectedNode != null)
            {
                DoEdit();
            }
        }
        private void treeView1_MouseClick(object sender, MouseEventArgs e)
        {
            // Selects the node under the cursor again when the right button is released, matching
            // the selection made on mouse-down.
            if (e.Button == MouseButtons.Right)
            {
                TreeViewHitTestInfo hti = treeView1.HitTest(e.Location);
                if (hti.Node != null)
                {
                    treeView1.SelectedNode = hti.Node;
                }
            }
        }
        #endregion
        /// <summary>
        /// 检查节点是否超出Master支持的最大从站设备数
        /// </summary>
        public static bool CheckMaxSlaveCount(EcSlave slave, int slavesToAdd, bool ignoreCurrentCount = false)
        {
            // The limit comes from the MaxSlaveCount entry of the master group in the device's
            // EMI. int.Parse throws if that value is not an integer.
            EcDevice dev = slave.Device;
            int maxSlvCnt = int.Parse(dev.Emi.MasterGrp["MaxSlaveCount"].Value);
            // A limit of zero or less means there is no limit.
            if (maxSlvCnt <= 0) return true;

            // Example: a limit of 10 with 9 current slaves allows 1 more, since 10 is not greater
            // than 10. With 10 current slaves, adding 1 gives 11 and the check fails. Passing
            // ignoreCurrentCount counts from zero instead.
            int curSlvCnt = ignoreCurrentCount ? 0 : dev.Slaves.Count;
            if (curSlvCnt + slavesToAdd > maxSlvCnt)
            {
                return false;
            }
            return true;
        }

        protected void DoEdit()
        {
            TreeNode node = this.treeView1.SelectedNode;
            if (node == null) return;

            // The hook is called first so a subclass can create or show the editor before
            // GetDeviceEditor returns it. Without an editor set through SetDeviceEditor this is a
            // no-op.
            this.ShowDeviceEditorForm();
            // Nothing happens without an editor. The editor is then given this explorer before it
            // receives the device or the slave from the selected node.
            DeviceEditor frm = this.GetDeviceEditor();
            if (frm == null) return;
            frm.SetExplorer(this);

            if (node.Tag is EcDevice)
            {
                EcDevice dev = node.Tag as EcDevice;
                frm.SetDevice(dev);
            }
            else if (node.Tag is EcSlave)
            {
                EcSlave slave = node.Tag as EcSlave;
                frm.SetSlave(slave);
            }
        }
        private bool GenerateEni(EcDevice dev, string filename)
        {
            if (dev == null) return false;

            Stream stream = null;
            try
            {
                // FileMode.Create creates the file or overwrites an existing one.
                stream = File.Open(filename, FileMode.Create, FileAccess.Write);
                
                return dev.GenerateEni(stream, false, false);
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                if (stream != null) stream.Close();
            }
        }
        private bool ImportEni(EcDevice dev, string filename)
        {
            // A null device or a missing file gives false without calling the device. Otherwise
            // the device's own import result is returned.
            if (dev == null || !File.Exists(filename))
            {
                return false;
            }
            return dev.ImportEni(filename);
        }

        /// <summary>
        /// 打开一个工程
        /// </summary> 
        public void OpenProject()
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = "EtherCAT Project File|*.ecc";
            dlg.DefaultExt = ".ecc";
            DialogResult dlgret = dlg.ShowDialog();
            // Cancelling the dialog changes nothing. The path is only remembered when the load
            // succeeds.
            if (dlgret != DialogResult.OK) return;

            string filename = dlg.FileName;
            bool bRtn=OpenProject(filename);
            if (!bRtn)
            {
                
                MessageBoxEx.ShowErrorMessage("打开失败!");
            }
            else
            {
                this._ProjectPath = filename;
            }
        }
        /// <summary>
        /// 打开一个工程
        /// </summary>
        public bool OpenProject(string filename)
        {
            if (!File.Exists(filename))
            {
                return false;
            }
            try
            {
                // The configuration is reset before loading. If the load then throws, the method
                // returns false and the earlier project is not restored.
                this.AppInstance.Configuration.Reset();
                Stream stream = File.Open(filename, FileMode.Open, FileAccess.Read);
                AppInstance.Configuration.Load(stream, "EtherCAT");
                stream.Close();
                // Loading may run off the UI thread, so the tree refresh is marshalled back
                // through Invoke when needed.
                if (InvokeRequired)
                {
                    MethodInvoker mi = () =>
                    {
                        this.UpdateTreeView();
                    };
                    Invoke(mi);
                }
                else
                {
                    this.UpdateTreeView();
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// 保存当前工程
        /// </summary>
        public void SaveProject()
        {
            // With no device nodes there is nothing to save.
            if (this.treeView1.Nodes.Count <= 0) return;

            if (string.IsNullOrEmpty(this._ProjectPath))
            {
                SaveFileDialog dlg = new SaveFileDialog();
                dlg.Filter = "EtherCAT Project File|*.ecc";
                dlg.DefaultExt = ".ecc";
                DialogResult dlgret = dlg.ShowDialog();
                if (dlgret != DialogResult.OK) return;

                string filename = dlg.FileName;
                // The chosen path is stored before writing, so later saves go there even if this
                // first save fails.
                this._ProjectPath = filename;
            }

            bool bRtn = SaveProject(this._ProjectPath);
            if (!bRtn)
            {
                MessageBoxEx.ShowErrorMessage("保存失败!");
            }
        }
        /// <summary>
        /// 另存为当前工程
        /// </summary>
        public void SaveAsProject()
        {
            if (this.treeView1.Nodes.Count <= 0) return;

            // Save-as writes to the chosen file but leaves the stored project path unchanged. The
            // next plain save still targets the earlier path.
            SaveFileDialog dlg = new SaveFileDialog();
            dlg.Filter = "EtherCAT Project File|*.ecc";
            dlg.DefaultExt = ".ecc";
            DialogResult dlgret = dlg.ShowDialog();
            if (dlgret != DialogResult.OK) return;

            string filename = dlg.FileName;

            bool bRtn = SaveProject(filename);
            if (!bRtn)
            {
                MessageBoxEx.ShowErrorMessage("保存失败!");
            }
        }
        /// <summary>
        /// 保存当前工程到指定文件
        /// </summary>
        public bool SaveProject(string filename)
        {
            // An existing file is deleted first. This happens outside the try, so an error while
            // deleting reaches the caller instead of returning false.
            if (File.Exists(filename))
            {
                File.Delete(filename);
            }
            try
            {
                Stream stream = File.Open(filename, FileMode.Create, FileAccess.Write);
                AppInstance.Configuration.Save(stream, false);
                stream.Close();
            }
            catch (Exception)
            {
                return false;
            }
            
            return true;
        }
        /// <summary>
        /// 关闭当前工程
        /// </summary>
        public void CloseProject()
        {
            if (AppInstance == null) return;
            // Resetting empties the configuration, and the refresh then clears the tree. The
            // stored project path is kept, so a later save targets the same file.
            AppInstance.Configuration.Reset();
            UpdateTreeView();
        }

        private void toolStripMenuItem_project_open_Click(object sender, EventArgs e)
        {
            OpenProject();
        }
        private void toolStripMenuItem_project_save_Click(object sender, EventArgs e)
        {
            SaveProject();
        }
        private void toolStripMenuItem_project_saveas_Click(object sender, EventArgs e)
        {
            SaveAsProject();
        }
        private void toolStripMenuItem_project_open1_Click(object sender, EventArgs e)
        {
            OpenProject();
        }
        private void toolStripMenuItem_project_close_Click(object sender, EventArgs e)
        {
            CloseProject();
        }
    }
}
