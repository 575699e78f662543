/*
 * A Windows Forms window that scans the RTEX bus through the motion controller, shows the slaves
 * in a MasterConfigControl with a PropertyGrid beside it, and downloads the configuration as INI
 * text. The constructor publishes the controller and this window in RTEXContext, which holds the
 * shared Config and the download events. Load scans and then redraws, and the scan button does the
 * same. A grid edit redraws, and closing saves the control's edits and the config file. A download
 * saves first, raises ConfigDownloadBefore, sets the cycle and sends the INI, and only on success
 * closes and raises SystemReset.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.RTEX.Controls;
using Evmenex.DMCMotion.RTEX.Env;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.RTEX
{
    /// <summary>
    /// RTEX总线配置窗口:扫描从站,显示拓扑,选择周期,下载配置.
    /// </summary>
    public class RTEXConfigForm : Form
    {
        #region 自动生成代码
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RTEXConfigForm));
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButton_scan = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton_download = new System.Windows.Forms.ToolStripButton();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.masterConfigControl1 = new MasterConfigControl();
            this.propertyGrid1 = new System.Windows.Forms.PropertyGrid();
            this.toolStrip1.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStrip1
            // 
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButton_scan,
            this.toolStripButton_download});
            this.toolStrip1.Name = "toolStrip1";
            // 
            // toolStripButton_scan
            // 
            this.toolStripButton_scan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton_scan.Name = "toolStripButton_scan";
            resources.ApplyResources(this.toolStripButton_scan, "toolStripButton_scan");
            this.toolStripButton_scan.Click += new System.EventHandler(this.toolStripButton_scan_Click);
            // 
            // toolStripButton_download
            // 
            this.toolStripButton_download.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton_download.Name = "toolStripButton_download";
            resources.ApplyResources(this.toolStripButton_download, "toolStripButton_download");
            this.toolStripButton_download.Click += new System.EventHandler(this.toolStripButton_download_Click);
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.masterConfigControl1);
            this.splitContainer1.Panel2.Controls.Add(this.propertyGrid1);
            this.splitContainer1.Size = new System.Drawing.Size(884, 536);
            this.splitContainer1.SplitterDistance = 620;
            // 
            // masterConfigControl1
            // 
            this.masterConfigControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.masterConfigControl1.Name = "masterConfigControl1";
            this.masterConfigControl1.DeviceSelected += new System.EventHandler(this.masterConfigControl1_DeviceSelected);
            // 
            // propertyGrid1
            // 
            this.propertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.propertyGrid1.Name = "propertyGrid1";
            this.propertyGrid1.ToolbarVisible = false;
            this.propertyGrid1.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this.propertyGrid1_PropertyValueChanged);
            // 
            // RTEXConfigForm
            // 
            this.ClientSize = new System.Drawing.Size(884, 561);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.toolStrip1);
            this.Name = "RTEXConfigForm";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            resources.ApplyResources(this, "$this");
            this.Load += new System.EventHandler(this.RTEXConfigForm_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.RTEXConfigForm_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.RTEXConfigForm_FormClosed);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolStripButton_scan;
        private System.Windows.Forms.ToolStripButton toolStripButton_download;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private MasterConfigControl masterConfigControl1;
        private System.Windows.Forms.PropertyGrid propertyGrid1;
        #endregion

        private MotionControllerBase _Motion = null;

        /// <summary>
        /// Sets RTEXContext.Motion and ConfigForm as a side effect, so a later window replaces
        /// both; FormClosed clears ConfigForm only while it still points here.
        /// </summary>
        public RTEXConfigForm(MotionControllerBase motion)
        {
            InitializeComponent();
            _Motion = motion;
            RTEXContext.Motion = motion;
            RTEXContext.ConfigForm = this;
        }

        private void RTEXConfigForm_Load(object sender, EventArgs e)
        {
            // A failed scan here shows no message, so a disconnected card leaves the saved slave
            // list, which RefreshUI still draws.
            ScanSlaves();
            masterConfigControl1.RefreshUI();
        }

        /// <summary>
        /// 扫描总线上的从站,替换配置中的从站列表.MAC-ID相同的从站保留原有设置.
        /// 未连接或扫描失败时返回false,配置不变.
        /// </summary>
        private bool ScanSlaves()
        {
            if (_Motion == null || !_Motion.IsConnected)
                return false;
            ushort[] info = null;
            // A failed call or a null array returns before the shared list is touched, so the
            // saved configuration stays as it was.
            if (_Motion.RTEXScan(0, ref info) != MotionControllerResult.Success || info == null)
                return false;
            List<RTEXDeviceSlave> slaves = RTEXContext.Config.Device.Slaves;
            // The copy is needed because the shared list is cleared next. Slaves found again by
            // MAC-ID reuse their old object and settings, and slaves not found are dropped. For
            // example, a scan of {3, 1} with only 1 saved before yields a new slave 3 followed by
            // the old slave 1.
            List<RTEXDeviceSlave> old = new List<RTEXDeviceSlave>(slaves);
            slaves.Clear();
            for (int i = 0; i < info.Length; i++)
            {
                int macid = info[i];
                RTEXDeviceSlave slave = old.Find(s => s.MacId == macid);
                if (slave == null)
                {
                    slave = new RTEXDeviceSlave();
                    slave.MacId = macid;
                }
                string name = null;
                // The name is asked for by scan index i, not by MAC-ID; when the call fails the
                // slave keeps whatever DevName it had.
                if (_Motion.RTEXGetSlaveInfo(RTEXSalveInfoTypes.Name, i, ref name) == MotionControllerResult.Success)
                {
                    slave.DevName = name;
                }
                slaves.Add(slave);
            }
            return true;
        }

        /// <summary>
        /// 下载配置:通知关闭使用控制卡的窗口,设置周期,下载INI,然后关闭本窗口并请求热复位.
        /// </summary>
        public void DownloadConfig()
        {
            if (_Motion == null || !_Motion.IsConnected)
            {
                FormHelper.ShowNeedConnectDialog();
                return;
            }
            // Edits still held by the control go into the shared config and the file before
            // packing, so the INI matches what was shown.
            masterConfigControl1.Save();
            RTEXContext.SaveConfig();
            RTEXConfig config = RTEXContext.Config;

            // Handlers run even when the download below then fails, and the result of setting the
            // cycle is not checked.
            RTEXContext.OnConfigDownloadBefore(this);
            _Motion.RTEXSetCycle(0, (uint)config.Device.CycleTime, (uint)config.Device.CycleCmdTime);
            RTEXConfigPackge configp = new RTEXConfigPackge();
            if (_Motion.RTEXDownloadSettings(configp.PackIni(config)) != MotionControllerResult.Success)
            {
                FormHelper.ShowDownloadFailedDialog();
                return;
            }
            // The card object is replaced by the warm reset, so this window closes first.
            Close();
            RTEXContext.OnSystemReset(this);
        }

        private void toolStripButton_scan_Click(object sender, EventArgs e)
        {
            if (_Motion == null || !_Motion.IsConnected)
            {
                FormHelper.ShowNeedConnectDialog();
                return;
            }
            // The connection is checked first so a disconnected card gets the connect dialog
            // instead of the scan-failed message; RefreshUI runs after a failure too.
            if (!ScanSlaves())
            {
                FormHelper.ShowErrorMessage(new System.ComponentModel.ComponentResourceManager(typeof(RTEXConfigForm)).GetString("ScanFailed"));
            }
            masterConfigControl1.RefreshUI();
        }

        private void toolStripButton_download_Click(object sender, EventArgs e)
        {
            DownloadConfig();
        }

        private void masterConfigControl1_DeviceSelected(object sender, EventArgs e)
        {
            // The sender itself becomes the grid's object, so grid edits change that device in
            // place.
            propertyGrid1.SelectedObject = sender;
        }

        /// <summary>
        /// 在属性表中修改了主站或从站(如从站模式)后重画拓扑和映射
        /// </summary>
        private void propertyGrid1_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            masterConfigControl1.RefreshUI();
        }

        private void RTEXConfigForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Edits are saved on every close, and the result of SaveConfig is ignored.
            masterConfigControl1.Save();
            RTEXContext.SaveConfig();
        }

        private void RTEXConfigForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Clears the shared reference only if no newer window has taken it over.
            if (RTEXContext.ConfigForm == this)
            {
                RTEXContext.ConfigForm = null;
            }
        }
    }
}
