using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.Forms
{
    public partial class MotionTestSingleAxisForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        /// <summary> 
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestSingleAxisForm));
            this.panel2 = new System.Windows.Forms.Panel();
            this.flowLayoutPanel3 = new System.Windows.Forms.FlowLayoutPanel();
            this.button_Run = new System.Windows.Forms.Button();
            this.button_Stop = new System.Windows.Forms.Button();
            this.button_EmgStop = new System.Windows.Forms.Button();
            this.button_ZeroPos = new System.Windows.Forms.Button();
            this.button_ChangeSpeed = new System.Windows.Forms.Button();
            this.button_ChangePos = new System.Windows.Forms.Button();
            this.button_sevon = new System.Windows.Forms.Button();
            this.button_sevoff = new System.Windows.Forms.Button();
            this.button_axiserrcodeclear = new System.Windows.Forms.Button();
            this.button_sevon_all = new System.Windows.Forms.Button();
            this.button_sevoff_all = new System.Windows.Forms.Button();
            this.button_servset = new System.Windows.Forms.Button();
            this.groupBox_Mode = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.comboBox_MoveMode = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.panel14 = new System.Windows.Forms.Panel();
            this.comboBox_EtherCATRunMode = new System.Windows.Forms.ComboBox();
            this.label9 = new System.Windows.Forms.Label();
            this.panel7 = new System.Windows.Forms.Panel();
            this.comboBox_StopMode = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.panel6 = new System.Windows.Forms.Panel();
            this.comboBox_PosMode = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.panel4 = new System.Windows.Forms.Panel();
            this.comboBox_PosSource = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.numericUpDown_RepeatInterval = new System.Windows.Forms.NumericUpDown();
            this.label5 = new System.Windows.Forms.Label();
            this.panel8 = new System.Windows.Forms.Panel();
            this.button_gear_set = new System.Windows.Forms.Button();
            this.label10 = new System.Windows.Forms.Label();
            this.groupBox_Scope = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel9 = new System.Windows.Forms.Panel();
            this.checkBox_PosTime = new System.Windows.Forms.CheckBox();
            this.panel10 = new System.Windows.Forms.Panel();
            this.checkBox_SpeedTime = new System.Windows.Forms.CheckBox();
            this.panel11 = new System.Windows.Forms.Panel();
            this.checkBox_PlanXY = new System.Windows.Forms.CheckBox();
            this.panel12 = new System.Windows.Forms.Panel();
            this.button4 = new System.Windows.Forms.Button();
            this.button3 = new System.Windows.Forms.Button();
            this.checkBox_Trace = new System.Windows.Forms.CheckBox();
            this.panel13 = new System.Windows.Forms.Panel();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.numericUpDown3 = new System.Windows.Forms.NumericUpDown();
            this.label8 = new System.Windows.Forms.Label();
            this.numericUpDown2 = new System.Windows.Forms.NumericUpDown();
            this.label7 = new System.Windows.Forms.Label();
            this.numericUpDown1 = new System.Windows.Forms.NumericUpDown();
            this.label6 = new System.Windows.Forms.Label();
            this.button1 = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.motionAxisIOInPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel();
            this.motionAxisStatePanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_selectaxis = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_mutiset = new System.Windows.Forms.ToolStripMenuItem();
            this.worktimer = new System.Windows.Forms.Timer(this.components);
            this.panel2.SuspendLayout();
            this.flowLayoutPanel3.SuspendLayout();
            this.groupBox_Mode.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel5.SuspendLayout();
            this.panel14.SuspendLayout();
            this.panel7.SuspendLayout();
            this.panel6.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_RepeatInterval)).BeginInit();
            this.panel8.SuspendLayout();
            this.groupBox_Scope.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.panel9.SuspendLayout();
            this.panel10.SuspendLayout();
            this.panel11.SuspendLayout();
            this.panel12.SuspendLayout();
            this.panel13.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).BeginInit();
            this.panel1.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.flowLayoutPanel3);
            this.panel2.Controls.Add(this.groupBox_Mode);
            this.panel2.Controls.Add(this.groupBox_Scope);
            this.panel2.Name = "panel2";
            // 
            // flowLayoutPanel3
            // 
            resources.ApplyResources(this.flowLayoutPanel3, "flowLayoutPanel3");
            this.flowLayoutPanel3.Controls.Add(this.button_Run);
            this.flowLayoutPanel3.Controls.Add(this.button_Stop);
            this.flowLayoutPanel3.Controls.Add(this.button_EmgStop);
            this.flowLayoutPanel3.Controls.Add(this.button_ZeroPos);
            this.flowLayoutPanel3.Controls.Add(this.button_ChangeSpeed);
            this.flowLayoutPanel3.Controls.Add(this.button_ChangePos);
            this.flowLayoutPanel3.Controls.Add(this.button_sevon);
            this.flowLayoutPanel3.Controls.Add(this.button_sevoff);
            this.flowLayoutPanel3.Controls.Add(this.button_axiserrcodeclear);
            this.flowLayoutPanel3.Controls.Add(this.button_sevon_all);
            this.flowLayoutPanel3.Controls.Add(this.button_sevoff_all);
            this.flowLayoutPanel3.Controls.Add(this.button_servset);
            this.flowLayoutPanel3.Name = "flowLayoutPanel3";
            // 
            // button_Run
            // 
            resources.ApplyResources(this.button_Run, "button_Run");
            this.button_Run.Name = "button_Run";
            this.button_Run.UseVisualStyleBackColor = true;
            this.button_Run.Click += new System.EventHandler(this.button_Run_Click);
            // 
            // button_Stop
            // 
            resources.ApplyResources(this.button_Stop, "button_Stop");
            this.button_Stop.Name = "button_Stop";
            this.button_Stop.UseVisualStyleBackColor = true;
            this.button_Stop.Click += new System.EventHandler(this.button_Stop_Click);
            // 
            // button_EmgStop
            // 
            resources.ApplyResources(this.button_EmgStop, "button_EmgStop");
            this.button_EmgStop.Name = "button_EmgStop";
            this.button_EmgStop.UseVisualStyleBackColor = true;
            this.button_EmgStop.Click += new System.EventHandler(this.button_EmgStop_Click);
            // 
            // button_ZeroPos
            // 
            resources.ApplyResources(this.button_ZeroPos, "button_ZeroPos");
            this.button_ZeroPos.Name = "button_ZeroPos";
            this.button_ZeroPos.UseVisualStyleBackColor = true;
            this.button_ZeroPos.Click += new System.EventHandler(this.button_ZeroPos_Click);
            // 
            // button_ChangeSpeed
            // 
            resources.ApplyResources(this.button_ChangeSpeed, "button_ChangeSpeed");
            this.button_ChangeSpeed.Name = "button_ChangeSpeed";
            this.button_ChangeSpeed.UseVisualStyleBackColor = true;
            this.button_ChangeSpeed.Click += new System.EventHandler(this.button_ChangeSpeed_Click);
            // 
            // button_ChangePos
            // 
            resources.ApplyResources(this.button_ChangePos, "button_ChangePos");
            this.button_ChangePos.Name = "button_ChangePos";
            this.button_ChangePos.UseVisualStyleBackColor = true;
            this.button_ChangePos.Click += new System.EventHandler(this.button_ChangePos_Click);
            // 
            // button_sevon
            // 
            resources.ApplyResources(this.button_sevon, "button_sevon");
            this.button_sevon.Name = "button_sevon";
            this.button_sevon.UseVisualStyleBackColor = true;
            this.button_sevon.Click += new System.EventHandler(this.button_sevon_Click);
            // 
            // button_sevoff
            // 
            resources.ApplyResources(this.button_sevoff, "button_sevoff");
            this.button_sevoff.Name = "button_sevoff";
            this.button_sevoff.UseVisualStyleBackColor = true;
            this.button_sevoff.Click += new System.EventHandler(this.button_sevoff_Click);
            // 
            // button_axiserrcodeclear
            // 
            resources.ApplyResources(this.button_axiserrcodeclear, "button_axiserrcodeclear");
            this.button_axiserrcodeclear.Name = "button_axiserrcodeclear";
            this.button_axiserrcodeclear.UseVisualStyleBackColor = true;
            this.button_axiserrcodeclear.Click += new System.EventHandler(this.button_axiserrcodeclear_Click);
            // 
            // button_sevon_all
            // 
            resources.ApplyResources(this.button_sevon_all, "button_sevon_all");
            this.button_sevon_all.Name = "button_sevon_all";
            this.button_sevon_all.UseVisualStyleBackColor = true;
            this.button_sevon_all.Click += new System.EventHandler(this.button_sevon_all_Click);
            // 
            // button_sevoff_all
            // 
            resources.ApplyResources(this.button_sevoff_all, "button_sevoff_all");
            this.button_sevoff_all.Name = "button_sevoff_all";
            this.button_sevoff_all.UseVisualStyleBackColor = true;
            this.button_sevoff_all.Click += new System.EventHandler(this.button_sevoff_all_Click);
            // 
            // button_servset
            // 
            resources.ApplyResources(this.button_servset, "button_servset");
            this.button_servset.Name = "button_servset";
            this.button_servset.UseVisualStyleBackColor = true;
            this.button_servset.Click += new System.EventHandler(this.button_servset_Click);
            // 
            // groupBox_Mode
            // 
            this.groupBox_Mode.Controls.Add(this.flowLayoutPanel1);
            resources.ApplyResources(this.groupBox_Mode, "groupBox_Mode");
            this.groupBox_Mode.Name = "groupBox_Mode";
            this.groupBox_Mode.TabStop = false;
            // 
            // flowLayoutPanel1
            // 
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Controls.Add(this.panel5);
            this.flowLayoutPanel1.Controls.Add(this.panel14);
            this.flowLayoutPanel1.Controls.Add(this.panel7);
            this.flowLayoutPanel1.Controls.Add(this.panel6);
            this.flowLayoutPanel1.Controls.Add(this.panel4);
            this.flowLayoutPanel1.Controls.Add(this.panel3);
            this.flowLayoutPanel1.Controls.Add(this.panel8);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.comboBox_MoveMode);
            this.panel5.Controls.Add(this.label1);
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // comboBox_MoveMode
            // 
            this.comboBox_MoveMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_MoveMode.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_MoveMode, "comboBox_MoveMode");
            this.comboBox_MoveMode.Name = "comboBox_MoveMode";
            this.comboBox_MoveMode.SelectedIndexChanged += new System.EventHandler(this.comboBox_MoveMode_SelectedIndexChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel14
            // 
            this.panel14.Controls.Add(this.comboBox_EtherCATRunMode);
            this.panel14.Controls.Add(this.label9);
            resources.ApplyResources(this.panel14, "panel14");
            this.panel14.Name = "panel14";
            // 
            // comboBox_EtherCATRunMode
            // 
            this.comboBox_EtherCATRunMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_EtherCATRunMode.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_EtherCATRunMode, "comboBox_EtherCATRunMode");
            this.comboBox_EtherCATRunMode.Name = "comboBox_EtherCATRunMode";
            this.comboBox_EtherCATRunMode.SelectedIndexChanged += new System.EventHandler(this.comboBox_EtherCATRunMode_SelectedIndexChanged);
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // panel7
            // 
            this.panel7.Controls.Add(this.comboBox_StopMode);
            this.panel7.Controls.Add(this.label4);
            resources.ApplyResources(this.panel7, "panel7");
            this.panel7.Name = "panel7";
            // 
            // comboBox_StopMode
            // 
            this.comboBox_StopMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_StopMode.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_StopMode, "comboBox_StopMode");
            this.comboBox_StopMode.Name = "comboBox_StopMode";
            this.comboBox_StopMode.SelectedIndexChanged += new System.EventHandler(this.comboBox_StopMode_SelectedIndexChanged);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // panel6
            // 
            this.panel6.Controls.Add(this.comboBox_PosMode);
            this.panel6.Controls.Add(this.label3);
            resources.ApplyResources(this.panel6, "panel6");
            this.panel6.Name = "panel6";
            // 
            // comboBox_PosMode
            // 
            this.comboBox_PosMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_PosMode.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_PosMode, "comboBox_PosMode");
            this.comboBox_PosMode.Name = "comboBox_PosMode";
            this.comboBox_PosMode.SelectedIndexChanged += new System.EventHandler(this.comboBox_PosMode_SelectedIndexChanged);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.comboBox_PosSource);
            this.panel4.Controls.Add(this.label2);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // comboBox_PosSource
            // 
            this.comboBox_PosSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_PosSource.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_PosSource, "comboBox_PosSource");
            this.comboBox_PosSource.Name = "comboBox_PosSource";
            this.comboBox_PosSource.SelectedIndexChanged += new System.EventHandler(this.comboBox_PosSource_SelectedIndexChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.numericUpDown_RepeatInterval);
            this.panel3.Controls.Add(this.label5);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // numericUpDown_RepeatInterval
            // 
            this.numericUpDown_RepeatInterval.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_RepeatInterval, "numericUpDown_RepeatInterval");
            this.numericUpDown_RepeatInterval.Maximum = new decimal(new int[] {
            1000000000,
            0,
            0,
            0});
            this.numericUpDown_RepeatInterval.Name = "numericUpDown_RepeatInterval";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // panel8
            // 
            this.panel8.Controls.Add(this.button_gear_set);
            this.panel8.Controls.Add(this.label10);
            resources.ApplyResources(this.panel8, "panel8");
            this.panel8.Name = "panel8";
            // 
            // button_gear_set
            // 
            resources.ApplyResources(this.button_gear_set, "button_gear_set");
            this.button_gear_set.Name = "button_gear_set";
            this.button_gear_set.UseVisualStyleBackColor = true;
            this.button_gear_set.Click += new System.EventHandler(this.button_gear_set_Click);
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // groupBox_Scope
            // 
            this.groupBox_Scope.BackColor = System.Drawing.SystemColors.Control;
            this.groupBox_Scope.Controls.Add(this.flowLayoutPanel2);
            resources.ApplyResources(this.groupBox_Scope, "groupBox_Scope");
            this.groupBox_Scope.Name = "groupBox_Scope";
            this.groupBox_Scope.TabStop = false;
            // 
            // flowLayoutPanel2
            // 
            resources.ApplyResources(this.flowLayoutPanel2, "flowLayoutPanel2");
            this.flowLayoutPanel2.Controls.Add(this.panel9);
            this.flowLayoutPanel2.Controls.Add(this.panel10);
            this.flowLayoutPanel2.Controls.Add(this.panel11);
            this.flowLayoutPanel2.Controls.Add(this.panel12);
            this.flowLayoutPanel2.Controls.Add(this.panel13);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            // 
            // panel9
            // 
            this.panel9.Controls.Add(this.checkBox_PosTime);
            resources.ApplyResources(this.panel9, "panel9");
            this.panel9.Name = "panel9";
            // 
            // checkBox_PosTime
            // 
            resources.ApplyResources(this.checkBox_PosTime, "checkBox_PosTime");
            this.checkBox_PosTime.Name = "checkBox_PosTime";
            this.checkBox_PosTime.UseVisualStyleBackColor = true;
            this.checkBox_PosTime.CheckedChanged += new System.EventHandler(this.checkBox_PosTime_CheckedChanged);
            // 
            // panel10
            // 
            this.panel10.Controls.Add(this.checkBox_SpeedTime);
            resources.ApplyResources(this.panel10, "panel10");
            this.panel10.Name = "panel10";
            // 
            // checkBox_SpeedTime
            // 
            resources.ApplyResources(this.checkBox_SpeedTime, "checkBox_SpeedTime");
            this.checkBox_SpeedTime.Name = "checkBox_SpeedTime";
            this.checkBox_SpeedTime.UseVisualStyleBackColor = true;
            this.checkBox_SpeedTime.CheckedChanged += new System.EventHandler(this.checkBox_SpeedTime_CheckedChanged);
            // 
            // panel11
            // 
            this.panel11.Controls.Add(this.checkBox_PlanXY);
            resources.ApplyResources(this.panel11, "panel11");
            this.panel11.Name = "panel11";
            // 
            // checkBox_PlanXY
            // 
            resources.ApplyResources(this.checkBox_PlanXY, "checkBox_PlanXY");
            this.checkBox_PlanXY.Name = "checkBox_PlanXY";
            this.checkBox_PlanXY.UseVisualStyleBackColor = true;
            this.checkBox_PlanXY.CheckedChanged += new System.EventHandler(this.checkBox_PlanXY_CheckedChanged);
            // 
            // panel12
            // 
            this.panel12.Controls.Add(this.button4);
            this.panel12.Controls.Add(this.button3);
            this.panel12.Controls.Add(this.checkBox_Trace);
            resources.ApplyResources(this.panel12, "panel12");
            this.panel12.Name = "panel12";
            // 
            // button4
            // 
            resources.ApplyResources(this.button4, "button4");
            this.button4.Name = "button4";
            this.button4.UseVisualStyleBackColor = true;
            this.button4.Click += new System.EventHandler(this.button4_Click);
            // 
            // button3
            // 
            resources.ApplyResources(this.button3, "button3");
            this.button3.Name = "button3";
            this.button3.UseVisualStyleBackColor = true;
            this.button3.Click += new System.EventHandler(this.button3_Click);
            // 
            // checkBox_Trace
            // 
            resources.ApplyResources(this.checkBox_Trace, "checkBox_Trace");
            this.checkBox_Trace.Name = "checkBox_Trace";
            this.checkBox_Trace.UseVisualStyleBackColor = true;
            this.checkBox_Trace.CheckedChanged += new System.EventHandler(this.checkBox_Trace_CheckedChanged);
            // 
            // panel13
            // 
            this.panel13.Controls.Add(this.checkBox1);
            this.panel13.Controls.Add(this.numericUpDown3);
            this.panel13.Controls.Add(this.label8);
            this.panel13.Controls.Add(this.numericUpDown2);
            this.panel13.Controls.Add(this.label7);
            this.panel13.Controls.Add(this.numericUpDown1);
            this.panel13.Controls.Add(this.label6);
            this.panel13.Controls.Add(this.button1);
            this.panel13.Controls.Add(this.button2);
            resources.ApplyResources(this.panel13, "panel13");
            this.panel13.Name = "panel13";
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.UseVisualStyleBackColor = true;
            // 
            // numericUpDown3
            // 
            this.numericUpDown3.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown3, "numericUpDown3");
            this.numericUpDown3.Maximum = new decimal(new int[] {
            10000000,
            0,
            0,
            0});
            this.numericUpDown3.Name = "numericUpDown3";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // numericUpDown2
            // 
            this.numericUpDown2.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown2, "numericUpDown2");
            this.numericUpDown2.Maximum = new decimal(new int[] {
            10000000,
            0,
            0,
            0});
            this.numericUpDown2.Name = "numericUpDown2";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // numericUpDown1
            // 
            this.numericUpDown1.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown1, "numericUpDown1");
            this.numericUpDown1.Maximum = new decimal(new int[] {
            10000000,
            0,
            0,
            0});
            this.numericUpDown1.Name = "numericUpDown1";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // button2
            // 
            resources.ApplyResources(this.button2, "button2");
            this.button2.Name = "button2";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.button2_Click);
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.motionAxisIOInPanel1);
            this.panel1.Controls.Add(this.motionAxisStatePanel1);
            this.panel1.Controls.Add(this.motionControllerPropertySetPanel1);
            this.panel1.Name = "panel1";
            // 
            // motionAxisIOInPanel1
            // 
            resources.ApplyResources(this.motionAxisIOInPanel1, "motionAxisIOInPanel1");
            this.motionAxisIOInPanel1.Name = "motionAxisIOInPanel1";
            this.motionAxisIOInPanel1.StatusTypes = default(Evmenex.DMCMotion.Motions.MotionControllerAxisIOInStatusTypes);
            // 
            // motionAxisStatePanel1
            // 
            resources.ApplyResources(this.motionAxisStatePanel1, "motionAxisStatePanel1");
            this.motionAxisStatePanel1.AxisProperties = default(Evmenex.DMCMotion.Motions.MotionControllerAxisProperty);
            this.motionAxisStatePanel1.Name = "motionAxisStatePanel1";
            // 
            // motionControllerPropertySetPanel1
            // 
            resources.ApplyResources(this.motionControllerPropertySetPanel1, "motionControllerPropertySetPanel1");
            this.motionControllerPropertySetPanel1.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel1.ColumnNames = null;
            this.motionControllerPropertySetPanel1.ContextMenuStrip = this.contextMenuStrip1;
            this.motionControllerPropertySetPanel1.EditObject = null;
            this.motionControllerPropertySetPanel1.Motion = null;
            this.motionControllerPropertySetPanel1.Name = "motionControllerPropertySetPanel1";
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_selectaxis,
            this.toolStripMenuItem_mutiset});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            // 
            // toolStripMenuItem_selectaxis
            // 
            this.toolStripMenuItem_selectaxis.Name = "toolStripMenuItem_selectaxis";
            resources.ApplyResources(this.toolStripMenuItem_selectaxis, "toolStripMenuItem_selectaxis");
            this.toolStripMenuItem_selectaxis.Click += new System.EventHandler(this.toolStripMenuItem_selectaxis_Click);
            // 
            // toolStripMenuItem_mutiset
            // 
            this.toolStripMenuItem_mutiset.Name = "toolStripMenuItem_mutiset";
            resources.ApplyResources(this.toolStripMenuItem_mutiset, "toolStripMenuItem_mutiset");
            this.toolStripMenuItem_mutiset.Click += new System.EventHandler(this.toolStripMenuItem_mutiset_Click);
            // 
            // worktimer
            // 
            this.worktimer.Enabled = true;
            this.worktimer.Tick += new System.EventHandler(this.worktimer_Tick);
            // 
            // MotionTestSingleAxisForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "MotionTestSingleAxisForm";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MotionTestSingleAxisForm_FormClosed);
            this.Load += new System.EventHandler(this.MotionTestSingleAxisForm_Load);
            this.panel2.ResumeLayout(false);
            this.flowLayoutPanel3.ResumeLayout(false);
            this.groupBox_Mode.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.panel14.ResumeLayout(false);
            this.panel14.PerformLayout();
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            this.panel6.ResumeLayout(false);
            this.panel6.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_RepeatInterval)).EndInit();
            this.panel8.ResumeLayout(false);
            this.panel8.PerformLayout();
            this.groupBox_Scope.ResumeLayout(false);
            this.flowLayoutPanel2.ResumeLayout(false);
            this.panel9.ResumeLayout(false);
            this.panel9.PerformLayout();
            this.panel10.ResumeLayout(false);
            this.panel10.PerformLayout();
            this.panel11.ResumeLayout(false);
            this.panel11.PerformLayout();
            this.panel12.ResumeLayout(false);
            this.panel12.PerformLayout();
            this.panel13.ResumeLayout(false);
            this.panel13.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).EndInit();
            this.panel1.ResumeLayout(false);
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox_Scope;
        private CheckBox checkBox_PlanXY;
        private CheckBox checkBox_PosTime;
        private CheckBox checkBox_SpeedTime;
        private Button button_EmgStop;
        private Button button_ChangeSpeed;
        private Button button_Stop;
        private Button button_ChangePos;
        private Button button_ZeroPos;
        private Button button_Run;
        private Panel panel1;
        private Panel panel2;
        private Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
        private Controls.MotionAxisIOInPanel motionAxisIOInPanel1;
        private Controls.MotionAxisStatePanel motionAxisStatePanel1;

        private GroupBox groupBox_Mode;

        private Timer worktimer;
        private FlowLayoutPanel flowLayoutPanel1;
        private Panel panel7;
        private ComboBox comboBox_StopMode;
        private Label label4;
        private Panel panel6;
        private ComboBox comboBox_PosMode;
        private Label label3;
        private Panel panel4;
        private ComboBox comboBox_PosSource;
        private Label label2;
        private Panel panel5;
        private ComboBox comboBox_MoveMode;
        private Label label1;
        private FlowLayoutPanel flowLayoutPanel2;
        private Panel panel9;
        private Panel panel10;
        private Panel panel11;
        private Panel panel12;
        private CheckBox checkBox_Trace;
        private Button button_sevon;
        private Button button_sevoff;
        private Button button1;
        private Button button2;
        private Panel panel13;
        private NumericUpDown numericUpDown3;
        private Label label8;
        private NumericUpDown numericUpDown2;
        private Label label7;
        private NumericUpDown numericUpDown1;
        private Label label6;
        private CheckBox checkBox1;
        private Panel panel14;
        private ComboBox comboBox_EtherCATRunMode;
        private Label label9;
        private Button button_axiserrcodeclear;
        private FlowLayoutPanel flowLayoutPanel3;
        private Panel panel3;
        private NumericUpDown numericUpDown_RepeatInterval;
        private Label label5;
        private Button button_servset;
        private Button button_sevon_all;
        private Button button_sevoff_all;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem toolStripMenuItem_selectaxis;
        private Panel panel8;
        private Button button_gear_set;
        private Label label10;
        private ToolStripMenuItem toolStripMenuItem_mutiset;
        private Button button4;
        private Button button3;
    }
}
