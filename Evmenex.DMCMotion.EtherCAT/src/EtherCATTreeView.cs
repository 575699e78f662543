/*
 * Shows the EtherCAT configuration of the shared application instance as a WinForms tree, with a
 * context menu for editing it. UpdateTreeView rebuilds the tree under a caller-supplied root node:
 * one child per configured device, and under each device one child per slave. It reuses existing
 * TreeNode objects by position and re-registers their icons in the host TreeView's ImageList under
 * keys beginning with "ethercat". Menu actions and dialogs change the configuration, and most
 * changes are followed by a rebuild and by DoEdit, which hands the selected device or slave to the
 * DeviceEditor. Most members read the selection, images and nodes from the root node, so it must
 * be set and attached to a TreeView first. Project (.ecc) and ENI XML files go through the
 * configuration objects. The path of the last opened project, or the one first chosen by
 * SaveProject, is kept for later saves.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// EtherCAT树形控件
    /// </summary>
    public class EtherCATTreeView : UserControl
    {
        /// <summary>
        /// Context-menu items shown for EtherCAT nodes; their order, fixed in InitializeComponent,
        /// decides which separators MenuSeparator shows or hides.
        /// </summary>
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem toolStripMenuItem_scan;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem toolStripMenuItem_slaveappend;
        private ToolStripMenuItem toolStripMenuItem_slaveinsert;
        private ToolStripMenuItem toolStripMenuItem_slaveremove;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem toolStripMenuItem_rename;
        private ToolStripMenuItem toolStripMenuItem_edit;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripMenuItem toolStripMenuItem_eni_exp;
        private ToolStripMenuItem toolStripMenuItem_eni_imp;
        private ToolStripSeparator toolStripSeparator4;
        private ToolStripMenuItem toolStripMenuItem_eni_download;
        private ToolStripMenuItem toolStripMenuItem_eni_upload;
        private ToolStripSeparator toolStripSeparator5;
        private ToolStripMenuItem toolStripMenuItem_slaveremoveall;

        /// <summary>
        /// Node under which one child per device is kept. Its TreeView supplies the ImageList, the
        /// selected node and the nodes checked before saving.
        /// </summary>
        private TreeNode _RootNode = null;

        /// <summary>
        /// Editor that DoEdit fills with the selected device or slave; it stays null until
        /// SetDeviceEditor is called.
        /// </summary>
        private DeviceEditor _DeviceEditor = null;

        /// <summary>
        /// Project file to save to. A successful open through the dialog or the first SaveProject
        /// dialog sets it; SaveAsProject leaves it unchanged.
        /// </summary>
        private string _ProjectPath = null;

        private IContainer components = null;

        /// <summary>
        /// 运动控制对象
        /// </summary>
        public Motions.MotionControllerBase Motion => EtherCATContext.Motion;

        public EtherCATTreeView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 获取图片列表
        /// </summary>
        public ImageList ImageList
        {
            get
            {
                // Without a root node there is no host TreeView to take the image list from, so
                // callers get null.
                if (_RootNode == null)
                {
                    return null;
                }
                else
                {
                    return _RootNode.TreeView.ImageList;
                }
            }
        }

        /// <summary>
        /// 获取或设置树的根节点
        /// </summary>
        public TreeNode RootNode
        {
            get => _RootNode;
            set => _RootNode = value;
        }

        /// <summary>
        /// 获取当前的AppInstance对象
        /// </summary>
        public EcCore.EcAppInstance AppInstance => EtherCATContext.AppInstance;

        /// <summary>
        /// 获取当前设备编辑器
        /// </summary>
        public DeviceEditor DeviceEditor => _DeviceEditor;

        /// <summary>
        /// 设置设备编辑器
        /// </summary>
        /// <param name="editor"></param>
        public void SetDeviceEditor(DeviceEditor editor)
        {
            _DeviceEditor = editor;
        }

        /// <summary>
        /// 获取设备编辑器
        /// </summary>
        /// <returns></returns>
        protected virtual DeviceEditor GetDeviceEditor()
        {
            // DoEdit reads the editor through this virtual method, so a derived control can supply
            // one instead of relying on SetDeviceEditor.
            return _DeviceEditor;
        }

        /// <summary>
        /// 更新设备树
        /// </summary>
        public void UpdateTreeView(TreeNode rootnode)
        {
            // A null argument keeps the current root, which is how the parameterless overload
            // rebuilds in place.
            if (rootnode != null)
            {
                _RootNode = rootnode;
            }

            if (_RootNode == null)
            {
                return;
            }

            // With no application instance, the device nodes are cleared and nothing else is
            // built.
            if (AppInstance == null)
            {
                _RootNode.Nodes.Clear();
                return;
            }

            ImageList imgList = ImageList;
            // Drops every image whose key starts with "ethercat", which covers all icons
            // registered by earlier rebuilds, so the keys added below cannot meet old ones; other
            // images stay. Removing an image shifts later keys down one place, so i-- makes the
            // loop re-read the same index. For keys [a, ethercat_0, ethercat_0_0], i=1 removes
            // ethercat_0, steps back, and i=1 then finds ethercat_0_0.
            for (int i = 0; i < imgList.Images.Keys.Count; i++)
            {
                string key = imgList.Images.Keys[i];
                if (string.IsNullOrEmpty(key))
                {
                    continue;
                }

                if (key.StartsWith("ethercat"))
                {
                    imgList.Images.RemoveByKey(key);
                    i--;
                    continue;
                }
            }

            EcCore.EcConfiguration cfg = AppInstance.Configuration;

            // Null entries are skipped, so device node i matches listDevice[i], not
            // cfg.Devices[i].
            List<EcCore.EcDevice> listDevice = new List<EcCore.EcDevice>();
            for (int i = 0; i < cfg.Devices.Count; i++)
            {
                EcCore.EcDevice dev = cfg.Devices[i];
                if (dev == null)
                {
                    continue;
                }

                listDevice.Add(dev);
            }

            // Trims or pads the child list at its end so there is exactly one node per device; the
            // remaining nodes are reused and overwritten in order below. Example: 3 nodes and 1
            // device give nDelta 2, which removes the last two nodes.
            int nDelta = _RootNode.Nodes.Count - listDevice.Count;
            if (nDelta > 0)
            {
                for (int i = 0; i < nDelta; i++)
                {
                    _RootNode.Nodes.RemoveAt(_RootNode.Nodes.Count - 1);
                }
            }
            else if (nDelta < 0)
            {
                nDelta = -nDelta;
                for (int i = 0; i < nDelta; i++)
                {
                    TreeNode newNode = new TreeNode();
                    _RootNode.Nodes.Add(newNode);
                }
            }

            // Each device node gets its Tag, a label ("Device" when unnamed) and an icon, and then
            // its slave children are rebuilt.
            for (int i = 0; i < listDevice.Count; i++)
            {
                EcCore.EcDevice dev = listDevice[i];
                TreeNode node = _RootNode.Nodes[i];
                node.Tag = dev;
                node.Text = dev.Name ?? "Device";

                //设置图标
                byte[] iconbytes = dev.Emi.ImageData16X14;
                // The device icon comes from the EMI's 16x14 image bytes; when ArrayToImage yields
                // null, the built-in "at" resource is used.
                System.Drawing.Bitmap bmp = Utility.ArrayToImage(iconbytes);

                if (bmp == null)
                {
                    bmp = Properties.Resources.at;
                }

                // Device i gets key "ethercat_{i}", e.g. "ethercat_1" for the second device; slave
                // keys add the slave position after it.
                string key = string.Format("ethercat_{0}", i);
                imgList.Images.Add(key, bmp);
                node.ImageKey = key;
                node.SelectedImageKey = key;

                //利用ESI配置生成从站节点
                UpdateTreeViewNodeDevice(node);
            }
        }

        /// <summary>
        /// 更新设备树
        /// </summary>
        public void UpdateTreeView()
        {
            UpdateTreeView(null);
        }

        /// <summary>
        /// 更新设备节点
        /// </summary>
        /// <param name="node"></param>
        private void UpdateTreeViewNodeDevice(TreeNode node)
        {
            // The node's Tag must hold an EcDevice, as UpdateTreeView sets it. The flat list holds
            // the enabled slaves first in device order, then each disabled group as its head
            // followed by its children, so disabled slaves appear after the enabled ones.
            EcCore.EcDevice dev = node.Tag as EcCore.EcDevice;
            List<EcCore.EcSlave> slaves = new List<EcCore.EcSlave>();
            slaves.AddRange(dev.Slaves);

            foreach (EcCore.EcDevice.DisabledSlave ds in dev.DisabledSlaves)
            {
                slaves.Add(ds.Head);
                slaves.AddRange(ds.Children);
            }

            AppendTreeViewNodeSlaves(node, slaves);
        }

        private void AppendTreeViewNodeSlaves(TreeNode pnode, List<EcCore.EcSlave> slaves)
        {
            // Same trimming and padding as for device nodes: the device node ends up with exactly
            // one child per slave, reused by position.
            int nDelta = pnode.Nodes.Count - slaves.Count;
            if (nDelta > 0)
            {
                for (int i = 0; i < nDelta; i++)
                {
                    pnode.Nodes.RemoveAt(pnode.Nodes.Count - 1);
                }
            }
            else if (nDelta < 0)
            {
                nDelta = -nDelta;
                for (int i = 0; i < nDelta; i++)
                {
                    pnode.Nodes.Add(new TreeNode());
                }
            }

            ImageList imgList = ImageList;

            for (int i = 0; i < slaves.Count; i++)
            {
                EcCore.EcSlave slave = slaves[i];
                TreeNode node = pnode.Nodes[i];

                node.Tag = slave;

                // Without a display name, only the root slave gets the fixed "EtherCAT-Master"
                // label. Any other slave keeps whatever text its reused node already had, which is
                // empty for a newly added node.
                if (!string.IsNullOrEmpty(slave.DisplayName))
                {
                    node.Text = slave.DisplayName;
                }
                else
                {
                    if (slave.IsRootSlave)
                    {
                        node.Text = "EtherCAT-Master";
                    }
                }

                // The default icon is the "ecat" resource, replaced by the ENI slave's icon bytes
                // when they are present and decodable.
                System.Drawing.Bitmap bmp = Properties.Resources.ecat;
                if (slave != null && slave.EniSlave != null && slave.EniSlave.IconAsBytes != null)
                {
                    byte[] iconbytes = slave.EniSlave.IconAsBytes;
                    bmp = Utility.ArrayToImage(iconbytes) ?? Properties.Resources.ecat;
                }

                // The key combines the device node's position and the slave's position, e.g.
                // "ethercat_0_2" for the third slave of the first device, so keys stay distinct
                // across devices.
                string key = string.Format("ethercat_{0}_{1}", pnode.Index, i);
                imgList.Images.Add(key, bmp);

                node.ImageKey = key;
                node.SelectedImageKey = key;

                // Disabled slaves are drawn gray; the else branch resets reused nodes that earlier
                // held a disabled slave.
                if (slave.IsDisabled)
                {
                    node.ForeColor = System.Drawing.Color.Gray;
                }
                else
                {
                    node.ForeColor = System.Drawing.Color.Black;
                }
            }
        }

        /// <summary>
        /// 刷新节点上的文本
        /// </summary>
        /// <param name="node"></param>
        internal void RefreshNodeText(TreeNode node)
        {
            // Reapplies the label from the node's Tag; a node whose Tag is neither a device nor a
            // slave is left unchanged.
            if (node.Tag is EcCore.EcDevice)
            {
                EcCore.EcDevice dev = node.Tag as EcCore.EcDevice;
                node.Text = dev.Name ?? "Device";
            }
            else if (node.Tag is EcCore.EcSlave)
            {
                EcCore.EcSlave slave = node.Tag as EcCore.EcSlave;
                node.Text = slave.DisplayName;
            }
        }

        /// <summary>
        /// 刷新节点文本
        /// </summary>
        internal void RefreshNodeText()
        {
            // Relabels only the selected node, as done after the rename dialog.
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;
            if (tv.SelectedNode == null)
            {
                return;
            }

            RefreshNodeText(tv.SelectedNode);
        }

        /// <summary>
        /// 主站节点被选中
        /// </summary>
        internal void SelectMaster()
        {
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;

            // Selects the first device node if there is one, then opens the selection in the
            // editor; with no devices, DoEdit still runs on whatever is selected.
            if (_RootNode.Nodes.Count > 0)
            {
                tv.SelectedNode = _RootNode.Nodes[0];
            }

            DoEdit();
        }

        /// <summary>
        /// 主站节点被选中
        /// </summary>
        internal void SelectDevice(object dev)
        {
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;

            if (_RootNode.Nodes.Count > 0)
            {
                // Any EcDevice selects the first device node, whatever device was passed. A slave
                // is searched only among the direct children of the first device node and matched
                // by reference; an unmatched slave leaves the selection unchanged.
                if (dev is EcCore.EcDevice)
                {
                    tv.SelectedNode = _RootNode.Nodes[0];
                }
                else if (dev is EcCore.EcSlave)
                {
                    //查找从站节点
                    TreeNode deviceNode = _RootNode.Nodes[0];
                    for (int i = 0; i < deviceNode.Nodes.Count; i++)
                    {
                        TreeNode slvNode = deviceNode.Nodes[i];
                        if (slvNode.Tag == dev)
                        {
                            tv.SelectedNode = slvNode;
                            break;
                        }
                    }
                }
            }

            DoEdit();
        }

        /// <summary>
        /// 添加主设备
        /// </summary>
        /// <param name="emi"></param>
        /// <param name="name"></param>
        public EcCore.EcDevice AddDevice(EcCore.EcEmi emi, string name)
        {
            // Names the new device only when a non-empty name is given, then adds it to the
            // configuration and rebuilds so the device gets its node.
            EcCore.EcDevice dev = AppInstance.Configuration.CreateDevice(emi);
            if (!string.IsNullOrEmpty(name))
            {
                dev.Name = name;
            }

            AppInstance.Configuration.AddDevice(dev);

            UpdateTreeView();

            return dev;
        }

        /// <summary>
        /// 添加从设备
        /// </summary>
        /// <param name="device">目标设备</param>
        /// <param name="vendorId"></param>
        /// <param name="productCode"></param>
        /// <param name="revisionNo"></param>
        public EcCore.EcSlave AppendSlave(EcCore.EcDevice device, uint vendorId, uint productCode, uint revisionNo)
        {
            // The slave is created by and appended to the given device, and the whole tree is
            // rebuilt afterwards.
            EcCore.EcSlave slave = device.CreateSlave(vendorId, productCode, revisionNo);
            device.AddSlave(slave);

            UpdateTreeView();

            return slave;
        }

        /// <summary>
        /// 添加主站（默认）
        /// </summary>
        protected void AddDefaultMaster()
        {
            // Uses the first EMI known to the EMI manager, named by its description; with no EMIs,
            // nothing is added.
            List<EcCore.EcEmi> emis = AppInstance.EmiManager.Emis;
            if (emis.Count <= 0)
            {
                return;
            }

            EcCore.EcEmi emi = emis[0];
            AddDevice(emi, emi.Description);
        }

        /// <summary>
        /// 添加主站
        /// </summary>
        protected void AddMaster()
        {
            MasterAddForm form = new MasterAddForm(AppInstance);
            DialogResult result = form.ShowDialog();
            // Only an OK result adds the device chosen in the dialog.
            if (result == DialogResult.OK)
            {
                EcCore.EcDevice dev = AddDevice(form.Emi, form.EmiName);
            }
        }

        /// <summary>
        /// 判断是否能够移除主设备
        /// </summary>
        /// <param name="slave"></param>
        /// <returns></returns>
        protected bool CanRemoveMaster(EcCore.EcSlave slave)
        {
            // True only for an enabled root slave.
            if (slave == null || slave.IsDisabled)
            {
                return false;
            }

            if (slave.IsRootSlave)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// 移除主联网
        /// </summary>
        protected void RemoveMaster()
        {
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;

            TreeNode selnode = tv.SelectedNode;
            // Acts only when the selected node holds a device, and removes it only after the user
            // confirms in the question box.
            if (!(selnode.Tag is EcCore.EcDevice))
            {
                return;
            }

            EcCore.EcDevice dev = selnode.Tag as EcCore.EcDevice;
            string msg = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_1", "是否移除主站设备:{0}?"), dev.Name);
            if (!DY.Core.Forms.MessageBoxEx.ShowSystemQuestion(msg))
            {
                return;
            }

            AppInstance.Configuration.RemoveDevice(dev);

            UpdateTreeView();
        }

        /// <summary>
        /// 获取选中的设备
        /// </summary>
        /// <returns></returns>
        protected EcCore.EcSlave GetSelectedSlave()
        {
            if (_RootNode == null)
            {
                return null;
            }

            TreeView tv = _RootNode.TreeView;

            TreeNode selnode = tv.SelectedNode;
            if (selnode == null)
            {
                return null;
            }

            // A device node stands for its root slave, so callers handle the master and ordinary
            // slaves through one EcSlave value; any other Tag gives null.
            EcCore.EcSlave slave = null;
            if (selnode.Tag is EcCore.EcDevice)
            {
                EcCore.EcDevice master = selnode.Tag as EcCore.EcDevice;
                slave = master.RootSlave;
            }
            else if (selnode.Tag is EcCore.EcSlave)
            {
                slave = selnode.Tag as EcCore.EcSlave;
            }

            return slave;
        }

        /// <summary>
        /// 判断是否能够附加到列表尾端
        /// </summary>
        /// <param name="slave"></param>
        /// <returns></returns>
        protected bool CanAppend(EcCore.EcSlave slave)
        {
            if (slave == null || slave.IsDisabled)
            {
                return false;
            }

            // For the master, append is offered as soon as its device has any slave, because
            // Append then redirects to the last slave. Otherwise the slave's own append rule or an
            // MDP slot append decides.
            if (slave.IsRootSlave)
            {
                EcCore.EcDevice dev = slave.Device;
                if (dev != null)
                {
                    if (dev.Slaves.Count > 0)
                    {
                        return true;
                    }
                }
            }

            return slave.CanAppendSlaves() || CanMdpAppend(slave);
        }

        /// <summary>
        /// 判断是否能进行MDP槽的增设
        /// </summary>
        /// <param name="slave"></param>
        /// <returns></returns>
        protected bool CanMdpAppend(EcCore.EcSlave slave)
        {
            if (slave == null || slave.IsDisabled)
            {
                return false;
            }

            EcCore.EcSlaveCfgMdp mdp = null;
            // An MDP slot append applies only when the slave supports the MDP feature, has MDP
            // data, and GetLastUsedSlotIdx returns -1.
            if (slave.IsSupportedByEniSlave(EcEniEngine.EcEniSlave.EFeature.MDP))
            {
                mdp = slave.MdpData;
            }
            else
            {
                return false;
            }

            if (mdp == null)
            {
                return false;
            }

            if (mdp.GetLastUsedSlotIdx() != -1)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 添加从设备
        /// </summary>
        protected void Append()
        {
            // A selected device stands for its root slave here; with nothing selected, the user is
            // asked to choose a device first.
            EcCore.EcSlave slave = GetSelectedSlave();
            if (slave == null)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_2", "请先选择设备!"));
                return;
            }

            // When the master is selected and its device has slaves, the new slave is appended
            // after the last one instead.
            if (slave.IsRootSlave)
            {
                EcCore.EcDevice dev = slave.Device;
                if (dev != null)
                {
                    if (dev.Slaves.Count > 0)
                    {
                        slave = dev.Slaves[dev.Slaves.Count - 1];
                    }
                }
            }

            // The slave-count limit is checked only for an ordinary append; an MDP slot append
            // skips it.
            if (!CanMdpAppend(slave))
            {
                if (!CheckMaxSlaveCount(slave, 1))
                {
                    return;
                }
            }

            EcCore.EcSlaveCfgMdp.Slot slot = null;
            // For an MDP append, the dialog gets the first slot of the slave's MDP data; otherwise
            // it gets null.
            if (CanMdpAppend(slave))
            {
                slot = slave.MdpData.Slots[0];
            }

            // The dialog performs the addition itself; this method only rebuilds the tree and
            // refreshes the editor when it returns OK.
            SlaveAddForm form = new SlaveAddForm(AppInstance, SlaveAddForm.EMode.ESlaveSelectAppend, slave, slot);

            DialogResult result = form.ShowDialog();

            if (result == DialogResult.OK)
            {
                UpdateTreeView();
                DoEdit();
            }
        }

        /// <summary>
        /// 判断是否能插入
        /// </summary>
        /// <param name="slave"></param>
        /// <returns></returns>
        protected bool CanInsert(EcCore.EcSlave slave)
        {
            if (slave == null || slave.IsDisabled)
            {
                return false;
            }

            // Once the slave is enabled, the slave itself decides whether something may be
            // inserted after it.
            return slave.CanInsertAfterSlaves();
        }

        /// <summary>
        /// 插入从设备
        /// </summary>
        protected void Insert()
        {
            EcCore.EcSlave slave = GetSelectedSlave();
            if (slave == null)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_2", "请先选择设备!"));
                return;
            }

            // Insertion always counts one new slave against the device's limit.
            if (!CheckMaxSlaveCount(slave, 1))
            {
                return;
            }

            SlaveAddForm form = new SlaveAddForm(AppInstance, SlaveAddForm.EMode.ESlaveSelectInsert, slave, null);

            DialogResult result = form.ShowDialog();

            if (result == DialogResult.OK)
            {
                UpdateTreeView();
                DoEdit();
            }
        }

        /// <summary>
        /// 判断是否能移除
        /// </summary>
        /// <param name="slave"></param>
        /// <returns></returns>
        protected bool CanRemove(EcCore.EcSlave slave)
        {
            if (slave == null || slave.IsDisabled)
            {
                return false;
            }

            // A slave is removable only if it is enabled, not a linked copy and not the root
            // slave. Every slave GetSlaveToRemove reports alongside it must also be enabled and
            // not a linked copy, and a null set refuses removal.
            if (slave.LinkedCopyLinkSlave)
            {
                return false;
            }

            if (slave.IsRootSlave)
            {
                return false;
            }

            var ss = slave.GetSlaveToRemove();
            if (ss == null)
            {
                return false;
            }

            foreach (EcCore.EcSlave s in ss)
            {
                if (s.IsDisabled)
                {
                    return false;
                }

                if (s.LinkedCopyLinkSlave)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 删除从设备
        /// </summary>
        /// <param name="skipAskUser"></param>
        protected void Remove(bool skipAskUser = false)
        {
            EcCore.EcSlave slave = GetSelectedSlave();
            if (slave == null)
            {
                return;
            }

            // skipAskUser bypasses the delete dialog; otherwise any result but OK cancels.
            if (!skipAskUser)
            {
                SlaveDeleteForm form = new SlaveDeleteForm(slave);
                DialogResult result = form.ShowDialog();
                if (result != DialogResult.OK)
                {
                    return;
                }
            }

            // After removal, addresses are recomputed through EtherCATContext.UpdateAddress before
            // the tree and editor are refreshed.
            slave.Device.RemoveSlave(slave, false);

            EtherCATContext.UpdateAddress();

            UpdateTreeView();
            DoEdit();
        }

        /// <summary>
        /// 删除全部从设备
        /// </summary>
        protected void RemoveAll()
        {
            // The delete dialog is opened without a slave here. On OK, the slaves of
            // EtherCATContext.Device are cleared, whatever node is selected.
            SlaveDeleteForm form = new SlaveDeleteForm(null);
            DialogResult result = form.ShowDialog();
            if (result != DialogResult.OK)
            {
                return;
            }

            EtherCATContext.Device.ClearAllSlaves();

            EtherCATContext.UpdateAddress();

            UpdateTreeView();
            DoEdit();
        }

        /// <summary>
        /// 检查最大从站个数
        /// </summary>
        /// <param name="slavesToAdd"></param>
        /// <returns></returns>
        public static bool CheckMaxSlaveCount(EcCore.EcSlave slave, int slavesToAdd, bool ignoreCurrentCount = false)
        {
            EcCore.EcDevice dev = slave.Device;

            // Reads MaxSlaveCount from the EMI master group as an integer; zero or less means no
            // limit, and a non-numeric value makes int.Parse throw. Example: a limit of 10 with 9
            // slaves allows one more (9+1=10) but refuses two (9+2=11). ignoreCurrentCount
            // compares slavesToAdd alone against the limit.
            int maxSlaves = int.Parse(dev.Emi.MasterGrp["MaxSlaveCount"].Value);
            if (maxSlaves <= 0)
            {
                return true;
            }

            int currCount = ignoreCurrentCount ? 0 : dev.Slaves.Count;

            if (currCount + slavesToAdd > maxSlaves)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 执行编辑
        /// </summary>
        public void DoEdit()
        {
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;
            TreeNode selnode = tv.SelectedNode;
            if (selnode == null)
            {
                return;
            }

            // Without an editor set through SetDeviceEditor, editing does nothing.
            DeviceEditor editor = GetDeviceEditor();
            if (editor == null)
            {
                return;
            }

            // The editor gets a reference to this control first, then either the device or the
            // slave held in the selected node's Tag; any other Tag only sets that reference.
            editor.SetTreeView(this);

            if (selnode.Tag is EcCore.EcDevice)
            {
                EcCore.EcDevice dev = selnode.Tag as EcCore.EcDevice;
                editor.SetDevice(dev);
            }
            else if (selnode.Tag is EcCore.EcSlave)
            {
                EcCore.EcSlave slave = selnode.Tag as EcCore.EcSlave;
                editor.SetSlave(slave);
            }
        }

        private bool GenerateEni(EcCore.EcDevice dev, String filename)
        {
            if (dev == null)
            {
                return false;
            }

            System.IO.Stream stream = null;

            try
            {
                // FileMode.Create creates or truncates the file. Any exception, including from
                // GenerateEni, returns false, and the finally closes the stream on every path.
                stream = System.IO.File.Open(filename, System.IO.FileMode.Create, System.IO.FileAccess.Write);

                return dev.GenerateEni(stream, false, false);
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                if (stream != null)
                {
                    stream.Close();
                }
            }
        }

        private bool ImportEni(EcCore.EcDevice dev, string filename)
        {
            if (dev == null)
            {
                return false;
            }

            // Returns false for a missing device or file; otherwise the device's own import result
            // is passed on.
            if (!System.IO.File.Exists(filename))
            {
                return false;
            }

            return dev.ImportEni(filename);
        }

        /// <summary>
        /// 打开工程
        /// </summary>
        /// <returns></returns>
        public void OpenProject()
        {
            // 打开一个文件对话框
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = "EtherCAT Project File|*.ecc";
            dlg.DefaultExt = ".ecc";
            DialogResult dr = dlg.ShowDialog();
            if (dr != DialogResult.OK)
            {
                return;
            }

            string filename = dlg.FileName;
            // The path is remembered only when loading succeeds, so a failed open keeps the
            // previous save target.
            bool ret = OpenProject(filename);
            if (!ret)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_3", "打开失败!"));
            }
            else
            {
                _ProjectPath = filename;
            }
        }

        /// <summary>
        /// 打开工程
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public bool OpenProject(string filename)
        {
            TreeView tv = _RootNode.TreeView;

            if (!System.IO.File.Exists(filename))
            {
                return false;
            }

            try
            {
                // The configuration is reset before loading, so a load that throws leaves it reset
                // rather than as before, and the method returns false.
                AppInstance.Configuration.Reset();

                System.IO.Stream stream = System.IO.File.Open(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                AppInstance.Configuration.Load(stream, "EtherCAT");
                stream.Close();

                // The load may be called off the UI thread, so the rebuild is marshalled onto the
                // TreeView's thread when required.
                if (tv.InvokeRequired)
                {
                    tv.Invoke((MethodInvoker)delegate
                    {
                        UpdateTreeView();
                    });
                }
                else
                {
                    UpdateTreeView();
                }
            }
            catch (Exception)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 保存工程
        /// </summary>
        /// <returns></returns>
        public void SaveProject()
        {
            TreeView tv = _RootNode.TreeView;

            // Nothing is saved when the host TreeView has no top-level nodes; this checks
            // tv.Nodes, not the root node's children.
            if (tv.Nodes.Count <= 0)
            {
                return;
            }

            // The save dialog appears only while no path is known. The chosen path is kept before
            // saving, so later calls write there without asking, even if this save fails.
            if (string.IsNullOrEmpty(_ProjectPath))
            {
                //保存对话框
                SaveFileDialog dlg = new SaveFileDialog();
                dlg.Filter = "EtherCAT Project File|*.ecc";
                dlg.DefaultExt = ".ecc";
                DialogResult dr = dlg.ShowDialog();
                if (dr != DialogResult.OK)
                {
                    return;
                }

                string filename = dlg.FileName;
                _ProjectPath = filename;
            }

            bool ret = SaveProject(_ProjectPath);
            if (!ret)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_4", "保存失败!"));
            }
        }

        /// <summary>
        /// 工程另存
        /// </summary>
        /// <returns></returns>
        public void SaveAsProject()
        {
            TreeView tv = _RootNode.TreeView;

            if (tv.Nodes.Count <= 0)
            {
                return;
            }

            //保存对话框
            SaveFileDialog dlg = new SaveFileDialog();
            dlg.Filter = "EtherCAT Project File|*.ecc";
            dlg.DefaultExt = ".ecc";
            DialogResult dr = dlg.ShowDialog();
            if (dr != DialogResult.OK)
            {
                return;
            }

            // Save As writes to the chosen file without changing _ProjectPath, so a later
            // SaveProject still targets the earlier path.
            string filename = dlg.FileName;

            bool ret = SaveProject(filename);
            if (!ret)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_4", "保存失败!"));
            }
        }

        /// <summary>
        /// 保存工程
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public bool SaveProject(string filename)
        {
            // An existing file is deleted before the try, so a failure there reaches the caller as
            // an exception, while errors while writing return false.
            if (System.IO.File.Exists(filename))
            {
                System.IO.File.Delete(filename);
            }

            try
            {
                System.IO.Stream stream = System.IO.File.Open(filename, System.IO.FileMode.Create, System.IO.FileAccess.Write);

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
        /// 关闭工程
        /// </summary>
        public void CloseProject()
        {
            if (AppInstance == null)
            {
                return;
            }

            // Resets the configuration and rebuilds the tree from it.
            AppInstance.Configuration.Reset();

            UpdateTreeView();
        }

        /// <summary>
        /// 判断是否为EtherCAT
        /// </summary>
        /// <param name="node"></param>
        /// <returns></returns>
        public bool IsEtherCATNode(TreeNode node)
        {
            if (node == null)
            {
                return false;
            }

            if (node.Tag is EcCore.EcDevice || node.Tag is EcCore.EcSlave)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// 判断是否为EtherCAT节点及显示菜单
        /// </summary>
        /// <param name="node"></param>
        /// <returns></returns>
        public void OnMouseRightDown(TreeNode node)
        {
            if (node == null)
            {
                return;
            }

            if (RootNode == null)
            {
                return;
            }

            TreeView tv = RootNode.TreeView;

            // The context menu is attached to the host TreeView only for nodes holding a device or
            // slave; nothing here detaches it for other nodes.
            if (IsEtherCATNode(node))
            {
                tv.ContextMenuStrip = contextMenuStrip1;
            }
        }

        /// <summary>
        /// //判断是否为EtherCAT节点，并进行编辑
        /// </summary>
        /// <param name="node"></param>
        /// <returns></returns>
        public void OnMouseDoubleClick(TreeNode node)
        {
            if (node == null)
            {
                return;
            }

            if (RootNode == null)
            {
                return;
            }

            // The argument only decides whether to edit; DoEdit works on the TreeView's selected
            // node.
            if (IsEtherCATNode(node))
            {
                DoEdit();
            }
        }

        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            // Opening is cancelled when the selection maps to no slave, so the menu opens only on
            // device and slave nodes.
            EcCore.EcSlave slave = GetSelectedSlave();
            if (slave == null)
            {
                e.Cancel = true;
                return;
            }

            // Append, insert and remove visibility follow the matching Can checks for the selected
            // slave.
            toolStripMenuItem_slaveappend.Visible = CanAppend(slave);
            toolStripMenuItem_slaveinsert.Visible = CanInsert(slave);
            toolStripMenuItem_slaveremove.Visible = CanRemove(slave);

            // The master gets scan, the "edit master" text, the ENI export group, and remove-all
            // when the context device has slaves; ordinary slaves get none of these.
            if (slave.IsRootSlave)
            {
                toolStripMenuItem_scan.Visible = true;
                toolStripMenuItem_edit.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_5", "编辑主站");
                toolStripSeparator3.Visible = true;
                toolStripMenuItem_eni_exp.Visible = true;
                toolStripMenuItem_eni_imp.Visible = true;
                toolStripMenuItem_slaveremoveall.Visible = (EtherCATContext.Device.Slaves.Count > 0);
            }
            else
            {
                toolStripMenuItem_scan.Visible = false;
                toolStripMenuItem_edit.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_6", "编辑从站");
                toolStripSeparator3.Visible = false;
                toolStripMenuItem_eni_exp.Visible = false;
                toolStripMenuItem_eni_imp.Visible = false;
                toolStripMenuItem_slaveremoveall.Visible = false;
            }

            // These lines run after both branches, so the ENI import, upload and download items
            // end up hidden for every node.
            toolStripMenuItem_eni_imp.Visible = false;
            toolStripMenuItem_eni_upload.Visible = false;
            toolStripMenuItem_eni_download.Visible = false;
        }

        private void contextMenuStrip1_Opened(object sender, EventArgs e)
        {
            // Separator tidying runs on Opened because ToolStripItem.Visible reads false while its
            // owning menu is not shown; once the menu is open, it reflects which items are
            // displayed.
            MenuSeparator(contextMenuStrip1);
        }

        //菜单分隔符处理
        private void MenuSeparator(ToolStrip menu)
        {
            // Walks the items in order, counting visible ones since the last separator; each
            // separator is shown only when that count is non-zero, and the count then restarts.
            // Example: with scan hidden, separator1 is hidden because nothing visible precedes it.
            ToolStripSeparator lastSep = null;
            int visCount = 0;
            for (int i = 0; i < menu.Items.Count; i++)
            {
                ToolStripItem mi = menu.Items[i];
                if (mi is ToolStripSeparator)
                {
                    if (visCount > 0)
                    {
                        mi.Visible = true;
                    }
                    else
                    {
                        mi.Visible = false;
                    }

                    visCount = 0;

                    lastSep = mi as ToolStripSeparator;

                    continue;
                }

                if (mi.Visible)
                {
                    visCount++;
                }
            }

            // A final separator with nothing visible after it is hidden, which always applies to
            // separator5, since no item follows it.
            if (visCount <= 0 && lastSep != null)
            {
                lastSep.Visible = false;
            }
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
            // Removal from the menu always goes through the confirmation dialog.
            Remove(false);
        }

        private void toolStripMenuItem_slaveremoveall_Click(object sender, EventArgs e)
        {
            RemoveAll();
        }

        private void toolStripMenuItem_eni_exp_Click(object sender, EventArgs e)
        {
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;

            TreeNode selnode = tv.SelectedNode;
            if (selnode == null)
            {
                return;
            }

            // ENI export needs a device node selected; the file name suggested in the dialog is
            // eni.xml.
            EcCore.EcDevice dev = selnode.Tag as EcCore.EcDevice;
            if (dev == null)
            {
                return;
            }

            //保存对话框
            SaveFileDialog dlg = new SaveFileDialog();
            dlg.Filter = "xml|*.xml";
            dlg.FileName = "eni.xml";
            DialogResult dr = dlg.ShowDialog();
            if (dr != DialogResult.OK)
            {
                return;
            }

            GenerateEni(dev, dlg.FileName);
        }

        private void toolStripMenuItem_eni_imp_Click(object sender, EventArgs e)
        {
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;

            TreeNode selnode = tv.SelectedNode;
            if (selnode == null)
            {
                return;
            }

            EcCore.EcDevice dev = selnode.Tag as EcCore.EcDevice;
            if (dev == null)
            {
                return;
            }

            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = "xml|*.xml";
            dlg.FileName = "eni.xml";
            DialogResult dr = dlg.ShowDialog();
            if (dr != DialogResult.OK)
            {
                return;
            }

            string filename = dlg.FileName;
            // After the import, only the selected device's subtree is rebuilt, not the whole tree.
            ImportEni(dev, filename);
            UpdateTreeViewNodeDevice(selnode);
        }

        private void toolStripMenuItem_edit_Click(object sender, EventArgs e)
        {
            DoEdit();
        }

        private void toolStripMenuItem_rename_Click(object sender, EventArgs e)
        {
            if (_RootNode == null)
            {
                return;
            }

            EcCore.EcSlave slave = GetSelectedSlave();
            if (slave == null)
            {
                return;
            }

            // Renames the slave behind the selected node (the root slave for a device node) and
            // relabels only that node on OK.
            RenameForm form = new RenameForm(slave);
            DialogResult result = form.ShowDialog();
            if (result == DialogResult.OK)
            {
                RefreshNodeText();
            }
        }

        private void toolStripMenuItem_scan_Click(object sender, EventArgs e)
        {
            // Scanning needs a connected motion controller with its EtherCAT feature enabled;
            // otherwise the matching notice is shown.
            Motions.MotionControllerBase mc = Motion;
            if (mc == null)
            {
                Util.FormHelper.ShowNeedConnectDialog();
                return;
            }

            if (!mc.EtherCATFeature.Enabled)
            {
                Util.FormHelper.ShowUnsupportDialog();
                return;
            }

            ScanDeviceForm form = new ScanDeviceForm();
            DialogResult result = form.ShowDialog();
 
            // The tree and editor are refreshed whatever the scan dialog returned; the download
            // steps follow only on OK.
            UpdateTreeView();
            RefreshEdit();

            if (result != DialogResult.OK)
            {
                return;
            }

            EcCore.EcDevice dev = EtherCATContext.Device;

            bool invalid = false;

            // Any slave of the context device without an ESI file name counts as an unknown device
            // and stops before the download dialog.
            for (int i=0;i<dev.Slaves.Count;i++)
            {
                EcCore.EcSlave slv = dev.Slaves[i];
                if (slv.EsiFileName == null)
                {
                    invalid = true;
                    break;
                }
            }

            if (invalid)
            {
                Util.FormHelper.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATTreeView_7", "存在未知设备!"));
                return;
            }

            ScanDeviceDownloadForm form1 = new ScanDeviceDownloadForm();
            DialogResult result1 = form1.ShowDialog();
            if(result1 == DialogResult.OK)
            {
                Motions.MotionControllerResult ret = Motions.MotionControllerResult.Prefetch;
                Env.EtherCATConfig cfg = EtherCATContext.Config;

                {
                    // On OK in the download dialog, the configuration is downloaded through the
                    // context's config form when one exists.
                    EtherCATConfigForm cfgForm = EtherCATContext.ConfigForm;
                    if (cfgForm != null)
                    {
                        cfgForm.DownloadConfig();
                    }
                }
            }
        }

        private void RefreshEdit()
        {
            if (_RootNode == null)
            {
                return;
            }

            TreeView tv = _RootNode.TreeView;
            TreeNode selnode = tv.SelectedNode;
            if (selnode == null)
            {
                // With no selection, the first device node is selected so the editor has something
                // to show.
                if (_RootNode.Nodes.Count > 0)
                {
                    tv.SelectedNode = _RootNode.Nodes[0];
                }
            }

            DoEdit();
        }

        protected override void Dispose(bool disposing)
        {
            // Releases the components created in InitializeComponent, which include the context
            // menu.
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the menu items, applies localized text and layout from the control's resources,
        /// sets item images, and wires the Opening, Opened and Click handlers; the AddRange order
        /// is the order MenuSeparator walks.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(EtherCATTreeView));
            this.contextMenuStrip1 = new ContextMenuStrip(this.components);
            this.toolStripMenuItem_scan = new ToolStripMenuItem();
            this.toolStripSeparator1 = new ToolStripSeparator();
            this.toolStripSeparator2 = new ToolStripSeparator();
            this.toolStripMenuItem_rename = new ToolStripMenuItem();
            this.toolStripMenuItem_edit = new ToolStripMenuItem();
            this.toolStripSeparator3 = new ToolStripSeparator();
            this.toolStripSeparator4 = new ToolStripSeparator();
            this.toolStripMenuItem_eni_download = new ToolStripMenuItem();
            this.toolStripMenuItem_eni_upload = new ToolStripMenuItem();
            this.toolStripSeparator5 = new ToolStripSeparator();
            this.toolStripMenuItem_slaveappend = new ToolStripMenuItem();
            this.toolStripMenuItem_slaveinsert = new ToolStripMenuItem();
            this.toolStripMenuItem_slaveremove = new ToolStripMenuItem();
            this.toolStripMenuItem_slaveremoveall = new ToolStripMenuItem();
            this.toolStripMenuItem_eni_exp = new ToolStripMenuItem();
            this.toolStripMenuItem_eni_imp = new ToolStripMenuItem();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuStrip1
            // 
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.Items.AddRange(new ToolStripItem[] {
            this.toolStripMenuItem_scan,
            this.toolStripSeparator1,
            this.toolStripMenuItem_slaveappend,
            this.toolStripMenuItem_slaveinsert,
            this.toolStripMenuItem_slaveremove,
            this.toolStripMenuItem_slaveremoveall,
            this.toolStripSeparator2,
            this.toolStripMenuItem_rename,
            this.toolStripMenuItem_edit,
            this.toolStripSeparator3,
            this.toolStripMenuItem_eni_exp,
            this.toolStripMenuItem_eni_imp,
            this.toolStripSeparator4,
            this.toolStripMenuItem_eni_download,
            this.toolStripMenuItem_eni_upload,
            this.toolStripSeparator5});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Opening += new CancelEventHandler(this.contextMenuStrip1_Opening);
            this.contextMenuStrip1.Opened += new EventHandler(this.contextMenuStrip1_Opened);
            // 
            // toolStripMenuItem_scan
            // 
            resources.ApplyResources(this.toolStripMenuItem_scan, "toolStripMenuItem_scan");
            this.toolStripMenuItem_scan.Name = "toolStripMenuItem_scan";
            this.toolStripMenuItem_scan.Click += new EventHandler(this.toolStripMenuItem_scan_Click);
            // 
            // toolStripSeparator1
            // 
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            // 
            // toolStripSeparator2
            // 
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            // 
            // toolStripMenuItem_rename
            // 
            resources.ApplyResources(this.toolStripMenuItem_rename, "toolStripMenuItem_rename");
            this.toolStripMenuItem_rename.Name = "toolStripMenuItem_rename";
            this.toolStripMenuItem_rename.Click += new EventHandler(this.toolStripMenuItem_rename_Click);
            // 
            // toolStripMenuItem_edit
            // 
            resources.ApplyResources(this.toolStripMenuItem_edit, "toolStripMenuItem_edit");
            this.toolStripMenuItem_edit.Name = "toolStripMenuItem_edit";
            this.toolStripMenuItem_edit.Click += new EventHandler(this.toolStripMenuItem_edit_Click);
            // 
            // toolStripSeparator3
            // 
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            // 
            // toolStripSeparator4
            // 
            resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            // 
            // toolStripMenuItem_eni_download
            // 
            resources.ApplyResources(this.toolStripMenuItem_eni_download, "toolStripMenuItem_eni_download");
            this.toolStripMenuItem_eni_download.Name = "toolStripMenuItem_eni_download";
            // 
            // toolStripMenuItem_eni_upload
            // 
            resources.ApplyResources(this.toolStripMenuItem_eni_upload, "toolStripMenuItem_eni_upload");
            this.toolStripMenuItem_eni_upload.Name = "toolStripMenuItem_eni_upload";
            // 
            // toolStripSeparator5
            // 
            resources.ApplyResources(this.toolStripSeparator5, "toolStripSeparator5");
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            // 
            // toolStripMenuItem_slaveappend
            // 
            resources.ApplyResources(this.toolStripMenuItem_slaveappend, "toolStripMenuItem_slaveappend");
            this.toolStripMenuItem_slaveappend.Image = Properties.Resources.append;
            this.toolStripMenuItem_slaveappend.Name = "toolStripMenuItem_slaveappend";
            this.toolStripMenuItem_slaveappend.Click += new EventHandler(this.toolStripMenuItem_slaveappend_Click);
            // 
            // toolStripMenuItem_slaveinsert
            // 
            resources.ApplyResources(this.toolStripMenuItem_slaveinsert, "toolStripMenuItem_slaveinsert");
            this.toolStripMenuItem_slaveinsert.Image = Properties.Resources.insert;
            this.toolStripMenuItem_slaveinsert.Name = "toolStripMenuItem_slaveinsert";
            this.toolStripMenuItem_slaveinsert.Click += new EventHandler(this.toolStripMenuItem_slaveinsert_Click);
            // 
            // toolStripMenuItem_slaveremove
            // 
            resources.ApplyResources(this.toolStripMenuItem_slaveremove, "toolStripMenuItem_slaveremove");
            this.toolStripMenuItem_slaveremove.Image = Properties.Resources.remove;
            this.toolStripMenuItem_slaveremove.Name = "toolStripMenuItem_slaveremove";
            this.toolStripMenuItem_slaveremove.Click += new EventHandler(this.toolStripMenuItem_slaveremove_Click);
            // 
            // toolStripMenuItem_slaveremoveall
            // 
            resources.ApplyResources(this.toolStripMenuItem_slaveremoveall, "toolStripMenuItem_slaveremoveall");
            this.toolStripMenuItem_slaveremoveall.Image = Properties.Resources.remove;
            this.toolStripMenuItem_slaveremoveall.Name = "toolStripMenuItem_slaveremoveall";
            this.toolStripMenuItem_slaveremoveall.Click += new EventHandler(this.toolStripMenuItem_slaveremoveall_Click);
            // 
            // toolStripMenuItem_eni_exp
            // 
            resources.ApplyResources(this.toolStripMenuItem_eni_exp, "toolStripMenuItem_eni_exp");
            this.toolStripMenuItem_eni_exp.Image = Properties.Resources.export;
            this.toolStripMenuItem_eni_exp.Name = "toolStripMenuItem_eni_exp";
            this.toolStripMenuItem_eni_exp.Click += new EventHandler(this.toolStripMenuItem_eni_exp_Click);
            // 
            // toolStripMenuItem_eni_imp
            // 
            resources.ApplyResources(this.toolStripMenuItem_eni_imp, "toolStripMenuItem_eni_imp");
            this.toolStripMenuItem_eni_imp.Image = Properties.Resources.open;
            this.toolStripMenuItem_eni_imp.Name = "toolStripMenuItem_eni_imp";
            this.toolStripMenuItem_eni_imp.Click += new EventHandler(this.toolStripMenuItem_eni_imp_Click);
            // 
            // EtherCATTreeView
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Name = "EtherCATTreeView";
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
