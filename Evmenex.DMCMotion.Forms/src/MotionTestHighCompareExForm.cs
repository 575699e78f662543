/*
 * Lets a user set up one high-speed compare channel of a motion controller, download its compare
 * points and watch its progress. When the tab loads, it builds a point table from the saved
 * config, fills the channel and auxiliary encoder lists from the controller's feature counts, and
 * reads the channel's current settings back into the controls. It then enables only the inputs the
 * selected mode uses and starts a background thread that polls encoder position, compare progress
 * and output pin level. On tab close the thread is stopped and the channel, positions and table
 * points are saved. The _IsInit flag is raised while code fills controls, so the selection
 * handlers ignore those changes.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Diagnostics;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;


using System.Data;

using Evmenex.DMCMotion.Util;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

using Evmenex.DMCMotion.RTEX;

using DY.Core;

using DY.Core.Configs;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 高速比较运动测试窗口。
    /// </summary>
    public class MotionTestHighCompareExForm : MotionTestTabFormBase
    {
        /// <summary>
        /// 高速比较运动测试配置实体。
        /// </summary>
        [System.Serializable]
        public class CompareHConfig : DY.Core.Configs.ConfigBase
        {
            /// <summary>
            /// 高速比较通道。
            /// </summary>
            public int HCmp { get { return _HCmp; } set { _HCmp = value; } }
            /// <summary>
            /// Holds the selected channel's combo index; LayoutUI falls back to channel 0 when the
            /// stored value is outside the list built from the controller.
            /// </summary>
            private int _HCmp = 0;

            /// <summary>
            /// 线性比较起始位置。
            /// </summary>
            public double LinerPos { get { return _LinerPos; } set { _LinerPos = value; } }
            private double _LinerPos = 0;

            /// <summary>
            /// 单一比较位置。
            /// </summary>
            public double CmpPos { get { return _CmpPos; } set { _CmpPos = value; } }
            private double _CmpPos = 0;

            /// <summary>
            /// ENC模式。
            /// </summary>
            public Int32 EncMode { get { return _EncMode; } set { _EncMode = value; } }
            private Int32 _EncMode = 0;

            /// <summary>
            /// 表格中的所有位置。
            /// </summary>
            public List<double> Poses { get { return _Poses; } }
            /// <summary>
            /// The property has no setter, but the list itself is changed in place: OnTabClose
            /// clears and refills it from the table, and InitTable reads it to build the rows.
            /// </summary>
            private List<double> _Poses = new List<double>();

            /// <summary>
            /// 保存实体对象。
            /// </summary>
            /// <returns></returns>
            public override bool Save()
            {
                // Save and Load build the same file name through MotionContext.GetSetPath, so a
                // saved config is the one read back on the next construction.
                return this.Save(MotionContext.GetSetPath("cmphex.config"));
            }

            /// <summary>
            /// 获取配置对象。
            /// </summary>
            /// <returns></returns>
            public static CompareHConfig Load()
            {
                // The as cast gives null when the loaded object is missing or is not a
                // CompareHConfig; in both cases a default config with empty positions is used
                // instead.
                CompareHConfig item = DY.Core.Configs.ConfigBase.Load(MotionContext.GetSetPath("cmphex.config")) as CompareHConfig;
                if (item == null)
                {
                    item = new CompareHConfig();
                }
                return item;
            }
        }

        
        

        /// <summary>
        /// 高速比较模式ComboBox项。
        /// </summary>
        private class ComboBoxItemMode
        {
            /// <summary>
            /// 模式。
            /// </summary>
            public CompareHModes Mode { get { return _Mode; } }
            /// <summary>
            /// Wraps a compare mode so the ComboBox can show text for it while RefreshValue and the
            /// download handler still read the enum value back through Mode.
            /// </summary>
            private CompareHModes _Mode = CompareHModes.ExtCompare;

            /// <summary>
            /// 高速比较模式ComboBox项。
            /// </summary>
            /// <param name="mode"></param>
            public ComboBoxItemMode(CompareHModes mode)
            {
                this._Mode = mode;
            }

            /// <summary>
            /// 返回描述。
            /// </summary>
            /// <returns></returns>
            public override string ToString()
            {
                // The ComboBox calls ToString to get each item's text, so the list shows the
                // controller's description of the mode.
                return MotionControllerBase.CompareHModeToString(this._Mode);
            }
        }


        #region 控件

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox textBox_remainedpoints;
        private System.Windows.Forms.TextBox textBox_runnedpoints;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.TextBox textBox_currentpoint;
        private System.Windows.Forms.Label label11;

        /// <summary>
        /// Bound to _Table in InitTable; its DataBindingComplete event drives the delayed row
        /// renumbering in DataDelayChanged.
        /// </summary>
        private Evmenex.DMCMotion.Forms.Controls.DataGridViewEx dataGridView1;

        private System.Windows.Forms.NumericUpDown numericUpDown_linernum;
        private System.Windows.Forms.NumericUpDown numericUpDown_linerinc;
        private System.Windows.Forms.NumericUpDown numericUpDown_linerpos;
        private System.Windows.Forms.NumericUpDown numericUpDown_pos;
        private System.Windows.Forms.NumericUpDown numericUpDown_pulse;
        private System.Windows.Forms.ComboBox comboBox_mode;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.ComboBox comboBox_state;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox comboBox_enc;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox comboBox_hcmp;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button button_download;
        private System.Windows.Forms.Button button_zeropos;
        private System.Windows.Forms.Button button_clear;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.TextBox textBox_enc;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label label20;
        #endregion

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            // components is disposed only when managed resources are being released; the base
            // class then releases the controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// 初始化控件。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestHighCompareExForm));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.textBox_remainedpoints = new System.Windows.Forms.TextBox();
            this.label20 = new System.Windows.Forms.Label();
            this.textBox_runnedpoints = new System.Windows.Forms.TextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.textBox_currentpoint = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.dataGridView1 = new Evmenex.DMCMotion.Forms.Controls.DataGridViewEx();
            this.numericUpDown_linernum = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_linerinc = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_linerpos = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_pos = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_pulse = new System.Windows.Forms.NumericUpDown();
            this.comboBox_mode = new System.Windows.Forms.ComboBox();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.comboBox_state = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.comboBox_enc = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.comboBox_hcmp = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.textBox_enc = new System.Windows.Forms.TextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.button_zeropos = new System.Windows.Forms.Button();
            this.button_clear = new System.Windows.Forms.Button();
            this.button_download = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_linernum)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_linerinc)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_linerpos)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pos)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pulse)).BeginInit();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.panel1);
            this.groupBox1.Controls.Add(this.dataGridView1);
            this.groupBox1.Controls.Add(this.numericUpDown_linernum);
            this.groupBox1.Controls.Add(this.numericUpDown_linerinc);
            this.groupBox1.Controls.Add(this.numericUpDown_linerpos);
            this.groupBox1.Controls.Add(this.numericUpDown_pos);
            this.groupBox1.Controls.Add(this.numericUpDown_pulse);
            this.groupBox1.Controls.Add(this.comboBox_mode);
            this.groupBox1.Controls.Add(this.label10);
            this.groupBox1.Controls.Add(this.label9);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.comboBox_state);
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.comboBox_enc);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.comboBox_hcmp);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.pictureBox1);
            this.panel1.Controls.Add(this.textBox_remainedpoints);
            this.panel1.Controls.Add(this.label20);
            this.panel1.Controls.Add(this.textBox_runnedpoints);
            this.panel1.Controls.Add(this.label13);
            this.panel1.Controls.Add(this.label12);
            this.panel1.Controls.Add(this.textBox_currentpoint);
            this.panel1.Controls.Add(this.label11);
            this.panel1.Name = "panel1";
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pictureBox1.Image = global::Evmenex.DMCMotion.Forms.Properties.Resources.led_green_16;
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            this.pictureBox1.Click += new System.EventHandler(this.pictureBox1_Click);
            // 
            // textBox_remainedpoints
            // 
            resources.ApplyResources(this.textBox_remainedpoints, "textBox_remainedpoints");
            this.textBox_remainedpoints.Name = "textBox_remainedpoints";
            this.textBox_remainedpoints.ReadOnly = true;
            // 
            // label20
            // 
            resources.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            // 
            // textBox_runnedpoints
            // 
            resources.ApplyResources(this.textBox_runnedpoints, "textBox_runnedpoints");
            this.textBox_runnedpoints.Name = "textBox_runnedpoints";
            this.textBox_runnedpoints.ReadOnly = true;
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // textBox_currentpoint
            // 
            resources.ApplyResources(this.textBox_currentpoint, "textBox_currentpoint");
            this.textBox_currentpoint.Name = "textBox_currentpoint";
            this.textBox_currentpoint.ReadOnly = true;
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // dataGridView1
            // 
            resources.ApplyResources(this.dataGridView1, "dataGridView1");
            this.dataGridView1.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowTemplate.Height = 23;
            this.dataGridView1.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dataGridView1_DataBindingComplete);
            // 
            // numericUpDown_linernum
            // 
            resources.ApplyResources(this.numericUpDown_linernum, "numericUpDown_linernum");
            this.numericUpDown_linernum.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_linernum.Minimum = new decimal(new int[] {
            1215752192,
            23,
            0,
            -2147483648});
            this.numericUpDown_linernum.Name = "numericUpDown_linernum";
            // 
            // numericUpDown_linerinc
            // 
            resources.ApplyResources(this.numericUpDown_linerinc, "numericUpDown_linerinc");
            this.numericUpDown_linerinc.DecimalPlaces = 3;
            this.numericUpDown_linerinc.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_linerinc.Minimum = new decimal(new int[] {
            1215752192,
            23,
            0,
            -2147483648});
            this.numericUpDown_linerinc.Name = "numericUpDown_linerinc";
            // 
            // numericUpDown_linerpos
            // 
            resources.ApplyResources(this.numericUpDown_linerpos, "numericUpDown_linerpos");
            this.numericUpDown_linerpos.DecimalPlaces = 3;
            this.numericUpDown_linerpos.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_linerpos.Minimum = new decimal(new int[] {
            1215752192,
            23,
            0,
            -2147483648});
            this.numericUpDown_linerpos.Name = "numericUpDown_linerpos";
            // 
            // numericUpDown_pos
            // 
            resources.ApplyResources(this.numericUpDown_pos, "numericUpDown_pos");
            this.numericUpDown_pos.DecimalPlaces = 3;
            this.numericUpDown_pos.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_pos.Minimum = new decimal(new int[] {
            1215752192,
            23,
            0,
            -2147483648});
            this.numericUpDown_pos.Name = "numericUpDown_pos";
            // 
            // numericUpDown_pulse
            // 
            resources.ApplyResources(this.numericUpDown_pulse, "numericUpDown_pulse");
            this.numericUpDown_pulse.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_pulse.Minimum = new decimal(new int[] {
            1215752192,
            23,
            0,
            -2147483648});
            this.numericUpDown_pulse.Name = "numericUpDown_pulse";
            // 
            // comboBox_mode
            // 
            resources.ApplyResources(this.comboBox_mode, "comboBox_mode");
            this.comboBox_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_mode.FormattingEnabled = true;
            this.comboBox_mode.Name = "comboBox_mode";
            this.comboBox_mode.SelectedIndexChanged += new System.EventHandler(this.comboBox_mode_SelectedIndexChanged);
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // comboBox_state
            // 
            resources.ApplyResources(this.comboBox_state, "comboBox_state");
            this.comboBox_state.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_state.FormattingEnabled = true;
            this.comboBox_state.Name = "comboBox_state";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // comboBox_enc
            // 
            resources.ApplyResources(this.comboBox_enc, "comboBox_enc");
            this.comboBox_enc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_enc.FormattingEnabled = true;
            this.comboBox_enc.Name = "comboBox_enc";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // comboBox_hcmp
            // 
            resources.ApplyResources(this.comboBox_hcmp, "comboBox_hcmp");
            this.comboBox_hcmp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_hcmp.FormattingEnabled = true;
            this.comboBox_hcmp.Name = "comboBox_hcmp";
            this.comboBox_hcmp.SelectedIndexChanged += new System.EventHandler(this.comboBox_hcmp_SelectedIndexChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.textBox_enc);
            this.panel2.Controls.Add(this.label14);
            this.panel2.Controls.Add(this.button_zeropos);
            this.panel2.Controls.Add(this.button_clear);
            this.panel2.Controls.Add(this.button_download);
            this.panel2.Name = "panel2";
            // 
            // textBox_enc
            // 
            resources.ApplyResources(this.textBox_enc, "textBox_enc");
            this.textBox_enc.Name = "textBox_enc";
            this.textBox_enc.ReadOnly = true;
            // 
            // label14
            // 
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            // 
            // button_zeropos
            // 
            resources.ApplyResources(this.button_zeropos, "button_zeropos");
            this.button_zeropos.Name = "button_zeropos";
            this.button_zeropos.UseVisualStyleBackColor = true;
            this.button_zeropos.Click += new System.EventHandler(this.button_zeropos_Click);
            // 
            // button_clear
            // 
            resources.ApplyResources(this.button_clear, "button_clear");
            this.button_clear.Name = "button_clear";
            this.button_clear.UseVisualStyleBackColor = true;
            this.button_clear.Click += new System.EventHandler(this.button_clear_Click);
            // 
            // button_download
            // 
            resources.ApplyResources(this.button_download, "button_download");
            this.button_download.Name = "button_download";
            this.button_download.UseVisualStyleBackColor = true;
            this.button_download.Click += new System.EventHandler(this.button_download_Click);
            // 
            // MotionTestHighCompareExForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.groupBox1);
            this.Name = "MotionTestHighCompareExForm";
            this.Load += new System.EventHandler(this.MotionTestHighCompareExForm_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_linernum)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_linerinc)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_linerpos)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pos)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pulse)).EndInit();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// 选项卡标题。
        /// </summary>
        public override string TabText
        {
            // The tab title is looked up by key, with the Chinese text as the fallback when the
            // key has no entry.
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighCompareExForm_1", "高速比较"); }
        }

        private IContainer components = null;


        /// <summary>
        /// 高速比较运动测试配置对象。
        /// </summary>
        private CompareHConfig _Config = null;

        /// <summary>
        /// 初始化标识。
        /// </summary>
        private bool _IsInit = false;

        /// <summary>
        /// 数据表格对象。
        /// </summary>
        private DataTable _Table = null;

        /// <summary>
        /// 数据延迟发生更改标识。
        /// </summary>
        private bool _IsDataDelayChanged = false;

        /// <summary>
        /// 上次数据发生改变的时间。
        /// </summary>
        private DateTime _DataDelayChangedTime = DateTime.Now;

        /// <summary>
        /// 高速比较运动测试构造函数。
        /// </summary>
        /// <param name="motion">运动控制器对象</param>
        public MotionTestHighCompareExForm(MotionControllerBase motion)
            : base(motion)
        {
            // Controls are created before the config is loaded, and the config is loaded before
            // OnTabLoad, because InitTable and LayoutUI both read _Config.
            this.InitializeComponent();

            this._Config = CompareHConfig.Load();
        }

        private void MotionTestHighCompareExForm_Load(object sender, EventArgs e)
        {
        }

        #region 运动控制器状态

        protected override void OnTabLoad()
        {
            // Order matters. The table is built first. LayoutUI fills the combo boxes next,
            // because RefreshValue reads comboBox_hcmp.SelectedIndex. RefreshUI needs the mode
            // that RefreshValue may select. Polling starts only after the controls hold valid
            // selections.
            this.InitTable();
            this.LayoutUI();
            this.RefreshValue();
            this.RefreshUI();
            this.RunAutoRefresh();
        }

        protected override void OnTabClose()
        {
            // The poll thread is stopped and waited for first, so it no longer reads or writes the
            // controls while their values are being saved.
            this.StopAutoRefresh();

            // Controls and _Table are only filled after OnTabLoad, so nothing is saved for a tab
            // that was never loaded.
            if (this.IsTabLoaded)
            {
                this._Config.HCmp = this.comboBox_hcmp.SelectedIndex;

                this._Config.CmpPos = Convert.ToDouble(this.numericUpDown_pos.Value);
                this._Config.LinerPos = Convert.ToDouble(this.numericUpDown_linerpos.Value);
                // The saved list is rebuilt from the table in row order; the Pos column is typed
                // double, and DataDelayChanged fills empty cells with 0.
                this._Config.Poses.Clear();
                for (int i = 0; i < this._Table.Rows.Count; i++)
                {
                    DataRow dr = this._Table.Rows[i];
                    this._Config.Poses.Add((double)dr["Pos"]);
                }

                this._Config.Save();
            }
        }

        protected override void OnCurrentTabChanged()
        {
            // The poll thread keeps running while the tab is hidden but sleeps in 100 ms steps
            // until this flag clears.
            this._IsAutoRefreshPause = !this.IsCurrentTab;
        }

        #endregion

        private void comboBox_hcmp_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Skips changes made by LayoutUI or RefreshValue while they fill the controls.
            if (this._IsInit) return;

            // Picking another channel re-reads that channel's settings from the controller before
            // the inputs are re-enabled for its mode.
            this.RefreshValue();
            this.RefreshUI();
        }

        private void comboBox_mode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this._IsInit) return;

            // A mode change only switches which inputs are enabled; nothing is sent to the
            // controller until download.
            this.RefreshUI();
        }

        /// <summary>
        /// 初始化界面选项。
        /// </summary>
        private void LayoutUI()
        {
            // Without a controller the combo boxes stay empty, and RefreshValue and RefreshUI then
            // return early on their empty selections.
            if (this.Motion == null) return;

            this._IsInit = true;

            MotionControllerBase m = this.Motion;

            this.comboBox_hcmp.Items.Clear();
            // One item per compare channel, so the item index is the channel number passed to
            // every CompareH call.
            for (int i = 0; i < m.CompareHFeature.CompareHNum; i++)
            {
                this.comboBox_hcmp.Items.Add(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighCompareExForm_2", "比较器{0}"), i));
            }
            if (this.comboBox_hcmp.Items.Count > 0)
            {
                // The saved channel is restored only if it still exists; for example, a saved 3 on
                // a controller with 2 channels selects channel 0.
                if (this._Config.HCmp >= 0 && this._Config.HCmp < this.comboBox_hcmp.Items.Count)
                {
                    this.comboBox_hcmp.SelectedIndex = this._Config.HCmp;
                }
                else
                {
                    this.comboBox_hcmp.SelectedIndex = 0;
                }
            }


            this.comboBox_enc.Items.Clear();
            // The item index is used as the auxiliary encoder number by both the poll thread and
            // the zero-position button.
            for (int i = 0; i < m.EncoderFeature.EncExNum; i++)
            {
                this.comboBox_enc.Items.Add(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighCompareExForm_3", "辅助编码器{0}"), i));
            }
            if (this.comboBox_enc.Items.Count > 0)
            {
                this.comboBox_enc.SelectedIndex = 0;
            }


            this.comboBox_mode.Items.Clear();
            // RefreshValue selects by Mode rather than by index, so this order only sets the
            // display order.
            this.comboBox_mode.Items.Add(new ComboBoxItemMode(CompareHModes.ExtCompare));
            this.comboBox_mode.Items.Add(new ComboBoxItemMode(CompareHModes.EqualNegative));
            this.comboBox_mode.Items.Add(new ComboBoxItemMode(CompareHModes.EqualPositive));
            this.comboBox_mode.Items.Add(new ComboBoxItemMode(CompareHModes.EqualCurrent));
            this.comboBox_mode.Items.Add(new ComboBoxItemMode(CompareHModes.PointTable));
            this.comboBox_mode.Items.Add(new ComboBoxItemMode(CompareHModes.PointLiner));
            this.comboBox_mode.SelectedIndex = 0;


            this.comboBox_state.Items.Clear();
            // Index 0 is low and index 1 is high; the download handler maps index 0 to false and
            // any other index to true.
            this.comboBox_state.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighCompareExForm_4", "低电平"));
            this.comboBox_state.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighCompareExForm_5", "高电平"));
            this.comboBox_state.SelectedIndex = 0;

            this.numericUpDown_pos.Value = new decimal(this._Config.CmpPos);
            this.numericUpDown_linerpos.Value = new decimal(this._Config.LinerPos);

            this._IsInit = false;
        }

        /// <summary>
        /// 从控制器读取当前比较器参数。
        /// </summary>
        private void RefreshValue()
        {
            // The index is -1 when the controller reports no channels; nothing is read then.
            int hcmp = this.comboBox_hcmp.SelectedIndex;
            if (hcmp < 0) return;

            MotionControllerBase m = this.Motion;
            if (m == null || !m.IsConnected) return;

            // Setting selections below would fire comboBox_mode_SelectedIndexChanged; the flag
            // makes that handler return, and the callers run RefreshUI themselves afterwards.
            this._IsInit = true;

            CompareHModes mode = CompareHModes.ExtCompare;
            // Each read is independent: a failed read leaves its controls as they were, and the
            // next read is still tried.
            MotionControllerResult r = m.CompareHGetMode(hcmp, ref mode);
            if (r == MotionControllerResult.Success)
            {
                // If the controller reports a mode not in the list, the current selection is kept.
                foreach (ComboBoxItemMode item in this.comboBox_mode.Items)
                {
                    if (item.Mode == mode)
                    {
                        this.comboBox_mode.SelectedItem = item;
                        break;
                    }
                }
            }

            int ienc = 0;
            PositionSources psrc = PositionSources.Command;
            bool state = false;
            int pulsewidth = 0;
            r = m.CompareHGet(hcmp, ref ienc, ref psrc, ref state, ref pulsewidth);
            if (r == MotionControllerResult.Success)
            {
                // An encoder number outside the list leaves the current encoder selection
                // unchanged.
                if (ienc >= 0 && ienc < this.comboBox_enc.Items.Count)
                {
                    this.comboBox_enc.SelectedIndex = ienc;
                }
                // A true output level maps to index 1, high level.
                this.comboBox_state.SelectedIndex = state ? 1 : 0;
                this.numericUpDown_pulse.Value = new decimal(pulsewidth);
            }

            int encex = this.comboBox_enc.SelectedIndex;

            double inc = 0;
            int num = 0;
            r = m.CompareHGetLiner(hcmp, ref inc, ref num);
            if (r == MotionControllerResult.Success)
            {
                // The controller's increment and count fill the linear inputs even when the
                // current mode does not use them.
                this.numericUpDown_linerinc.Value = new decimal(inc);
                this.numericUpDown_linernum.Value = new decimal(num);
            }

            int remain = 0;
            double crpos = 0;
            int runnum = 0;
            r = m.CompareHGetState(hcmp, ref remain, ref crpos, ref runnum);
            if (r == MotionControllerResult.Success)
            {
                this.textBox_remainedpoints.Text = remain.ToString();
                this.textBox_runnedpoints.Text = runnum.ToString();
                // The format shows at most three decimals, for example 12.34567 as "12.346" and
                // 5.0 as "5".
                this.textBox_currentpoint.Text = crpos.ToString("0.###");

            }

            this._IsInit = false;
        }

        private void RefreshUI()
        {
            // The selection is null before LayoutUI has filled the list, and then the enable
            // states are left as designed.
            ComboBoxItemMode m = (ComboBoxItemMode)this.comboBox_mode.SelectedItem;
            if (m == null) return;

            switch (m.Mode)
            {
                // External compare takes no parameters from this form, so every input is disabled.
                case CompareHModes.ExtCompare:
                    this.comboBox_state.Enabled = false;
                    this.numericUpDown_pos.Enabled = false;
                    this.numericUpDown_pulse.Enabled = false;
                    this.numericUpDown_linerinc.Enabled = false;
                    this.numericUpDown_linernum.Enabled = false;
                    this.numericUpDown_linerpos.Enabled = false;
                    this.dataGridView1.Enabled = false;
                    break;
                // The three equal modes use one compare position and the output level only.
                case CompareHModes.EqualNegative:
                case CompareHModes.EqualCurrent:
                case CompareHModes.EqualPositive:
                    this.comboBox_state.Enabled = true;
                    this.numericUpDown_pos.Enabled = true;
                    this.numericUpDown_pulse.Enabled = false;
                    this.numericUpDown_linerinc.Enabled = false;
                    this.numericUpDown_linernum.Enabled = false;
                    this.numericUpDown_linerpos.Enabled = false;
                    this.dataGridView1.Enabled = false;
                    break;
                // Table mode uses the grid's positions with the level and pulse width.
                case CompareHModes.PointTable:
                    this.comboBox_state.Enabled = true;
                    this.numericUpDown_pos.Enabled = false;
                    this.numericUpDown_pulse.Enabled = true;
                    this.numericUpDown_linerinc.Enabled = false;
                    this.numericUpDown_linernum.Enabled = false;
                    this.numericUpDown_linerpos.Enabled = false;
                    this.dataGridView1.Enabled = true;
                    break;
                // Linear mode uses start position, increment and count with the level and pulse
                // width; the table is disabled.
                case CompareHModes.PointLiner:
                    this.comboBox_state.Enabled = true;
                    this.numericUpDown_pos.Enabled = false;
                    this.numericUpDown_pulse.Enabled = true;
                    this.numericUpDown_linerinc.Enabled = true;
                    this.numericUpDown_linernum.Enabled = true;
                    this.numericUpDown_linerpos.Enabled = true;
                    this.dataGridView1.Enabled = false;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// 设置表格的初始化列。
        /// </summary>
        private void InitTable()
        {
            MotionControllerBase m = this.Motion;
            // With no controller _Table stays null, and the grid gets no columns or data source.
            if (m == null) return;

            DataTable datatable = new DataTable();
            this._Table = datatable;

            DataGridView dgv = this.dataGridView1;

            // The Index column is display-only: read-only, frozen, gray and always renumbered from
            // 1 by DataDelayChanged.
            DataColumn dc = new DataColumn("Index", typeof(int));
            datatable.Columns.Add(dc);
            DataGridViewColumn dgvc = new DataGridViewTextBoxColumn();
            dgvc.SortMode = DataGridViewColumnSortMode.NotSortable;
            dgvc.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighCompareExForm_6", "序号");
            dgvc.Name = dc.ColumnName;
            dgvc.DataPropertyName = dc.ColumnName;
            dgvc.ReadOnly = true;
            dgvc.Width = 50;
            dgvc.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dgvc.Frozen = true;
            dgvc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dgvc.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray;
            dgv.Columns.Add(dgvc);

            // The Pos column is the only editable one and fills the remaining width of the grid.
            dc = new DataColumn("Pos", typeof(double));
            datatable.Columns.Add(dc);
            dgvc = new DataGridViewTextBoxColumn();
            dgvc.SortMode = DataGridViewColumnSortMode.NotSortable;
            dgvc.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighCompareExForm_7", "位置");
            dgvc.Name = dc.ColumnName;
            dgvc.DataPropertyName = dc.ColumnName;
            dgvc.MinimumWidth = 80;
            dgvc.FillWeight = 100;
            dgvc.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dgvc.DefaultCellStyle.BackColor = System.Drawing.Color.Gainsboro;
            dgvc.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dgv.Columns.Add(dgvc);

            // Rows are rebuilt from the saved positions with 1-based numbers; for example, Poses
            // {1.5, 3.0} gives rows (1, 1.5) and (2, 3.0).
            for (int i = 0; i < this._Config.Poses.Count; i++)
            {
                DataRow dr = datatable.NewRow();
                dr["Index"] = i + 1;
                dr["Pos"] = this._Config.Poses[i];
                datatable.Rows.Add(dr);
            }

            // Binding the table raises DataBindingComplete, which starts the first renumbering
            // pass.
            dgv.DataSource = datatable;
        }

        private void dataGridView1_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            // Each binding completion restarts the delay in DataDelayChanged, so rapid edits lead
            // to a single renumbering pass.
            this.DataDelayChanged();
        }

        /// <summary>
        /// 数据发生改变。
        /// </summary>
        private void DataDelayChanged()
        {
            // An empty table has nothing to renumber, and no worker is started.
            if (this._Table == null || this._Table.Rows.Count <= 0) return;

            // The timestamp is refreshed on every call, even while a worker is already waiting,
            // which pushes back the point at which it runs.
            this._DataDelayChangedTime = DateTime.Now;
            // Only one worker waits at a time; later calls only move the timestamp.
            if (this._IsDataDelayChanged)
            {
                return;
            }
            this._IsDataDelayChanged = true;
            // The worker checks every 100 ms and proceeds once 300 ms pass with no new call; for
            // example, calls at 0 and 200 ms let it run at about 600 ms.
            ThreadPool.QueueUserWorkItem(delegate(object state)
            {
                while (true)
                {
                    TimeSpan ts = DateTime.Now - this._DataDelayChangedTime;
                    if (ts.TotalMilliseconds > 300)
                    {
                        break;
                    }

                    Thread.Sleep(100);
                }

                try
                {
                    // Runs on the UI thread because the table is bound to the grid. It renumbers
                    // every row from 1 and writes 0 into any empty Pos cell.
                    MethodInvoker m = delegate()
                    {
                        for (int i = 0; i < this._Table.Rows.Count; i++)
                        {
                            DataRow dr = this._Table.Rows[i];
                            dr["Index"] = i + 1;
                            if (dr["Pos"] == DBNull.Value)
                            {
                                dr["Pos"] = 0;
                            }
                        }
                    };
                    // Invoke blocks the worker until the UI thread finishes; any exception from
                    // it, such as one raised on a closed form, is caught and ignored.
                    this.Invoke(m);
                }
                catch (Exception)
                {
                }

                // Cleared only after the pass, so a change made after this point starts a new
                // worker.
                this._IsDataDelayChanged = false;
            });
        }

        /// <summary>
        /// The download order is: set the mode, set the encoder, source, level and pulse width,
        /// clear the old points, then add the points the selected mode uses.
        /// </summary>
        private void button_download_Click(object sender, EventArgs e)
        {
            MotionControllerBase m = this.Motion;
            if (m == null || !m.IsConnected) return;

            MotionControllerResult result = MotionControllerResult.None;

            int hcmp = this.comboBox_hcmp.SelectedIndex;
            ComboBoxItemMode mode = this.comboBox_mode.SelectedItem as ComboBoxItemMode;
            result = m.CompareHSetMode(hcmp, mode.Mode);

            int ienc = this.comboBox_enc.SelectedIndex;
            // The position source sent here is always Position, whatever RefreshValue read from
            // the controller.
            PositionSources psrc = PositionSources.Position;
            var state = (this.comboBox_state.SelectedIndex == 0 ? false : true);
            var pulsewidth = Convert.ToInt32(this.numericUpDown_pulse.Value);
            result = m.CompareHSet(hcmp, ienc, psrc, state, pulsewidth);

            // Clearing before adding keeps points from an earlier download out of the new set.
            result = m.CompareHClear(hcmp);

            switch (mode.Mode)
            {
                case CompareHModes.ExtCompare:
                    break;
                case CompareHModes.EqualNegative:
                case CompareHModes.EqualCurrent:
                case CompareHModes.EqualPositive:
                    {
                        // The equal modes send the single compare position.
                        var _pos = Convert.ToDouble(this.numericUpDown_pos.Value);
                        result = m.CompareHAdd(hcmp, _pos);
                    }
                    break;
                case CompareHModes.PointTable:
                    // Each table row is added in row order; for example, rows 1.5 and 3.0 give two
                    // CompareHAdd calls on the same channel.
                    for (int i = 0; i < this._Table.Rows.Count; i++)
                    {
                        DataRow dr = _Table.Rows[i];
                        double _pos = (double)dr["Pos"];
                        result = m.CompareHAdd(hcmp, _pos);
                    }
                    break;
                case CompareHModes.PointLiner:
                    {
                        var _pos = Convert.ToDouble(this.numericUpDown_linerpos.Value);
                        var _inc = Convert.ToDouble(this.numericUpDown_linerinc.Value);
                        var _num = Convert.ToInt32(this.numericUpDown_linernum.Value);
                        // The increment and count are set before the start position is added; for
                        // example, start 10, increment 2.5 and count 4 are sent as
                        // CompareHSetLiner(2.5, 4) and then CompareHAdd(10).
                        result = m.CompareHSetLiner(hcmp, _inc, _num);
                        result = m.CompareHAdd(hcmp, _pos);
                    }
                    break;
                default:
                    break;
            }
        }

        private void button_zeropos_Click(object sender, EventArgs e)
        {
            MotionControllerBase m = this.Motion;
            if (m == null || !m.IsConnected) return;

            MotionControllerResult result = MotionControllerResult.None;

            // Zeroes the position of the auxiliary encoder selected in comboBox_enc, the same
            // encoder the poll thread displays.
            int iaxis = this.comboBox_enc.SelectedIndex;
            result = m.SetEncoderPositionEx(iaxis, 0);
        }

        private void button_clear_Click(object sender, EventArgs e)
        {
            MotionControllerBase m = this.Motion;
            if (m == null || !m.IsConnected) return;

            MotionControllerResult result = MotionControllerResult.None;

            int hcmp = this.comboBox_hcmp.SelectedIndex;
            // Removes the points loaded on the selected channel without changing its mode or
            // output settings.
            result = m.CompareHClear(hcmp);
        }

        private void pictureBox1_Click(object sender, EventArgs e)
        {
            MotionControllerBase m = this.Motion;
            if (m == null || !m.IsConnected) return;

            // The channel comes from the combo box at click time, which can differ from the
            // channel last downloaded.
            var hcmp = this.comboBox_hcmp.SelectedIndex;
            bool state = false;
            // The current pin level is read, and the opposite level is written back, so a click
            // toggles the pin.
            MotionControllerResult r = m.CompareHReadPin(hcmp, ref state);
            r = m.CompareHWirtePin(hcmp, !state);
        }

        #region 指示灯图片

        /// <summary>
        /// The poll thread shows the green image for a high pin level and the gray image for a low
        /// one.
        /// </summary>
        private Image GetImageLEDGreen()
        { return Evmenex.DMCMotion.Forms.Properties.Resources.led_green_16; }
        private Image GetImageLEDRed()
        { return Evmenex.DMCMotion.Forms.Properties.Resources.led_red_16; }
        private Image GetImageLEDGray()
        { return Evmenex.DMCMotion.Forms.Properties.Resources.led_gray_16; }

        #endregion

        #region 自动刷新信息

        /// <summary>
        /// _IsAutoRefresh asks the poll thread to keep running; _IsAutoRefreshEnd turns true once
        /// the thread has finished; _IsAutoRefreshPause is set while the tab is not current.
        /// </summary>
        private Thread _AutoRefreshThread = null;
        private bool _IsAutoRefresh = false;
        private bool _IsAutoRefreshEnd = true;
        private bool _IsAutoRefreshPause = false;

        /// <summary>
        /// 启动自动刷新。
        /// </summary>
        private void RunAutoRefresh()
        {
            // Prevents a second poll thread while one is already running.
            if (this._IsAutoRefresh) return;
            if (this.Motion == null) return;

            this._IsAutoRefresh = true;
            // Cleared before the thread starts, so a StopAutoRefresh call made right away still
            // waits for it.
            this._IsAutoRefreshEnd = false;
            this._AutoRefreshThread = new Thread(new ThreadStart(delegate()
                {
                    // A short delay before the first poll.
                    System.Threading.Thread.Sleep(100);
                    this.RunAutoRefreshHandler();
                    // Both flags are reset when the handler returns, which lets StopAutoRefresh
                    // finish and allows RunAutoRefresh to start again.
                    this._IsAutoRefresh = false;
                    this._IsAutoRefreshEnd = true;
                }));
            // A background thread does not keep the process alive after the last foreground thread
            // exits.
            this._AutoRefreshThread.IsBackground = true;
            this._AutoRefreshThread.Start();
        }

        /// <summary>
        /// 停止自动刷新并等待刷新线程结束。
        /// </summary>
        private void StopAutoRefresh()
        {
            this._IsAutoRefresh = false;
            // The poll thread calls Invoke onto the UI thread, so this wait pumps messages with
            // DoEvents; a plain sleep could block those calls and the thread would never reach its
            // end flag.
            while (!this._IsAutoRefreshEnd)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }
        }

        private void RunAutoRefreshHandler()
        {
            MotionControllerBase m = this.Motion;

            var axiscount = m.AxisFeature.AxisNum;

            MotionControllerResult r = MotionControllerResult.None;

            // Holds the last pin level drawn, so the image is only redrawn when the level changes.
            bool state = false;

            try
            {
                MethodInvoker myInvoker = delegate()
                {
                    // state is still false here, so the indicator starts gray.
                    this.pictureBox1.Image = state ? GetImageLEDGreen() : GetImageLEDGray();
                };
                this.Invoke(myInvoker);
            }
            catch (Exception ex)
            {
                Debug.WriteLine(ex.Message);
            }

            while (true)
            {

                MethodInvoker myInvoker1 = null;
                MethodInvoker myInvoker2 = null;
                MethodInvoker myInvoker3 = null;


                // Stays 0 if reading the combo boxes fails, so that pass polls channel 0 and
                // encoder 0.
                var hcmp = 0;
                var enc = 0;

                #region 判断是否停止

                // The loop ends when the form is disposed or StopAutoRefresh clears the flag;
                // these are checked once per pass.
                if (this.IsDisposed || !this._IsAutoRefresh)
                {
                    return;
                }

                #endregion

                #region 冻结状态

                // A controller-wide freeze pauses polling without ending the thread.
                if (MotionControllerContext.Manager.IsFreeze)
                {
                    System.Threading.Thread.Sleep(100);
                    continue;
                }

                #endregion

                #region 判断是否连接

                if (m == null || !m.IsConnected)
                {
                    System.Threading.Thread.Sleep(100);
                    continue;
                }

                #endregion

                #region 暂停刷新

                if (this._IsAutoRefreshPause)
                {
                    System.Threading.Thread.Sleep(100);
                    continue;
                }

                #endregion

                #region 更新比较器和编码器参数
                try
                {
                    // The selections are read on the UI thread because the combo boxes belong to
                    // it.
                    myInvoker1 = delegate()
                        {
                            hcmp = this.comboBox_hcmp.SelectedIndex;
                            enc = this.comboBox_enc.SelectedIndex;
                        };
                    this.Invoke(myInvoker1);
                }
                catch (Exception ex)
                {
                    Debug.WriteLine(ex.Message);
                }
                #endregion

                #region 读取位置

                int _pos = 0;
                // The text box updates only on a successful read, so a failed read leaves the last
                // value shown.
                r = m.GetEncoderPositionEx(enc, ref _pos);

                if (r == MotionControllerResult.Success)
                {
                    try
                    {
                        myInvoker2 = delegate()
                        {
                            this.textBox_enc.Text = _pos.ToString();
                        };
                        this.Invoke(myInvoker2);
                    }
                    catch (Exception ex)
                    {
                        Debug.WriteLine(ex.Message);
                    }
                }

                #endregion

                #region 读取当前状态

              
                int remaincount = 0;
                int runnedcount = 0;
                double currentpos = 0;

                // The argument order is remaining, current position, then completed count; the
                // same order is used in RefreshValue.
                r = m.CompareHGetState(hcmp, ref remaincount, ref currentpos, ref runnedcount);

                if (r == MotionControllerResult.Success)
                {
                    try
                    {
                        myInvoker3 = delegate()
                        {
                            this.textBox_currentpoint.Text = currentpos.ToString("0.###");
                            this.textBox_remainedpoints.Text = remaincount.ToString();
                            this.textBox_runnedpoints.Text = runnedcount.ToString();
                        };
                        this.Invoke(myInvoker3);
                    }
                    catch (Exception ex)
                    {
                        Debug.WriteLine(ex.Message);
                    }
                }

                #endregion

                #region 读取电平状态

                bool state1 = false;
                r = m.CompareHReadPin(hcmp, ref state1);
                if (r == MotionControllerResult.Success)
                {
                    // The indicator image is replaced only when the level changes, which avoids an
                    // Invoke on every pass.
                    if (state1 != state)
                    {
                        state = state1;
                        try
                        {
                            MethodInvoker myInvoker = delegate()
                            {
                                this.pictureBox1.Image = state ? GetImageLEDGreen() : GetImageLEDGray();
                            };
                            this.Invoke(myInvoker);
                        }
                        catch (Exception ex)
                        {
                            Debug.WriteLine(ex.Message);
                        }
                    }
                }

                #endregion

                // With the 10 ms sleep plus the controller and Invoke calls, each pass takes a
                // little over 10 ms.
                Thread.Sleep(10);
            }
        }

        #endregion


    }
}
