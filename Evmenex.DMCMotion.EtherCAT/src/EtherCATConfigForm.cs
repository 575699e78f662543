/*
 * Main window of the EtherCAT tool. The constructor registers the form and the motion controller
 * in EtherCATContext and sets up the default bus. It links the hidden EtherCATTreeView, which
 * holds the bus logic and menus, to the visible TreeView and the DeviceEditor; tree selections,
 * clicks and menu commands are passed on to it. Slave changes raised by EtherCATContext rebuild
 * the tree on the UI thread. The card menu downloads the generated ENI and the XML settings in a
 * fixed order, and uploads them back ENI first.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using EcCore;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// EtherCAT总线配置窗口: bus tree on the left, device editor on the right, project, ENI, ESI
    /// and card menus on top.
    /// </summary>
    public class EtherCATConfigForm : Form
    {
        private MenuStrip menuStrip1;
        private ToolStripMenuItem toolStripMenuItem_project;
        private ToolStripMenuItem toolStripMenuItem_project_open;
        private ToolStripMenuItem toolStripMenuItem_project_save;
        private ToolStripMenuItem toolStripMenuItem_project_saveas;
        private ToolStripMenuItem toolStripMenuItem_project_close;
        private ToolStripMenuItem toolStripMenuItem_tools;
        private ToolStripMenuItem toolStripMenuItem_esi;
        private ToolStripMenuItem toolStripMenuItem_advopt;
        private ToolStripMenuItem toolStripMenuItem_card;
        private ToolStripMenuItem toolStripMenuItem_download;
        private ToolStripMenuItem toolStripMenuItem_upload;
        private ToolStripMenuItem toolStripMenuItem_originalreset;
        private SplitContainer splitContainer1;
        private TreeView treeView1;
        private ImageList imageList1;
        private EtherCATTreeView etherCATTreeView1;
        private DeviceEditor deviceEditor1;
        private TreeNode _RootNode = null;

        public EtherCATConfigForm(MotionControllerBase motion)
        {
            InitializeComponent();

            // A null controller keeps whatever EtherCATContext.Motion already holds.
            if (motion != null)
            {
                EtherCATContext.Motion = motion;
            }
            EtherCATContext.ConfigForm = this;
            EtherCATContext.InitAppInstance();

            etherCATTreeView1.SetDeviceEditor(deviceEditor1);
            // The single root node. The first UpdateTreeView call hands it to the tree logic, and
            // later calls in RefreshTree pass no argument.
            _RootNode = new TreeNode("EtherCAT");
            treeView1.Nodes.Add(_RootNode);
            etherCATTreeView1.UpdateTreeView(_RootNode);
            _RootNode.ExpandAll();
            // The tree's menu is set once here, so the first right-click already shows it.
            if (_RootNode.Nodes.Count > 0) etherCATTreeView1.OnMouseRightDown(_RootNode.Nodes[0]);

            // Subscribed last, once the tree exists. Dispose removes the handler so that the
            // static event does not keep a closed form alive.
            EtherCATContext.SlaveChanged += EtherCATContext_SlaveChanged;
        }

        /// <summary>
        /// 总线树
        /// </summary>
        public EtherCATTreeView TreeView
        {
            get { return etherCATTreeView1; }
        }

        /// <summary>
        /// 设备编辑器
        /// </summary>
        public DeviceEditor DeviceEditor
        {
            get { return deviceEditor1; }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Set once the window has its size; the tree keeps its width when the window grows.
            splitContainer1.SplitterDistance = 260;
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            if (_RootNode.Nodes.Count > 0)
            {
                // Selecting the first node raises AfterSelect, which opens its editor when the
                // window first appears.
                treeView1.SelectedNode = _RootNode.Nodes[0];
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                EtherCATContext.SlaveChanged -= EtherCATContext_SlaveChanged;
                // Cleared only if no newer form has taken the slot, so closing an older window
                // does not unregister the current one.
                if (EtherCATContext.ConfigForm == this)
                {
                    EtherCATContext.ConfigForm = null;
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Slaves may change on a worker thread (slave add dialog), so the tree is rebuilt on the
        /// UI thread.
        /// </summary>
        private void EtherCATContext_SlaveChanged(object sender, EventArgs e)
        {
            if (IsDisposed)
            {
                return;
            }

            // BeginInvoke needs a window handle, so before one exists the tree is rebuilt directly
            // on the calling thread.
            if (!IsHandleCreated)
            {
                RefreshTree();
                return;
            }

            // BeginInvoke queues the rebuild and returns at once. An InvalidOperationException,
            // thrown when the handle is gone by the time of the call, is ignored because no tree
            // is left to update.
            try
            {
                BeginInvoke(new MethodInvoker(RefreshTree));
            }
            catch (InvalidOperationException)
            {
            }
        }

        private void RefreshTree()
        {
            etherCATTreeView1.UpdateTreeView();
            // Mono keeps a selected node whose master node was removed: the root takes its place.
            if (treeView1.SelectedNode != null && treeView1.SelectedNode.TreeView == null) treeView1.SelectedNode = _RootNode;
            _RootNode.ExpandAll();
            // Reopens the editor for whichever node is selected now.
            etherCATTreeView1.DoEdit();
        }

        /// <summary>
        /// Downloads the ENI and the tool settings (cycle time, maps) to the card, sets the cycle
        /// time and asks for a warm reset so the card starts the new bus.
        /// </summary>
        public bool DownloadConfig()
        {
            MotionControllerBase mc = EtherCATContext.Motion;
            if (mc == null || !mc.IsConnected)
            {
                Util.FormHelper.ShowNeedConnectDialog();
                return false;
            }

            // Only the download checks this feature flag; UploadConfig does not.
            if (!mc.EtherCATFeature.Enabled)
            {
                Util.FormHelper.ShowUnsupportDialog();
                return false;
            }

            // The ENI is generated into memory and decoded as UTF-8 text; a null device is
            // reported the same way as a failed generation.
            EcDevice dev = EtherCATContext.Device;
            string eni = null;
            using (MemoryStream ms = new MemoryStream())
            {
                if (dev == null || !dev.GenerateEni(ms, false, false))
                {
                    return DownloadFailed(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_1", "生成ENI失败!"));
                }
                eni = Encoding.UTF8.GetString(ms.ToArray());
            }

            // The steps run in this order and stop at the first failure: ENI, tool settings, cycle
            // time. A failure after the first step leaves the already downloaded ENI on the card.
            if (mc.EtherCATDownloadENI(eni) != MotionControllerResult.Success)
            {
                return DownloadFailed(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_2", "下载ENI失败!"));
            }

            if (mc.EtherCATDownloadSettings(EtherCATContext.Config.ToXmlString()) != MotionControllerResult.Success)
            {
                return DownloadFailed(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_3", "下载配置参数失败!"));
            }

            if (mc.EtherCATSetCycleTime(EtherCATContext.Config.Device.CycleTime) != MotionControllerResult.Success)
            {
                return DownloadFailed(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_4", "设置周期时间失败!"));
            }

            // Reached only when every step succeeded; the reset request follows the success
            // message.
            EtherCATContext.OnMessageOutput(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_5", "下载配置成功:从站{0}个,周期{1}us,正在复位控制卡"), dev.Slaves.Count, EtherCATContext.Config.Device.CycleTime));
            EtherCATContext.OnSystemReset();
            return true;
        }

        /// <summary>
        /// Logs the message and shows the failure dialog. It returns false, so callers can return
        /// its result directly.
        /// </summary>
        private bool DownloadFailed(string msg)
        {
            EtherCATContext.OnErrorOutput(msg);
            Util.FormHelper.ShowDownloadFailedDialog();
            return false;
        }

        /// <summary>
        /// Reads the ENI and the tool settings back from the card into the current device and
        /// configuration.
        /// </summary>
        public bool UploadConfig()
        {
            MotionControllerBase mc = EtherCATContext.Motion;
            if (mc == null || !mc.IsConnected)
            {
                Util.FormHelper.ShowNeedConnectDialog();
                return false;
            }

            EcDevice dev = EtherCATContext.Device;
            string eni = null;
            // A null device, a failed call or an empty answer are all reported as a failed ENI
            // upload before anything is changed.
            if (dev == null || mc.EtherCATUploadENI(ref eni) != MotionControllerResult.Success || string.IsNullOrEmpty(eni))
            {
                EtherCATContext.OnErrorOutput(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_6", "上传ENI失败!"));
                Util.FormHelper.ShowUploadFailedDialog();
                return false;
            }

            // ImportEni takes a file path, so the text goes to a temp file whose name carries a
            // 32-digit GUID, written as UTF-8 without a byte order mark. The finally block deletes
            // the file even if the import throws.
            string file = Path.Combine(Path.GetTempPath(), string.Format("ecupload_{0}.xml", Guid.NewGuid().ToString("N")));
            bool ok;
            try
            {
                File.WriteAllText(file, eni, new UTF8Encoding(false));
                ok = dev.ImportEni(file);
            }
            finally
            {
                File.Delete(file);
            }

            // The settings are read after the ENI so that the maps find their slaves again.
            string settings = null;
            // Settings are read only after a successful import. A failed settings upload, or a
            // text that FromXmlString rejects, leaves the configuration as it was, and the method
            // still reports success.
            if (ok && mc.EtherCATUploadSettings(ref settings) == MotionControllerResult.Success)
            {
                EtherCATContext.Config.FromXmlString(settings);
            }

            // The tree is rebuilt whether or not the import succeeded.
            RefreshTree();

            if (!ok)
            {
                EtherCATContext.OnErrorOutput(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_6", "上传ENI失败!"));
                Util.FormHelper.ShowUploadFailedDialog();
                return false;
            }

            EtherCATContext.OnMessageOutput(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_7", "上传配置成功:从站{0}个"), dev.Slaves.Count));
            return true;
        }

        /// <summary>
        /// Every selection change reopens the editor, whether it comes from the mouse, the keyboard
        /// or code such as OnShown and RefreshTree.
        /// </summary>
        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            etherCATTreeView1.DoEdit();
        }

        /// <summary>
        /// The right button's press selects the node under it before the context menu opens
        /// (the menu is built from the selection).
        /// </summary>
        private void treeView1_MouseDown(object sender, MouseEventArgs e)
        {
            // The node is hit-tested at the press position, because a right click does not select
            // a node on its own.
            TreeNode node = treeView1.GetNodeAt(e.X, e.Y);
            if (e.Button == MouseButtons.Right && node != null)
            {
                treeView1.SelectedNode = node;
                etherCATTreeView1.OnMouseRightDown(node);
            }
        }

        private void treeView1_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            etherCATTreeView1.OnMouseDoubleClick(e.Node);
        }

        private void toolStripMenuItem_project_open_Click(object sender, EventArgs e)
        {
            etherCATTreeView1.OpenProject();
            // A failed open leaves the configuration reset: the tree shows what it holds now.
            RefreshTree();
        }

        private void toolStripMenuItem_project_save_Click(object sender, EventArgs e)
        {
            etherCATTreeView1.SaveProject();
        }

        private void toolStripMenuItem_project_saveas_Click(object sender, EventArgs e)
        {
            etherCATTreeView1.SaveAsProject();
        }

        private void toolStripMenuItem_project_close_Click(object sender, EventArgs e)
        {
            etherCATTreeView1.CloseProject();
            // A closed project leaves an empty default master to start again from.
            EtherCATContext.InitAppInstance();
            RefreshTree();
        }

        private void toolStripMenuItem_esi_Click(object sender, EventArgs e)
        {
            EsiManagerForm form = new EsiManagerForm();
            form.ShowDialog(this);
        }

        private void toolStripMenuItem_advopt_Click(object sender, EventArgs e)
        {
            // The master's DC, advanced options, process image and axis map tabs
            deviceEditor1.MasterTab.SetAdvOptVisible(true);
        }

        private void toolStripMenuItem_download_Click(object sender, EventArgs e)
        {
            DownloadConfig();
        }

        private void toolStripMenuItem_upload_Click(object sender, EventArgs e)
        {
            UploadConfig();
        }

        private void toolStripMenuItem_originalreset_Click(object sender, EventArgs e)
        {
            // Nothing is sent to the card unless the user confirms.
            if (!DY.Core.Forms.MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_8", "是否原始复位控制卡?")))
            {
                return;
            }
            EtherCATContext.OnOriginalReset();
        }

        /// <summary>
        /// Builds the menus, the split layout and the tree. Panel1 is fixed, so the tree keeps its
        /// width when the window is resized, and the EtherCATTreeView sits hidden in that panel.
        /// HideSelection is off, so the selected node stays marked when focus moves to the editor.
        /// The split container is added before the menu strip, so the strip docks at the top first
        /// and the filled container takes the rest of the window.
        /// </summary>
        private void InitializeComponent()
        {
            this.menuStrip1 = new MenuStrip();
            this.toolStripMenuItem_project = new ToolStripMenuItem();
            this.toolStripMenuItem_project_open = new ToolStripMenuItem();
            this.toolStripMenuItem_project_save = new ToolStripMenuItem();
            this.toolStripMenuItem_project_saveas = new ToolStripMenuItem();
            this.toolStripMenuItem_project_close = new ToolStripMenuItem();
            this.toolStripMenuItem_tools = new ToolStripMenuItem();
            this.toolStripMenuItem_esi = new ToolStripMenuItem();
            this.toolStripMenuItem_advopt = new ToolStripMenuItem();
            this.toolStripMenuItem_card = new ToolStripMenuItem();
            this.toolStripMenuItem_download = new ToolStripMenuItem();
            this.toolStripMenuItem_upload = new ToolStripMenuItem();
            this.toolStripMenuItem_originalreset = new ToolStripMenuItem();
            this.splitContainer1 = new SplitContainer();
            this.treeView1 = new TreeView();
            this.imageList1 = new ImageList();
            this.etherCATTreeView1 = new EtherCATTreeView();
            this.deviceEditor1 = new DeviceEditor();
            this.menuStrip1.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new ToolStripItem[] { this.toolStripMenuItem_project, this.toolStripMenuItem_tools, this.toolStripMenuItem_card });
            this.menuStrip1.Name = "menuStrip1";
            this.toolStripMenuItem_project.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_9", "工程");
            this.toolStripMenuItem_project.DropDownItems.AddRange(new ToolStripItem[] { this.toolStripMenuItem_project_open, this.toolStripMenuItem_project_save, this.toolStripMenuItem_project_saveas, this.toolStripMenuItem_project_close });
            this.toolStripMenuItem_project_open.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_10", "打开工程...");
            this.toolStripMenuItem_project_open.Image = Properties.Resources.open;
            this.toolStripMenuItem_project_open.Click += new EventHandler(this.toolStripMenuItem_project_open_Click);
            this.toolStripMenuItem_project_save.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_11", "保存工程");
            this.toolStripMenuItem_project_save.Click += new EventHandler(this.toolStripMenuItem_project_save_Click);
            this.toolStripMenuItem_project_saveas.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_12", "工程另存为...");
            this.toolStripMenuItem_project_saveas.Click += new EventHandler(this.toolStripMenuItem_project_saveas_Click);
            this.toolStripMenuItem_project_close.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_13", "关闭工程");
            this.toolStripMenuItem_project_close.Click += new EventHandler(this.toolStripMenuItem_project_close_Click);
            this.toolStripMenuItem_tools.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_14", "工具");
            this.toolStripMenuItem_tools.DropDownItems.AddRange(new ToolStripItem[] { this.toolStripMenuItem_esi, this.toolStripMenuItem_advopt });
            this.toolStripMenuItem_esi.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_15", "ESI管理器...");
            this.toolStripMenuItem_esi.Click += new EventHandler(this.toolStripMenuItem_esi_Click);
            this.toolStripMenuItem_advopt.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_21", "显示高级选项");
            this.toolStripMenuItem_advopt.Click += new EventHandler(this.toolStripMenuItem_advopt_Click);
            this.toolStripMenuItem_card.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_16", "控制卡");
            this.toolStripMenuItem_card.DropDownItems.AddRange(new ToolStripItem[] { this.toolStripMenuItem_download, this.toolStripMenuItem_upload, this.toolStripMenuItem_originalreset });
            this.toolStripMenuItem_download.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_17", "下载配置");
            this.toolStripMenuItem_download.Click += new EventHandler(this.toolStripMenuItem_download_Click);
            this.toolStripMenuItem_upload.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_18", "上传配置");
            this.toolStripMenuItem_upload.Click += new EventHandler(this.toolStripMenuItem_upload_Click);
            this.toolStripMenuItem_originalreset.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_19", "原始复位");
            this.toolStripMenuItem_originalreset.Click += new EventHandler(this.toolStripMenuItem_originalreset_Click);
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.treeView1);
            this.splitContainer1.Panel1.Controls.Add(this.etherCATTreeView1);
            this.splitContainer1.Panel2.Controls.Add(this.deviceEditor1);
            this.splitContainer1.FixedPanel = FixedPanel.Panel1;
            // 
            // treeView1
            // 
            this.imageList1.ColorDepth = ColorDepth.Depth32Bit;
            this.imageList1.ImageSize = new Size(16, 16);
            this.treeView1.Dock = DockStyle.Fill;
            this.treeView1.HideSelection = false;
            this.treeView1.ImageList = this.imageList1;
            this.treeView1.Name = "treeView1";
            this.treeView1.AfterSelect += new TreeViewEventHandler(this.treeView1_AfterSelect);
            this.treeView1.MouseDown += new MouseEventHandler(this.treeView1_MouseDown);
            this.treeView1.NodeMouseDoubleClick += new TreeNodeMouseClickEventHandler(this.treeView1_NodeMouseDoubleClick);
            // 
            // etherCATTreeView1: holds the bus menu and logic, it draws nothing itself
            // 
            this.etherCATTreeView1.Name = "etherCATTreeView1";
            this.etherCATTreeView1.Visible = false;
            // 
            // deviceEditor1
            // 
            this.deviceEditor1.Dock = DockStyle.Fill;
            this.deviceEditor1.Name = "deviceEditor1";
            // 
            // EtherCATConfigForm
            // 
            this.ClientSize = new Size(1000, 680);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.menuStrip1);
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "EtherCATConfigForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EtherCATConfigForm_20", "EtherCAT总线配置");
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
