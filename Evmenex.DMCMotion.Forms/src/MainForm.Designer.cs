namespace Evmenex.DMCMotion.Forms
{
    partial class MainForm
    {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源,为 true;否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.button_refresh = new System.Windows.Forms.Button();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.button_param = new System.Windows.Forms.Button();
            this.button_state = new System.Windows.Forms.Button();
            this.button_motiontest = new System.Windows.Forms.Button();
            this.button_busconfig = new System.Windows.Forms.Button();
            this.button_help = new System.Windows.Forms.Button();
            this.listView_dev = new System.Windows.Forms.ListView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_info1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_firmupdate1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_reset1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_warmreset1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_coldreset1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_orginreset1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_simulate1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_debug1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_monitor = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_logreader = new System.Windows.Forms.ToolStripMenuItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.toolStripStatusLabel_num = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel_canstate = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel_bus_errorcode = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripDropDownButton_other = new System.Windows.Forms.ToolStripDropDownButton();
            this.toolStripMenuItem_info = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_firmupdate = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_reset = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_warmreset = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_coldreset = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_orginreset = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_simulate = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_output = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_debug = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_errorcode = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_set = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_driver = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_language = new System.Windows.Forms.ToolStripMenuItem();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.flowLayoutPanel1.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // button_refresh
            // 
            resources.ApplyResources(this.button_refresh, "button_refresh");
            this.button_refresh.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.refresh;
            this.button_refresh.Name = "button_refresh";
            this.button_refresh.UseVisualStyleBackColor = true;
            this.button_refresh.Click += new System.EventHandler(this.button_refresh_Click);
            // 
            // flowLayoutPanel1
            // 
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Controls.Add(this.button_refresh);
            this.flowLayoutPanel1.Controls.Add(this.button_param);
            this.flowLayoutPanel1.Controls.Add(this.button_state);
            this.flowLayoutPanel1.Controls.Add(this.button_motiontest);
            this.flowLayoutPanel1.Controls.Add(this.button_busconfig);
            this.flowLayoutPanel1.Controls.Add(this.button_help);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // button_param
            // 
            resources.ApplyResources(this.button_param, "button_param");
            this.button_param.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.config;
            this.button_param.Name = "button_param";
            this.button_param.UseVisualStyleBackColor = true;
            this.button_param.Click += new System.EventHandler(this.button_param_Click);
            // 
            // button_state
            // 
            resources.ApplyResources(this.button_state, "button_state");
            this.button_state.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.status;
            this.button_state.Name = "button_state";
            this.button_state.UseVisualStyleBackColor = true;
            this.button_state.Click += new System.EventHandler(this.button_state_Click);
            // 
            // button_motiontest
            // 
            resources.ApplyResources(this.button_motiontest, "button_motiontest");
            this.button_motiontest.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.movetest;
            this.button_motiontest.Name = "button_motiontest";
            this.button_motiontest.UseVisualStyleBackColor = true;
            this.button_motiontest.Click += new System.EventHandler(this.button_motiontest_Click);
            // 
            // button_busconfig
            // 
            resources.ApplyResources(this.button_busconfig, "button_busconfig");
            this.button_busconfig.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.config;
            this.button_busconfig.Name = "button_busconfig";
            this.button_busconfig.UseVisualStyleBackColor = true;
            this.button_busconfig.Click += new System.EventHandler(this.button_busconfig_Click);
            // 
            // button_help
            // 
            resources.ApplyResources(this.button_help, "button_help");
            this.button_help.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.Help;
            this.button_help.Name = "button_help";
            this.button_help.UseVisualStyleBackColor = true;
            this.button_help.Click += new System.EventHandler(this.button_help_Click);
            // 
            // listView_dev
            // 
            resources.ApplyResources(this.listView_dev, "listView_dev");
            this.listView_dev.BackColor = System.Drawing.Color.Azure;
            this.listView_dev.ContextMenuStrip = this.contextMenuStrip1;
            this.listView_dev.HideSelection = false;
            this.listView_dev.LargeImageList = this.imageList1;
            this.listView_dev.Name = "listView_dev";
            this.listView_dev.OwnerDraw = true;
            this.listView_dev.ShowItemToolTips = true;
            this.listView_dev.SmallImageList = this.imageList1;
            this.listView_dev.UseCompatibleStateImageBehavior = false;
            this.listView_dev.DrawItem += new System.Windows.Forms.DrawListViewItemEventHandler(this.listView_dev_DrawItem);
            this.listView_dev.SelectedIndexChanged += new System.EventHandler(this.listView_dev_SelectedIndexChanged);
            // 
            // contextMenuStrip1
            // 
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_info1,
            this.toolStripMenuItem_firmupdate1,
            this.toolStripMenuItem_reset1,
            this.toolStripMenuItem_simulate1,
            this.toolStripMenuItem_debug1,
            this.toolStripMenuItem_monitor,
            this.toolStripMenuItem_logreader});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // toolStripMenuItem_info1
            // 
            resources.ApplyResources(this.toolStripMenuItem_info1, "toolStripMenuItem_info1");
            this.toolStripMenuItem_info1.Name = "toolStripMenuItem_info1";
            this.toolStripMenuItem_info1.Click += new System.EventHandler(this.toolStripMenuItem_info1_Click);
            // 
            // toolStripMenuItem_firmupdate1
            // 
            resources.ApplyResources(this.toolStripMenuItem_firmupdate1, "toolStripMenuItem_firmupdate1");
            this.toolStripMenuItem_firmupdate1.Name = "toolStripMenuItem_firmupdate1";
            this.toolStripMenuItem_firmupdate1.Click += new System.EventHandler(this.toolStripMenuItem_firmupdate1_Click);
            // 
            // toolStripMenuItem_reset1
            // 
            resources.ApplyResources(this.toolStripMenuItem_reset1, "toolStripMenuItem_reset1");
            this.toolStripMenuItem_reset1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_warmreset1,
            this.toolStripMenuItem_coldreset1,
            this.toolStripMenuItem_orginreset1});
            this.toolStripMenuItem_reset1.Name = "toolStripMenuItem_reset1";
            // 
            // toolStripMenuItem_warmreset1
            // 
            resources.ApplyResources(this.toolStripMenuItem_warmreset1, "toolStripMenuItem_warmreset1");
            this.toolStripMenuItem_warmreset1.Name = "toolStripMenuItem_warmreset1";
            this.toolStripMenuItem_warmreset1.Click += new System.EventHandler(this.toolStripMenuItem_warmreset1_Click);
            // 
            // toolStripMenuItem_coldreset1
            // 
            resources.ApplyResources(this.toolStripMenuItem_coldreset1, "toolStripMenuItem_coldreset1");
            this.toolStripMenuItem_coldreset1.Name = "toolStripMenuItem_coldreset1";
            this.toolStripMenuItem_coldreset1.Click += new System.EventHandler(this.toolStripMenuItem_coldreset1_Click);
            // 
            // toolStripMenuItem_orginreset1
            // 
            resources.ApplyResources(this.toolStripMenuItem_orginreset1, "toolStripMenuItem_orginreset1");
            this.toolStripMenuItem_orginreset1.Name = "toolStripMenuItem_orginreset1";
            this.toolStripMenuItem_orginreset1.Click += new System.EventHandler(this.toolStripMenuItem_orginreset1_Click);
            // 
            // toolStripMenuItem_simulate1
            // 
            resources.ApplyResources(this.toolStripMenuItem_simulate1, "toolStripMenuItem_simulate1");
            this.toolStripMenuItem_simulate1.Name = "toolStripMenuItem_simulate1";
            this.toolStripMenuItem_simulate1.Click += new System.EventHandler(this.toolStripMenuItem_simulate1_Click);
            // 
            // toolStripMenuItem_debug1
            // 
            resources.ApplyResources(this.toolStripMenuItem_debug1, "toolStripMenuItem_debug1");
            this.toolStripMenuItem_debug1.Name = "toolStripMenuItem_debug1";
            this.toolStripMenuItem_debug1.Click += new System.EventHandler(this.toolStripMenuItem_debug1_Click);
            // 
            // toolStripMenuItem_monitor
            // 
            resources.ApplyResources(this.toolStripMenuItem_monitor, "toolStripMenuItem_monitor");
            this.toolStripMenuItem_monitor.Name = "toolStripMenuItem_monitor";
            this.toolStripMenuItem_monitor.Click += new System.EventHandler(this.toolStripMenuItem_monitor_Click);
            // 
            // toolStripMenuItem_logreader
            // 
            resources.ApplyResources(this.toolStripMenuItem_logreader, "toolStripMenuItem_logreader");
            this.toolStripMenuItem_logreader.Name = "toolStripMenuItem_logreader";
            this.toolStripMenuItem_logreader.Click += new System.EventHandler(this.toolStripMenuItem_logreader_Click);
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            resources.ApplyResources(this.imageList1, "imageList1");
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // statusStrip1
            // 
            resources.ApplyResources(this.statusStrip1, "statusStrip1");
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabel_num,
            this.toolStripStatusLabel_canstate,
            this.toolStripStatusLabel_bus_errorcode,
            this.toolStripDropDownButton_other});
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.ShowItemToolTips = true;
            // 
            // toolStripStatusLabel_num
            // 
            resources.ApplyResources(this.toolStripStatusLabel_num, "toolStripStatusLabel_num");
            this.toolStripStatusLabel_num.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel_num.Name = "toolStripStatusLabel_num";
            this.toolStripStatusLabel_num.Spring = true;
            // 
            // toolStripStatusLabel_canstate
            // 
            resources.ApplyResources(this.toolStripStatusLabel_canstate, "toolStripStatusLabel_canstate");
            this.toolStripStatusLabel_canstate.AutoToolTip = true;
            this.toolStripStatusLabel_canstate.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel_canstate.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.led_green;
            this.toolStripStatusLabel_canstate.IsLink = true;
            this.toolStripStatusLabel_canstate.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
            this.toolStripStatusLabel_canstate.Name = "toolStripStatusLabel_canstate";
            this.toolStripStatusLabel_canstate.Padding = new System.Windows.Forms.Padding(5, 0, 5, 0);
            this.toolStripStatusLabel_canstate.Click += new System.EventHandler(this.toolStripStatusLabel_canstate_Click);
            // 
            // toolStripStatusLabel_bus_errorcode
            // 
            resources.ApplyResources(this.toolStripStatusLabel_bus_errorcode, "toolStripStatusLabel_bus_errorcode");
            this.toolStripStatusLabel_bus_errorcode.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel_bus_errorcode.Name = "toolStripStatusLabel_bus_errorcode";
            this.toolStripStatusLabel_bus_errorcode.Click += new System.EventHandler(this.toolStripStatusLabel_bus_errorcode_Click);
            // 
            // toolStripDropDownButton_other
            // 
            resources.ApplyResources(this.toolStripDropDownButton_other, "toolStripDropDownButton_other");
            this.toolStripDropDownButton_other.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripDropDownButton_other.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_info,
            this.toolStripMenuItem_firmupdate,
            this.toolStripMenuItem_reset,
            this.toolStripMenuItem_simulate,
            this.toolStripMenuItem_output,
            this.toolStripMenuItem_debug,
            this.toolStripMenuItem_errorcode,
            this.toolStripMenuItem_set,
            this.toolStripMenuItem_driver,
            this.toolStripMenuItem_language});
            this.toolStripDropDownButton_other.Name = "toolStripDropDownButton_other";
            this.toolStripDropDownButton_other.DropDownOpening += new System.EventHandler(this.toolStripDropDownButton_other_DropDownOpening);
            // 
            // toolStripMenuItem_info
            // 
            resources.ApplyResources(this.toolStripMenuItem_info, "toolStripMenuItem_info");
            this.toolStripMenuItem_info.Name = "toolStripMenuItem_info";
            this.toolStripMenuItem_info.Click += new System.EventHandler(this.toolStripMenuItem_info_Click);
            // 
            // toolStripMenuItem_firmupdate
            // 
            resources.ApplyResources(this.toolStripMenuItem_firmupdate, "toolStripMenuItem_firmupdate");
            this.toolStripMenuItem_firmupdate.Name = "toolStripMenuItem_firmupdate";
            this.toolStripMenuItem_firmupdate.Click += new System.EventHandler(this.toolStripMenuItem_firmupdate_Click);
            // 
            // toolStripMenuItem_reset
            // 
            resources.ApplyResources(this.toolStripMenuItem_reset, "toolStripMenuItem_reset");
            this.toolStripMenuItem_reset.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_warmreset,
            this.toolStripMenuItem_coldreset,
            this.toolStripMenuItem_orginreset});
            this.toolStripMenuItem_reset.Name = "toolStripMenuItem_reset";
            // 
            // toolStripMenuItem_warmreset
            // 
            resources.ApplyResources(this.toolStripMenuItem_warmreset, "toolStripMenuItem_warmreset");
            this.toolStripMenuItem_warmreset.Name = "toolStripMenuItem_warmreset";
            this.toolStripMenuItem_warmreset.Click += new System.EventHandler(this.toolStripMenuItem_warmreset_Click);
            // 
            // toolStripMenuItem_coldreset
            // 
            resources.ApplyResources(this.toolStripMenuItem_coldreset, "toolStripMenuItem_coldreset");
            this.toolStripMenuItem_coldreset.Name = "toolStripMenuItem_coldreset";
            this.toolStripMenuItem_coldreset.Click += new System.EventHandler(this.toolStripMenuItem_coldreset_Click);
            // 
            // toolStripMenuItem_orginreset
            // 
            resources.ApplyResources(this.toolStripMenuItem_orginreset, "toolStripMenuItem_orginreset");
            this.toolStripMenuItem_orginreset.Name = "toolStripMenuItem_orginreset";
            this.toolStripMenuItem_orginreset.Click += new System.EventHandler(this.toolStripMenuItem_orginreset_Click);
            // 
            // toolStripMenuItem_simulate
            // 
            resources.ApplyResources(this.toolStripMenuItem_simulate, "toolStripMenuItem_simulate");
            this.toolStripMenuItem_simulate.Name = "toolStripMenuItem_simulate";
            this.toolStripMenuItem_simulate.Click += new System.EventHandler(this.toolStripMenuItem_simulate_Click);
            // 
            // toolStripMenuItem_output
            // 
            resources.ApplyResources(this.toolStripMenuItem_output, "toolStripMenuItem_output");
            this.toolStripMenuItem_output.Name = "toolStripMenuItem_output";
            this.toolStripMenuItem_output.Click += new System.EventHandler(this.toolStripMenuItem_output_Click);
            // 
            // toolStripMenuItem_debug
            // 
            resources.ApplyResources(this.toolStripMenuItem_debug, "toolStripMenuItem_debug");
            this.toolStripMenuItem_debug.Name = "toolStripMenuItem_debug";
            this.toolStripMenuItem_debug.Click += new System.EventHandler(this.toolStripMenuItem_debug_Click);
            // 
            // toolStripMenuItem_errorcode
            // 
            resources.ApplyResources(this.toolStripMenuItem_errorcode, "toolStripMenuItem_errorcode");
            this.toolStripMenuItem_errorcode.Name = "toolStripMenuItem_errorcode";
            this.toolStripMenuItem_errorcode.Click += new System.EventHandler(this.toolStripMenuItem_errorcode_Click);
            // 
            // toolStripMenuItem_set
            // 
            resources.ApplyResources(this.toolStripMenuItem_set, "toolStripMenuItem_set");
            this.toolStripMenuItem_set.Name = "toolStripMenuItem_set";
            this.toolStripMenuItem_set.Click += new System.EventHandler(this.toolStripMenuItem_set_Click);
            // 
            // toolStripMenuItem_driver
            // 
            resources.ApplyResources(this.toolStripMenuItem_driver, "toolStripMenuItem_driver");
            this.toolStripMenuItem_driver.Name = "toolStripMenuItem_driver";
            this.toolStripMenuItem_driver.Click += new System.EventHandler(this.toolStripMenuItem_driver_Click);
            // 
            // toolStripMenuItem_language
            // 
            resources.ApplyResources(this.toolStripMenuItem_language, "toolStripMenuItem_language");
            this.toolStripMenuItem_language.Name = "toolStripMenuItem_language";
            this.toolStripMenuItem_language.Click += new System.EventHandler(this.toolStripMenuItem_language_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // MainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.listView_dev);
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "MainForm";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MainForm_FormClosed);
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.contextMenuStrip1.ResumeLayout(false);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button button_refresh;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Button button_param;
        private System.Windows.Forms.Button button_state;
        private System.Windows.Forms.Button button_motiontest;
        private System.Windows.Forms.Button button_busconfig;
        private System.Windows.Forms.Button button_help;
        private System.Windows.Forms.ListView listView_dev;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel_num;
        private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButton_other;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_output;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_info;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_firmupdate;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_reset;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_simulate;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_debug;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_errorcode;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_set;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_warmreset;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_coldreset;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel_canstate;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_info1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_firmupdate1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_reset1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_coldreset1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_warmreset1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_simulate1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_monitor;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_debug1;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel_bus_errorcode;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_logreader;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_driver;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_language;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_orginreset1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_orginreset;
    }
}
