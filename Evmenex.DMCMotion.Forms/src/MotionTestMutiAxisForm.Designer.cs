namespace Evmenex.DMCMotion.Forms
{
    partial class MotionTestMutiAxisForm
    {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要修改
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestMutiAxisForm));
            this.picShow2 = new System.Windows.Forms.GroupBox();
            this.checkBox_tracefile = new System.Windows.Forms.CheckBox();
            this.checkBox_curve_path = new System.Windows.Forms.CheckBox();
            this.checkBox_curve_position = new System.Windows.Forms.CheckBox();
            this.checkBox_curve_speed = new System.Windows.Forms.CheckBox();
            this.statusGroup2 = new System.Windows.Forms.GroupBox();
            this.motionAxisIOInPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.motionAxisStatePanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.panel4 = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel6 = new System.Windows.Forms.Panel();
            this.comboBox_posmode = new Evmenex.DMCMotion.Forms.Controls.ComboBoxEx();
            this.label2 = new System.Windows.Forms.Label();
            this.panel7 = new System.Windows.Forms.Panel();
            this.comboBox_stopmode = new Evmenex.DMCMotion.Forms.Controls.ComboBoxEx();
            this.label3 = new System.Windows.Forms.Label();
            this.panel8 = new System.Windows.Forms.Panel();
            this.comboBox_linermode = new Evmenex.DMCMotion.Forms.Controls.ComboBoxEx();
            this.label4 = new System.Windows.Forms.Label();
            this.panel9 = new System.Windows.Forms.Panel();
            this.comboBox_crd = new Evmenex.DMCMotion.Forms.Controls.ComboBoxEx();
            this.label5 = new System.Windows.Forms.Label();
            this.panel17 = new System.Windows.Forms.Panel();
            this.numericUpDown_circle = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label13 = new System.Windows.Forms.Label();
            this.panel18 = new System.Windows.Forms.Panel();
            this.numericUpDown_radius = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label14 = new System.Windows.Forms.Label();
            this.panel16 = new System.Windows.Forms.Panel();
            this.comboBox_dir = new Evmenex.DMCMotion.Forms.Controls.ComboBoxEx();
            this.label12 = new System.Windows.Forms.Label();
            this.panel10 = new System.Windows.Forms.Panel();
            this.numericUpDown_speedstart = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label6 = new System.Windows.Forms.Label();
            this.panel11 = new System.Windows.Forms.Panel();
            this.numericUpDown_speed = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label7 = new System.Windows.Forms.Label();
            this.panel12 = new System.Windows.Forms.Panel();
            this.numericUpDown_speedend = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label8 = new System.Windows.Forms.Label();
            this.panel13 = new System.Windows.Forms.Panel();
            this.numericUpDown_acc = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label9 = new System.Windows.Forms.Label();
            this.panel14 = new System.Windows.Forms.Panel();
            this.numericUpDown5 = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label10 = new System.Windows.Forms.Label();
            this.panel19 = new System.Windows.Forms.Panel();
            this.numericUpDown_dec = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label15 = new System.Windows.Forms.Label();
            this.panel20 = new System.Windows.Forms.Panel();
            this.numericUpDown2 = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label16 = new System.Windows.Forms.Label();
            this.panel15 = new System.Windows.Forms.Panel();
            this.numericUpDown_scurve = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label11 = new System.Windows.Forms.Label();
            this.panel5 = new System.Windows.Forms.Panel();
            this.button_gear_set = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.panel_end = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.button_emgstop = new System.Windows.Forms.Button();
            this.button_zero = new System.Windows.Forms.Button();
            this.button_stop = new System.Windows.Forms.Button();
            this.button_run = new System.Windows.Forms.Button();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_selectaxis = new System.Windows.Forms.ToolStripMenuItem();
            this.picShow2.SuspendLayout();
            this.statusGroup2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.panel4.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel6.SuspendLayout();
            this.panel7.SuspendLayout();
            this.panel8.SuspendLayout();
            this.panel9.SuspendLayout();
            this.panel17.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_circle)).BeginInit();
            this.panel18.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_radius)).BeginInit();
            this.panel16.SuspendLayout();
            this.panel10.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speedstart)).BeginInit();
            this.panel11.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speed)).BeginInit();
            this.panel12.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speedend)).BeginInit();
            this.panel13.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_acc)).BeginInit();
            this.panel14.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown5)).BeginInit();
            this.panel19.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_dec)).BeginInit();
            this.panel20.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).BeginInit();
            this.panel15.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_scurve)).BeginInit();
            this.panel5.SuspendLayout();
            this.panel3.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // picShow2
            // 
            this.picShow2.BackColor = System.Drawing.SystemColors.Control;
            this.picShow2.Controls.Add(this.checkBox_tracefile);
            this.picShow2.Controls.Add(this.checkBox_curve_path);
            this.picShow2.Controls.Add(this.checkBox_curve_position);
            this.picShow2.Controls.Add(this.checkBox_curve_speed);
            resources.ApplyResources(this.picShow2, "picShow2");
            this.picShow2.Name = "picShow2";
            this.picShow2.TabStop = false;
            // 
            // checkBox_tracefile
            // 
            resources.ApplyResources(this.checkBox_tracefile, "checkBox_tracefile");
            this.checkBox_tracefile.Name = "checkBox_tracefile";
            this.checkBox_tracefile.UseVisualStyleBackColor = true;
            this.checkBox_tracefile.CheckedChanged += new System.EventHandler(this.checkBox_tracefile_CheckedChanged);
            // 
            // checkBox_curve_path
            // 
            resources.ApplyResources(this.checkBox_curve_path, "checkBox_curve_path");
            this.checkBox_curve_path.Name = "checkBox_curve_path";
            this.checkBox_curve_path.UseVisualStyleBackColor = true;
            this.checkBox_curve_path.CheckedChanged += new System.EventHandler(this.checkBox_curve_path_CheckedChanged);
            // 
            // checkBox_curve_position
            // 
            resources.ApplyResources(this.checkBox_curve_position, "checkBox_curve_position");
            this.checkBox_curve_position.Name = "checkBox_curve_position";
            this.checkBox_curve_position.UseVisualStyleBackColor = true;
            this.checkBox_curve_position.CheckedChanged += new System.EventHandler(this.checkBox_curve_position_CheckedChanged);
            // 
            // checkBox_curve_speed
            // 
            resources.ApplyResources(this.checkBox_curve_speed, "checkBox_curve_speed");
            this.checkBox_curve_speed.Name = "checkBox_curve_speed";
            this.checkBox_curve_speed.UseVisualStyleBackColor = true;
            this.checkBox_curve_speed.CheckedChanged += new System.EventHandler(this.checkBox_curve_speed_CheckedChanged);
            // 
            // statusGroup2
            // 
            this.statusGroup2.BackColor = System.Drawing.SystemColors.Control;
            this.statusGroup2.Controls.Add(this.motionAxisIOInPanel1);
            resources.ApplyResources(this.statusGroup2, "statusGroup2");
            this.statusGroup2.Name = "statusGroup2";
            this.statusGroup2.TabStop = false;
            // 
            // motionAxisIOInPanel1
            // 
            resources.ApplyResources(this.motionAxisIOInPanel1, "motionAxisIOInPanel1");
            this.motionAxisIOInPanel1.Name = "motionAxisIOInPanel1";
            this.motionAxisIOInPanel1.StatusTypes = Evmenex.DMCMotion.Motions.MotionControllerAxisIOInStatusTypes.None;
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.motionAxisStatePanel1);
            this.panel1.Controls.Add(this.motionControllerPropertySetPanel1);
            this.panel1.Controls.Add(this.statusGroup2);
            this.panel1.Name = "panel1";
            // 
            // motionAxisStatePanel1
            // 
            resources.ApplyResources(this.motionAxisStatePanel1, "motionAxisStatePanel1");
            this.motionAxisStatePanel1.AxisProperties = Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.None;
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
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.groupBox1);
            this.panel2.Controls.Add(this.panel3);
            this.panel2.Controls.Add(this.picShow2);
            this.panel2.Name = "panel2";
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.panel4);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // panel4
            // 
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Controls.Add(this.flowLayoutPanel1);
            this.panel4.Name = "panel4";
            this.panel4.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panel4_MouseDown);
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.panel6);
            this.flowLayoutPanel1.Controls.Add(this.panel7);
            this.flowLayoutPanel1.Controls.Add(this.panel8);
            this.flowLayoutPanel1.Controls.Add(this.panel9);
            this.flowLayoutPanel1.Controls.Add(this.panel17);
            this.flowLayoutPanel1.Controls.Add(this.panel18);
            this.flowLayoutPanel1.Controls.Add(this.panel16);
            this.flowLayoutPanel1.Controls.Add(this.panel10);
            this.flowLayoutPanel1.Controls.Add(this.panel11);
            this.flowLayoutPanel1.Controls.Add(this.panel12);
            this.flowLayoutPanel1.Controls.Add(this.panel13);
            this.flowLayoutPanel1.Controls.Add(this.panel19);
            this.flowLayoutPanel1.Controls.Add(this.panel15);
            this.flowLayoutPanel1.Controls.Add(this.panel5);
            this.flowLayoutPanel1.Controls.Add(this.panel_end);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.flowLayoutPanel1_MouseDown);
            // 
            // panel6
            // 
            this.panel6.Controls.Add(this.comboBox_posmode);
            this.panel6.Controls.Add(this.label2);
            resources.ApplyResources(this.panel6, "panel6");
            this.panel6.Name = "panel6";
            // 
            // comboBox_posmode
            // 
            this.comboBox_posmode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_posmode.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_posmode, "comboBox_posmode");
            this.comboBox_posmode.Name = "comboBox_posmode";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // panel7
            // 
            this.panel7.Controls.Add(this.comboBox_stopmode);
            this.panel7.Controls.Add(this.label3);
            resources.ApplyResources(this.panel7, "panel7");
            this.panel7.Name = "panel7";
            // 
            // comboBox_stopmode
            // 
            this.comboBox_stopmode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_stopmode.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_stopmode, "comboBox_stopmode");
            this.comboBox_stopmode.Name = "comboBox_stopmode";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // panel8
            // 
            this.panel8.Controls.Add(this.comboBox_linermode);
            this.panel8.Controls.Add(this.label4);
            resources.ApplyResources(this.panel8, "panel8");
            this.panel8.Name = "panel8";
            // 
            // comboBox_linermode
            // 
            this.comboBox_linermode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_linermode.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_linermode, "comboBox_linermode");
            this.comboBox_linermode.Name = "comboBox_linermode";
            this.comboBox_linermode.SelectedIndexChanged += new System.EventHandler(this.comboBox_linermode_SelectedIndexChanged);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // panel9
            // 
            this.panel9.Controls.Add(this.comboBox_crd);
            this.panel9.Controls.Add(this.label5);
            resources.ApplyResources(this.panel9, "panel9");
            this.panel9.Name = "panel9";
            // 
            // comboBox_crd
            // 
            this.comboBox_crd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_crd.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_crd, "comboBox_crd");
            this.comboBox_crd.Name = "comboBox_crd";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // panel17
            // 
            this.panel17.Controls.Add(this.numericUpDown_circle);
            this.panel17.Controls.Add(this.label13);
            resources.ApplyResources(this.panel17, "panel17");
            this.panel17.Name = "panel17";
            // 
            // numericUpDown_circle
            // 
            resources.ApplyResources(this.numericUpDown_circle, "numericUpDown_circle");
            this.numericUpDown_circle.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_circle.Minimum = new decimal(new int[] {
            1215752192,
            23,
            0,
            -2147483648});
            this.numericUpDown_circle.Name = "numericUpDown_circle";
            this.numericUpDown_circle.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // panel18
            // 
            this.panel18.Controls.Add(this.numericUpDown_radius);
            this.panel18.Controls.Add(this.label14);
            resources.ApplyResources(this.panel18, "panel18");
            this.panel18.Name = "panel18";
            // 
            // numericUpDown_radius
            // 
            this.numericUpDown_radius.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_radius, "numericUpDown_radius");
            this.numericUpDown_radius.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_radius.Name = "numericUpDown_radius";
            this.numericUpDown_radius.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label14
            // 
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            // 
            // panel16
            // 
            this.panel16.Controls.Add(this.comboBox_dir);
            this.panel16.Controls.Add(this.label12);
            resources.ApplyResources(this.panel16, "panel16");
            this.panel16.Name = "panel16";
            // 
            // comboBox_dir
            // 
            this.comboBox_dir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_dir.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_dir, "comboBox_dir");
            this.comboBox_dir.Name = "comboBox_dir";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // panel10
            // 
            this.panel10.Controls.Add(this.numericUpDown_speedstart);
            this.panel10.Controls.Add(this.label6);
            resources.ApplyResources(this.panel10, "panel10");
            this.panel10.Name = "panel10";
            // 
            // numericUpDown_speedstart
            // 
            this.numericUpDown_speedstart.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_speedstart, "numericUpDown_speedstart");
            this.numericUpDown_speedstart.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_speedstart.Name = "numericUpDown_speedstart";
            this.numericUpDown_speedstart.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // panel11
            // 
            this.panel11.Controls.Add(this.numericUpDown_speed);
            this.panel11.Controls.Add(this.label7);
            resources.ApplyResources(this.panel11, "panel11");
            this.panel11.Name = "panel11";
            // 
            // numericUpDown_speed
            // 
            this.numericUpDown_speed.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_speed, "numericUpDown_speed");
            this.numericUpDown_speed.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_speed.Name = "numericUpDown_speed";
            this.numericUpDown_speed.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // panel12
            // 
            this.panel12.Controls.Add(this.numericUpDown_speedend);
            this.panel12.Controls.Add(this.label8);
            resources.ApplyResources(this.panel12, "panel12");
            this.panel12.Name = "panel12";
            // 
            // numericUpDown_speedend
            // 
            this.numericUpDown_speedend.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_speedend, "numericUpDown_speedend");
            this.numericUpDown_speedend.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_speedend.Name = "numericUpDown_speedend";
            this.numericUpDown_speedend.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // panel13
            // 
            this.panel13.Controls.Add(this.numericUpDown_acc);
            this.panel13.Controls.Add(this.label9);
            this.panel13.Controls.Add(this.panel14);
            resources.ApplyResources(this.panel13, "panel13");
            this.panel13.Name = "panel13";
            // 
            // numericUpDown_acc
            // 
            this.numericUpDown_acc.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_acc, "numericUpDown_acc");
            this.numericUpDown_acc.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_acc.Name = "numericUpDown_acc";
            this.numericUpDown_acc.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // panel14
            // 
            this.panel14.Controls.Add(this.numericUpDown5);
            this.panel14.Controls.Add(this.label10);
            resources.ApplyResources(this.panel14, "panel14");
            this.panel14.Name = "panel14";
            // 
            // numericUpDown5
            // 
            this.numericUpDown5.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown5, "numericUpDown5");
            this.numericUpDown5.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown5.Name = "numericUpDown5";
            this.numericUpDown5.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // panel19
            // 
            this.panel19.Controls.Add(this.numericUpDown_dec);
            this.panel19.Controls.Add(this.label15);
            this.panel19.Controls.Add(this.panel20);
            resources.ApplyResources(this.panel19, "panel19");
            this.panel19.Name = "panel19";
            // 
            // numericUpDown_dec
            // 
            this.numericUpDown_dec.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_dec, "numericUpDown_dec");
            this.numericUpDown_dec.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_dec.Name = "numericUpDown_dec";
            this.numericUpDown_dec.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label15
            // 
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            // 
            // panel20
            // 
            this.panel20.Controls.Add(this.numericUpDown2);
            this.panel20.Controls.Add(this.label16);
            resources.ApplyResources(this.panel20, "panel20");
            this.panel20.Name = "panel20";
            // 
            // numericUpDown2
            // 
            this.numericUpDown2.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown2, "numericUpDown2");
            this.numericUpDown2.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown2.Name = "numericUpDown2";
            this.numericUpDown2.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // panel15
            // 
            this.panel15.Controls.Add(this.numericUpDown_scurve);
            this.panel15.Controls.Add(this.label11);
            resources.ApplyResources(this.panel15, "panel15");
            this.panel15.Name = "panel15";
            // 
            // numericUpDown_scurve
            // 
            this.numericUpDown_scurve.DecimalPlaces = 3;
            resources.ApplyResources(this.numericUpDown_scurve, "numericUpDown_scurve");
            this.numericUpDown_scurve.Maximum = new decimal(new int[] {
            1215752192,
            23,
            0,
            0});
            this.numericUpDown_scurve.Name = "numericUpDown_scurve";
            this.numericUpDown_scurve.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.button_gear_set);
            this.panel5.Controls.Add(this.label1);
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // button_gear_set
            // 
            resources.ApplyResources(this.button_gear_set, "button_gear_set");
            this.button_gear_set.Name = "button_gear_set";
            this.button_gear_set.UseVisualStyleBackColor = true;
            this.button_gear_set.Click += new System.EventHandler(this.button_gear_set_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel_end
            // 
            resources.ApplyResources(this.panel_end, "panel_end");
            this.panel_end.Name = "panel_end";
            // 
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Controls.Add(this.button_emgstop);
            this.panel3.Controls.Add(this.button_zero);
            this.panel3.Controls.Add(this.button_stop);
            this.panel3.Controls.Add(this.button_run);
            this.panel3.Name = "panel3";
            // 
            // button_emgstop
            // 
            resources.ApplyResources(this.button_emgstop, "button_emgstop");
            this.button_emgstop.Name = "button_emgstop";
            this.button_emgstop.UseVisualStyleBackColor = true;
            this.button_emgstop.Click += new System.EventHandler(this.button_emgstop_Click);
            // 
            // button_zero
            // 
            resources.ApplyResources(this.button_zero, "button_zero");
            this.button_zero.Name = "button_zero";
            this.button_zero.UseVisualStyleBackColor = true;
            this.button_zero.Click += new System.EventHandler(this.button_zero_Click);
            // 
            // button_stop
            // 
            resources.ApplyResources(this.button_stop, "button_stop");
            this.button_stop.Name = "button_stop";
            this.button_stop.UseVisualStyleBackColor = true;
            this.button_stop.Click += new System.EventHandler(this.button_stop_Click);
            // 
            // button_run
            // 
            resources.ApplyResources(this.button_run, "button_run");
            this.button_run.Name = "button_run";
            this.button_run.UseVisualStyleBackColor = true;
            this.button_run.Click += new System.EventHandler(this.button_run_Click);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_selectaxis});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            // 
            // toolStripMenuItem_selectaxis
            // 
            this.toolStripMenuItem_selectaxis.Name = "toolStripMenuItem_selectaxis";
            resources.ApplyResources(this.toolStripMenuItem_selectaxis, "toolStripMenuItem_selectaxis");
            this.toolStripMenuItem_selectaxis.Click += new System.EventHandler(this.toolStripMenuItem_selectaxis_Click);
            // 
            // MotionTestMutiAxisForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "MotionTestMutiAxisForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MotionTestMutiAxisForm_FormClosing);
            this.Load += new System.EventHandler(this.MotionTestMutiAxisForm_Load);
            this.picShow2.ResumeLayout(false);
            this.picShow2.PerformLayout();
            this.statusGroup2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.panel6.ResumeLayout(false);
            this.panel6.PerformLayout();
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            this.panel8.ResumeLayout(false);
            this.panel8.PerformLayout();
            this.panel9.ResumeLayout(false);
            this.panel9.PerformLayout();
            this.panel17.ResumeLayout(false);
            this.panel17.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_circle)).EndInit();
            this.panel18.ResumeLayout(false);
            this.panel18.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_radius)).EndInit();
            this.panel16.ResumeLayout(false);
            this.panel16.PerformLayout();
            this.panel10.ResumeLayout(false);
            this.panel10.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speedstart)).EndInit();
            this.panel11.ResumeLayout(false);
            this.panel11.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speed)).EndInit();
            this.panel12.ResumeLayout(false);
            this.panel12.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speedend)).EndInit();
            this.panel13.ResumeLayout(false);
            this.panel13.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_acc)).EndInit();
            this.panel14.ResumeLayout(false);
            this.panel14.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown5)).EndInit();
            this.panel19.ResumeLayout(false);
            this.panel19.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_dec)).EndInit();
            this.panel20.ResumeLayout(false);
            this.panel20.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).EndInit();
            this.panel15.ResumeLayout(false);
            this.panel15.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_scurve)).EndInit();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
