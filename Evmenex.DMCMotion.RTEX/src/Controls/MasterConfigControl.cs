/*
 * Provides the master-station configuration panel: two drop-downs offer the same eight
 * sync/communication cycle pairs, a read-only box shows the cycle the controller reports, and a
 * topology view lists the master and its slaves. A hidden page shows the packed INI text with
 * download and reset buttons. RefreshUI pulls everything from the shared RTEXContext (Motion and
 * Config), while the combo handlers and Save push the chosen cycle pair back into
 * RTEXContext.Config.Device. The _IsInit flag is raised around every programmatic fill so the
 * selection handlers do not write to the config while the UI is loading. Clicking a topology node
 * raises DeviceSelected with that node's configuration object.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.RTEX.Controls
{
    public class MasterConfigControl : UserControl
    {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MasterConfigControl));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.comboBox_cycle = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox_cycle = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.topFigureControl1 = new TopFigureControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.comboBox_cycletime = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.deviceMapControl1 = new DeviceMapControl();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.panel1 = new System.Windows.Forms.Panel();
            this.button_reset = new System.Windows.Forms.Button();
            this.button_download = new System.Windows.Forms.Button();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.tabControl1.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Controls.Add(this.tabPage3);
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tabPage3
            // 
            resources.ApplyResources(this.tabPage3, "tabPage3");
            this.tabPage3.Controls.Add(this.comboBox_cycle);
            this.tabPage3.Controls.Add(this.label4);
            this.tabPage3.Controls.Add(this.label3);
            this.tabPage3.Controls.Add(this.textBox_cycle);
            this.tabPage3.Controls.Add(this.label2);
            this.tabPage3.Controls.Add(this.topFigureControl1);
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // comboBox_cycle
            // 
            resources.ApplyResources(this.comboBox_cycle, "comboBox_cycle");
            this.comboBox_cycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_cycle.FormattingEnabled = true;
            this.comboBox_cycle.Name = "comboBox_cycle";
            this.comboBox_cycle.SelectedIndexChanged += new System.EventHandler(this.comboBox_cycle_SelectedIndexChanged);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // textBox_cycle
            // 
            resources.ApplyResources(this.textBox_cycle, "textBox_cycle");
            this.textBox_cycle.Name = "textBox_cycle";
            this.textBox_cycle.ReadOnly = true;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // topFigureControl1
            // 
            resources.ApplyResources(this.topFigureControl1, "topFigureControl1");
            this.topFigureControl1.Name = "topFigureControl1";
            this.topFigureControl1.Click += new System.EventHandler(this.topFigureControl1_Click);
            // 
            // tabPage1
            // 
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Controls.Add(this.groupBox1);
            this.tabPage1.Controls.Add(this.deviceMapControl1);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.comboBox_cycletime);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // comboBox_cycletime
            // 
            resources.ApplyResources(this.comboBox_cycletime, "comboBox_cycletime");
            this.comboBox_cycletime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_cycletime.FormattingEnabled = true;
            this.comboBox_cycletime.Name = "comboBox_cycletime";
            this.comboBox_cycletime.SelectedIndexChanged += new System.EventHandler(this.comboBox_cycletime_SelectedIndexChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // deviceMapControl1
            // 
            resources.ApplyResources(this.deviceMapControl1, "deviceMapControl1");
            this.deviceMapControl1.Name = "deviceMapControl1";
            // 
            // tabPage2
            // 
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Controls.Add(this.panel1);
            this.tabPage2.Controls.Add(this.textBox1);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.button_reset);
            this.panel1.Controls.Add(this.button_download);
            this.panel1.Name = "panel1";
            // 
            // button_reset
            // 
            resources.ApplyResources(this.button_reset, "button_reset");
            this.button_reset.Name = "button_reset";
            this.button_reset.UseVisualStyleBackColor = true;
            this.button_reset.Click += new System.EventHandler(this.button_reset_Click);
            // 
            // button_download
            // 
            resources.ApplyResources(this.button_download, "button_download");
            this.button_download.Name = "button_download";
            this.button_download.UseVisualStyleBackColor = true;
            this.button_download.Click += new System.EventHandler(this.button_download_Click);
            // 
            // textBox1
            // 
            resources.ApplyResources(this.textBox1, "textBox1");
            this.textBox1.Name = "textBox1";
            this.textBox1.ReadOnly = true;
            // 
            // MasterConfigControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "MasterConfigControl";
            this.tabControl1.ResumeLayout(false);
            this.tabPage3.ResumeLayout(false);
            this.tabPage3.PerformLayout();
            this.tabPage1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private DeviceMapControl deviceMapControl1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button button_reset;
        private System.Windows.Forms.Button button_download;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox comboBox_cycletime;
        private System.Windows.Forms.TabPage tabPage3;
        private TopFigureControl topFigureControl1;
        private System.Windows.Forms.TextBox textBox_cycle;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox comboBox_cycle;

        /// <summary>
        /// Both combo boxes get identical lists in the same order, so one index means the same pair
        /// in each. Index 2 is the 500/500 pair, which both default to. _IsInit stays true
        /// throughout, so setting SelectedIndex here does not overwrite RTEXContext.Config.
        /// </summary>
        public MasterConfigControl()
        {
            InitializeComponent();
            _IsInit = true;
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(250, 250));
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(250, 500));
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(500, 500));
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(500, 1000));
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(1000, 1000));
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(1000, 2000));
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(2000, 2000));
            comboBox_cycletime.Items.Add(new ComboBoxCycleTimeItem(2000, 4000));
            comboBox_cycletime.SelectedIndex = 2;
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(250, 250));
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(250, 500));
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(500, 500));
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(500, 1000));
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(1000, 1000));
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(1000, 2000));
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(2000, 2000));
            comboBox_cycle.Items.Add(new ComboBoxCycleTimeItem(2000, 4000));
            comboBox_cycle.SelectedIndex = 2;
            // The INI/download page is removed from the tab control, so the user cannot reach it.
            // Its buttons and text box still exist, and RefreshUI still fills textBox1.
            tabControl1.TabPages.Remove(tabPage2);
            _IsInit = false;
        }
        /// <summary>
        /// Pairs a sync period (Time) with a communication period (CmdTime), and the constructor
        /// takes them in that order. Values are divided by 1000 for display in ms, so (250, 500)
        /// shows as "0.25ms/0.5ms" and (1000, 1000) as "1ms/1ms". Lookups elsewhere compare these
        /// two values, not item references.
        /// </summary>
        private class ComboBoxCycleTimeItem
        {
            private uint _CmdTime = 500;
            /// <summary>
            /// 通信周期
            /// </summary>
            public uint CmdTime
            {
                get { return _CmdTime; }
            }
            private uint _Time = 500;
            /// <summary>
            /// 同步周期
            /// </summary>
            public uint Time
            {
                get { return _Time; }
            }
            public ComboBoxCycleTimeItem(uint time, uint cmdtime)
            {
                _Time = time;
                _CmdTime = cmdtime;
            }

            public override string ToString()
            {
                return string.Format("{0}ms/{1}ms", (_Time / 1000.0).ToString("0.####"), (_CmdTime / 1000.0).ToString("0.####"));
            }
        }

        public event EventHandler DeviceSelected;
        /// <summary>
        /// Raises DeviceSelected with the selected configuration object as sender and null event
        /// arguments, so handlers must read the sender and not use e.
        /// </summary>
        protected void OnDeviceSelected(Object obj)
        {
            if (DeviceSelected != null)
                DeviceSelected(obj, null);
        }


        /// <summary>
        /// Loads every part of the panel from RTEXContext with _IsInit set, so the selection
        /// changes made here do not fire back into the config.
        /// </summary>
        public void RefreshUI()
        {
            _IsInit = true;
            MotionControllerBase Motion = RTEXContext.Motion;
            if (Motion != null)
            {
                uint actual_cycletime = 0;
                uint cycletime = 0;
                // Reads the cycle pair for index 0 into the two ref locals. Values of 500 and 1000
                // would show as "0.5ms/1ms".
                Motion.RTEXGetCycle(0, ref actual_cycletime, ref cycletime);
                textBox_cycle.Text = string.Format("{0}ms/{1}ms", actual_cycletime / 1000.0, cycletime / 1000.0);
            }

            #region cycle
            // Selects the item whose pair equals the stored CycleTime/CycleCmdTime. If none
            // matches, the previous selection stays, because the constructor already selected one.
            // The index-2 fallback only applies when nothing is selected.
            foreach (var item in comboBox_cycle.Items)
            {
                ComboBoxCycleTimeItem tit = (ComboBoxCycleTimeItem)item;
                if (tit.Time == RTEXContext.Config.Device.CycleTime && tit.CmdTime == RTEXContext.Config.Device.CycleCmdTime)
                {
                    comboBox_cycle.SelectedItem = tit;
                    break;
                }
            }
            if (comboBox_cycle.SelectedIndex < 0)
            {
                comboBox_cycle.SelectedIndex = 2;
            }
            #endregion
            #region cycletime
            foreach (var item in comboBox_cycletime.Items)
            {
                ComboBoxCycleTimeItem tit = (ComboBoxCycleTimeItem)item;
                if (tit.Time == RTEXContext.Config.Device.CycleTime && tit.CmdTime == RTEXContext.Config.Device.CycleCmdTime)
                {
                    comboBox_cycletime.SelectedItem = tit;
                    break;
                }
            }
            if (comboBox_cycletime.SelectedIndex < 0)
            {
                comboBox_cycletime.SelectedIndex = 2;
            }
            #endregion

            #region device
            deviceMapControl1.RefreshUI();
            #endregion
            #region ini
            // The INI text is regenerated on every refresh so the hidden page mirrors the current
            // config.
            RTEXConfigPackge configp = new RTEXConfigPackge();
            textBox1.Text = configp.PackIni(RTEXContext.Config);
            #endregion
            #region topfigurecontrol
            TopFigureControl.TopNodeItem node = null;
            Evmenex.DMCMotion.RTEX.Env.RTEXConfig config = RTEXContext.Config;
            topFigureControl1.NodeRoot.Image = Evmenex.DMCMotion.RTEX.Properties.Resources.cart;
            // The root gets the device config as its Tag only when a controller exists; otherwise
            // its Tag is not assigned here.
            if (Motion != null)
            {
                topFigureControl1.NodeRoot.Tag = config.Device;
                topFigureControl1.NodeRoot.Text = Motion.Name;
                topFigureControl1.NodeRoot.ToolTips = Motion.Name;
            }
            else
            {
                topFigureControl1.NodeRoot.Text = "主站";
                topFigureControl1.NodeRoot.ToolTips = "主站";
            }
            // Children are cleared before the rebuild so repeated refreshes do not duplicate
            // slaves. Each node's Tag is its RTEXDeviceSlave, and its text carries the list index,
            // e.g. "[0]Name", with "Name(MacId)" as tooltip.
            topFigureControl1.NodeRoot.Nodes.Clear();
            for (int i = 0; i < config.Device.Slaves.Count; i++)
            {
                Env.RTEXDeviceSlave slave = config.Device.Slaves[i];
                node = new TopFigureControl.TopNodeItem();
                node.Tag = slave;
                // Generic slaves get one icon, and every other mode gets the module icon.
                if (slave.Mode == Env.RTEXDeviceSlave.SlaveModes.Generic)
                {
                    node.Image = Evmenex.DMCMotion.RTEX.Properties.Resources.timg;
                }
                else
                {
                    node.Image = Evmenex.DMCMotion.RTEX.Properties.Resources.module;
                }
                node.Text = string.Format("[{0}]{1}", i, slave.DevName);
                node.ToolTips = string.Format("{0}({1})", slave.DevName, slave.MacId);
                topFigureControl1.NodeRoot.Nodes.Add(node);
            }
            topFigureControl1.RefreshUI();
            #endregion
            _IsInit = false;
        }
        /// <summary>
        /// Copies only comboBox_cycletime's pair into the config. The handlers already do this on
        /// each user change, so this also covers a selection made while _IsInit suppressed them.
        /// </summary>
        public void Save()
        {
            ComboBoxCycleTimeItem tit = comboBox_cycletime.SelectedItem as ComboBoxCycleTimeItem;
            if (tit != null)
            {
                RTEXContext.Config.Device.CycleTime = (int)tit.Time;
                RTEXContext.Config.Device.CycleCmdTime = (int)tit.CmdTime;
            }
        }
        /// <summary>
        /// Set while the constructor or RefreshUI assigns selections; both SelectedIndexChanged
        /// handlers return early while it is true.
        /// </summary>
        bool _IsInit = false;

        /// <summary>
        /// Writes the chosen pair to the config, then selects the same pair in comboBox_cycle. That
        /// raises comboBox_cycle's handler, which writes the same values and reselects this combo's
        /// current item. Because that index does not change, no further event fires, and the
        /// exchange ends after one round.
        /// </summary>
        private void comboBox_cycletime_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit)
                return;
            ComboBoxCycleTimeItem tit = comboBox_cycletime.SelectedItem as ComboBoxCycleTimeItem;
            if (tit != null)
            {
                RTEXContext.Config.Device.CycleTime = (int)tit.Time;
                RTEXContext.Config.Device.CycleCmdTime = (int)tit.CmdTime;
            }
            foreach (var item in comboBox_cycle.Items)
            {
                tit = (ComboBoxCycleTimeItem)item;
                if (tit.Time == RTEXContext.Config.Device.CycleTime && tit.CmdTime == RTEXContext.Config.Device.CycleCmdTime)
                {
                    comboBox_cycle.SelectedItem = tit;
                    break;
                }
            }
        }

        /// <summary>
        /// Mirrors the comboBox_cycletime handler: it writes the pair from comboBox_cycle, then
        /// aligns comboBox_cycletime, relying on the unchanged index to stop the back-and-forth.
        /// </summary>
        private void comboBox_cycle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit)
                return;
            ComboBoxCycleTimeItem tit = comboBox_cycle.SelectedItem as ComboBoxCycleTimeItem;
            if (tit != null)
            {
                RTEXContext.Config.Device.CycleTime = (int)tit.Time;
                RTEXContext.Config.Device.CycleCmdTime = (int)tit.CmdTime;
            }
            foreach (var item in comboBox_cycletime.Items)
            {
                tit = (ComboBoxCycleTimeItem)item;
                if (tit.Time == RTEXContext.Config.Device.CycleTime && tit.CmdTime == RTEXContext.Config.Device.CycleCmdTime)
                {
                    comboBox_cycletime.SelectedItem = tit;
                    break;
                }
            }
        }

        /// <summary>
        /// Repacks the INI text before asking the owning config form to download, so the displayed
        /// text reflects the config at the moment of download.
        /// </summary>
        private void button_download_Click(object sender, EventArgs e)
        {
            RTEXConfigPackge configp = new RTEXConfigPackge();
            textBox1.Text = configp.PackIni(RTEXContext.Config);
            RTEXContext.ConfigForm.DownloadConfig();
        }

        /// <summary>
        /// Does nothing without a controller; otherwise it re-runs Motion.Init.
        /// </summary>
        private void button_reset_Click(object sender, EventArgs e)
        {
            Evmenex.DMCMotion.Motions.MotionControllerBase Motion = RTEXContext.Motion;
            if (Motion == null)
                return;
            Motion.Init();
        }

        /// <summary>
        /// Only TopFigureControl.ClickEventArgs with a non-null Obj is handled. The root reports
        /// its Tag (the device config if a controller was present at refresh), and a slave node
        /// reports its RTEXDeviceSlave. Other object types raise nothing.
        /// </summary>
        private void topFigureControl1_Click(object sender, EventArgs e)
        {
            if ((e as Controls.TopFigureControl.ClickEventArgs) != null)
            {
                Controls.TopFigureControl.ClickEventArgs me = e as Controls.TopFigureControl.ClickEventArgs;
                if (me.Obj == null)
                    return;
                if (me.Obj is TopFigureControl.TopRoot)
                {
                    TopFigureControl.TopRoot root = me.Obj as TopFigureControl.TopRoot;
                    OnDeviceSelected(root.Tag);
                }
                else if (me.Obj is TopFigureControl.TopNodeItem)
                {
                    TopFigureControl.TopNodeItem node = me.Obj as TopFigureControl.TopNodeItem;
                    OnDeviceSelected(node.Tag);
                }
            }
        }

        /// <summary>
        /// Brings the page with the cycle-time group and device map to the front.
        /// </summary>
        public void SelectTabMaster()
        {
            tabControl1.SelectedTab = tabPage1;
        }
    }
}
