namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    partial class SlaveDCTabControl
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

        #region 组件设计器生成的代码

        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBox_OPMode = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox_SyncCycle = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.checkBox_OverwriteMode = new System.Windows.Forms.CheckBox();
            this.checkBox_Overwrite_Sync = new System.Windows.Forms.CheckBox();
            this.panel_Overwrite_Sync = new System.Windows.Forms.Panel();
            this.panel_Overwrite_Sync1 = new System.Windows.Forms.Panel();
            this.numericUpDown_Overwrite_Sync1_Shift = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_Overwrite_Sync1_User = new System.Windows.Forms.NumericUpDown();
            this.comboBox_Overwrite_Sync1_Cycle0 = new System.Windows.Forms.ComboBox();
            this.comboBox_Overwrite_Sync1_Cycle = new System.Windows.Forms.ComboBox();
            this.radioButton_Overwrite_Sync1_Cycle0 = new System.Windows.Forms.RadioButton();
            this.radioButton_Overwrite_Sync1_User = new System.Windows.Forms.RadioButton();
            this.label_Overwrite_Sync1_Cycle0 = new System.Windows.Forms.Label();
            this.radioButton_Overwrite_Sync1_Cycle = new System.Windows.Forms.RadioButton();
            this.label_Overwrite_Sync1_Cycle = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.panel_Overwrite_Sync0 = new System.Windows.Forms.Panel();
            this.numericUpDown_Overwrite_Sync0_Shift = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_Overwrite_Sync0_User = new System.Windows.Forms.NumericUpDown();
            this.comboBox_Overwrite_Sync0_Cycle = new System.Windows.Forms.ComboBox();
            this.radioButton_Overwrite_Sync0_User = new System.Windows.Forms.RadioButton();
            this.radioButton_Overwrite_Sync0_Cycle = new System.Windows.Forms.RadioButton();
            this.label_Overwrite_Sync0_Cycle = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.checkBox_Overwrite_Sync1 = new System.Windows.Forms.CheckBox();
            this.checkBox_Overwrite_Sync0 = new System.Windows.Forms.CheckBox();
            this.panel_OverwriteMode = new System.Windows.Forms.Panel();
            this.panel_Overwrite_Sync.SuspendLayout();
            this.panel_Overwrite_Sync1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync1_Shift)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync1_User)).BeginInit();
            this.panel_Overwrite_Sync0.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync0_Shift)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync0_User)).BeginInit();
            this.panel_OverwriteMode.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(3, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(65, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "分布式时钟";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(24, 25);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(59, 12);
            this.label2.TabIndex = 1;
            this.label2.Text = "操作模式:";
            // 
            // comboBox_OPMode
            // 
            this.comboBox_OPMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_OPMode.FormattingEnabled = true;
            this.comboBox_OPMode.Location = new System.Drawing.Point(114, 22);
            this.comboBox_OPMode.Name = "comboBox_OPMode";
            this.comboBox_OPMode.Size = new System.Drawing.Size(208, 20);
            this.comboBox_OPMode.TabIndex = 2;
            this.comboBox_OPMode.SelectedIndexChanged += new System.EventHandler(this.comboBox_OPMode_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(24, 52);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(83, 12);
            this.label3.TabIndex = 1;
            this.label3.Text = "同步周期(us):";
            // 
            // textBox_SyncCycle
            // 
            this.textBox_SyncCycle.Location = new System.Drawing.Point(114, 48);
            this.textBox_SyncCycle.Name = "textBox_SyncCycle";
            this.textBox_SyncCycle.ReadOnly = true;
            this.textBox_SyncCycle.Size = new System.Drawing.Size(100, 21);
            this.textBox_SyncCycle.TabIndex = 3;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(24, 76);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(59, 12);
            this.label4.TabIndex = 1;
            this.label4.Text = "重写模式:";
            // 
            // checkBox_OverwriteMode
            // 
            this.checkBox_OverwriteMode.AutoSize = true;
            this.checkBox_OverwriteMode.Location = new System.Drawing.Point(114, 75);
            this.checkBox_OverwriteMode.Name = "checkBox_OverwriteMode";
            this.checkBox_OverwriteMode.Size = new System.Drawing.Size(15, 14);
            this.checkBox_OverwriteMode.TabIndex = 4;
            this.checkBox_OverwriteMode.UseVisualStyleBackColor = true;
            this.checkBox_OverwriteMode.CheckedChanged += new System.EventHandler(this.checkBox_OverwriteMode_CheckedChanged);
            // 
            // checkBox_Overwrite_Sync
            // 
            this.checkBox_Overwrite_Sync.AutoSize = true;
            this.checkBox_Overwrite_Sync.Location = new System.Drawing.Point(3, 3);
            this.checkBox_Overwrite_Sync.Name = "checkBox_Overwrite_Sync";
            this.checkBox_Overwrite_Sync.Size = new System.Drawing.Size(72, 16);
            this.checkBox_Overwrite_Sync.TabIndex = 4;
            this.checkBox_Overwrite_Sync.Text = "同步周期";
            this.checkBox_Overwrite_Sync.UseVisualStyleBackColor = true;
            this.checkBox_Overwrite_Sync.CheckedChanged += new System.EventHandler(this.checkBox_Overwrite_Sync_CheckedChanged);
            // 
            // panel_Overwrite_Sync
            // 
            this.panel_Overwrite_Sync.Controls.Add(this.panel_Overwrite_Sync1);
            this.panel_Overwrite_Sync.Controls.Add(this.panel_Overwrite_Sync0);
            this.panel_Overwrite_Sync.Controls.Add(this.checkBox_Overwrite_Sync1);
            this.panel_Overwrite_Sync.Controls.Add(this.checkBox_Overwrite_Sync0);
            this.panel_Overwrite_Sync.Location = new System.Drawing.Point(3, 22);
            this.panel_Overwrite_Sync.Name = "panel_Overwrite_Sync";
            this.panel_Overwrite_Sync.Size = new System.Drawing.Size(455, 285);
            this.panel_Overwrite_Sync.TabIndex = 5;
            // 
            // panel_Overwrite_Sync1
            // 
            this.panel_Overwrite_Sync1.Controls.Add(this.numericUpDown_Overwrite_Sync1_Shift);
            this.panel_Overwrite_Sync1.Controls.Add(this.numericUpDown_Overwrite_Sync1_User);
            this.panel_Overwrite_Sync1.Controls.Add(this.comboBox_Overwrite_Sync1_Cycle0);
            this.panel_Overwrite_Sync1.Controls.Add(this.comboBox_Overwrite_Sync1_Cycle);
            this.panel_Overwrite_Sync1.Controls.Add(this.radioButton_Overwrite_Sync1_Cycle0);
            this.panel_Overwrite_Sync1.Controls.Add(this.radioButton_Overwrite_Sync1_User);
            this.panel_Overwrite_Sync1.Controls.Add(this.label_Overwrite_Sync1_Cycle0);
            this.panel_Overwrite_Sync1.Controls.Add(this.radioButton_Overwrite_Sync1_Cycle);
            this.panel_Overwrite_Sync1.Controls.Add(this.label_Overwrite_Sync1_Cycle);
            this.panel_Overwrite_Sync1.Controls.Add(this.label9);
            this.panel_Overwrite_Sync1.Controls.Add(this.label10);
            this.panel_Overwrite_Sync1.Location = new System.Drawing.Point(21, 157);
            this.panel_Overwrite_Sync1.Name = "panel_Overwrite_Sync1";
            this.panel_Overwrite_Sync1.Size = new System.Drawing.Size(390, 125);
            this.panel_Overwrite_Sync1.TabIndex = 5;
            // 
            // numericUpDown_Overwrite_Sync1_Shift
            // 
            this.numericUpDown_Overwrite_Sync1_Shift.Location = new System.Drawing.Point(140, 95);
            this.numericUpDown_Overwrite_Sync1_Shift.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
            this.numericUpDown_Overwrite_Sync1_Shift.Name = "numericUpDown_Overwrite_Sync1_Shift";
            this.numericUpDown_Overwrite_Sync1_Shift.Size = new System.Drawing.Size(95, 21);
            this.numericUpDown_Overwrite_Sync1_Shift.TabIndex = 4;
            this.numericUpDown_Overwrite_Sync1_Shift.ValueChanged += new System.EventHandler(this.numericUpDown_Overwrite_Sync1_Shift_ValueChanged);
            // 
            // numericUpDown_Overwrite_Sync1_User
            // 
            this.numericUpDown_Overwrite_Sync1_User.Location = new System.Drawing.Point(140, 68);
            this.numericUpDown_Overwrite_Sync1_User.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
            this.numericUpDown_Overwrite_Sync1_User.Name = "numericUpDown_Overwrite_Sync1_User";
            this.numericUpDown_Overwrite_Sync1_User.Size = new System.Drawing.Size(95, 21);
            this.numericUpDown_Overwrite_Sync1_User.TabIndex = 4;
            this.numericUpDown_Overwrite_Sync1_User.ValueChanged += new System.EventHandler(this.numericUpDown_Overwrite_Sync1_User_ValueChanged);
            // 
            // comboBox_Overwrite_Sync1_Cycle0
            // 
            this.comboBox_Overwrite_Sync1_Cycle0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_Overwrite_Sync1_Cycle0.FormattingEnabled = true;
            this.comboBox_Overwrite_Sync1_Cycle0.Location = new System.Drawing.Point(140, 42);
            this.comboBox_Overwrite_Sync1_Cycle0.Name = "comboBox_Overwrite_Sync1_Cycle0";
            this.comboBox_Overwrite_Sync1_Cycle0.Size = new System.Drawing.Size(95, 20);
            this.comboBox_Overwrite_Sync1_Cycle0.TabIndex = 3;
            this.comboBox_Overwrite_Sync1_Cycle0.SelectedIndexChanged += new System.EventHandler(this.comboBox_Overwrite_Sync1_Cycle0_SelectedIndexChanged);
            // 
            // comboBox_Overwrite_Sync1_Cycle
            // 
            this.comboBox_Overwrite_Sync1_Cycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_Overwrite_Sync1_Cycle.FormattingEnabled = true;
            this.comboBox_Overwrite_Sync1_Cycle.Location = new System.Drawing.Point(140, 16);
            this.comboBox_Overwrite_Sync1_Cycle.Name = "comboBox_Overwrite_Sync1_Cycle";
            this.comboBox_Overwrite_Sync1_Cycle.Size = new System.Drawing.Size(95, 20);
            this.comboBox_Overwrite_Sync1_Cycle.TabIndex = 3;
            this.comboBox_Overwrite_Sync1_Cycle.SelectedIndexChanged += new System.EventHandler(this.comboBox_Overwrite_Sync1_Cycle_SelectedIndexChanged);
            // 
            // radioButton_Overwrite_Sync1_Cycle0
            // 
            this.radioButton_Overwrite_Sync1_Cycle0.AutoSize = true;
            this.radioButton_Overwrite_Sync1_Cycle0.Location = new System.Drawing.Point(50, 44);
            this.radioButton_Overwrite_Sync1_Cycle0.Name = "radioButton_Overwrite_Sync1_Cycle0";
            this.radioButton_Overwrite_Sync1_Cycle0.Size = new System.Drawing.Size(77, 16);
            this.radioButton_Overwrite_Sync1_Cycle0.TabIndex = 2;
            this.radioButton_Overwrite_Sync1_Cycle0.TabStop = true;
            this.radioButton_Overwrite_Sync1_Cycle0.Text = "同步周期0";
            this.radioButton_Overwrite_Sync1_Cycle0.UseVisualStyleBackColor = true;
            this.radioButton_Overwrite_Sync1_Cycle0.CheckedChanged += new System.EventHandler(this.radioButton_Overwrite_Sync1_Cycle0_CheckedChanged);
            // 
            // radioButton_Overwrite_Sync1_User
            // 
            this.radioButton_Overwrite_Sync1_User.AutoSize = true;
            this.radioButton_Overwrite_Sync1_User.Location = new System.Drawing.Point(50, 70);
            this.radioButton_Overwrite_Sync1_User.Name = "radioButton_Overwrite_Sync1_User";
            this.radioButton_Overwrite_Sync1_User.Size = new System.Drawing.Size(71, 16);
            this.radioButton_Overwrite_Sync1_User.TabIndex = 2;
            this.radioButton_Overwrite_Sync1_User.TabStop = true;
            this.radioButton_Overwrite_Sync1_User.Text = "用户定义";
            this.radioButton_Overwrite_Sync1_User.UseVisualStyleBackColor = true;
            this.radioButton_Overwrite_Sync1_User.CheckedChanged += new System.EventHandler(this.radioButton_Overwrite_Sync1_User_CheckedChanged);
            // 
            // label_Overwrite_Sync1_Cycle0
            // 
            this.label_Overwrite_Sync1_Cycle0.AutoSize = true;
            this.label_Overwrite_Sync1_Cycle0.Location = new System.Drawing.Point(241, 46);
            this.label_Overwrite_Sync1_Cycle0.Name = "label_Overwrite_Sync1_Cycle0";
            this.label_Overwrite_Sync1_Cycle0.Size = new System.Drawing.Size(29, 12);
            this.label_Overwrite_Sync1_Cycle0.TabIndex = 1;
            this.label_Overwrite_Sync1_Cycle0.Text = "0 us";
            // 
            // radioButton_Overwrite_Sync1_Cycle
            // 
            this.radioButton_Overwrite_Sync1_Cycle.AutoSize = true;
            this.radioButton_Overwrite_Sync1_Cycle.Location = new System.Drawing.Point(50, 18);
            this.radioButton_Overwrite_Sync1_Cycle.Name = "radioButton_Overwrite_Sync1_Cycle";
            this.radioButton_Overwrite_Sync1_Cycle.Size = new System.Drawing.Size(71, 16);
            this.radioButton_Overwrite_Sync1_Cycle.TabIndex = 2;
            this.radioButton_Overwrite_Sync1_Cycle.TabStop = true;
            this.radioButton_Overwrite_Sync1_Cycle.Text = "同步周期";
            this.radioButton_Overwrite_Sync1_Cycle.UseVisualStyleBackColor = true;
            this.radioButton_Overwrite_Sync1_Cycle.CheckedChanged += new System.EventHandler(this.radioButton_Overwrite_Sync1_Cycle_CheckedChanged);
            // 
            // label_Overwrite_Sync1_Cycle
            // 
            this.label_Overwrite_Sync1_Cycle.AutoSize = true;
            this.label_Overwrite_Sync1_Cycle.Location = new System.Drawing.Point(241, 20);
            this.label_Overwrite_Sync1_Cycle.Name = "label_Overwrite_Sync1_Cycle";
            this.label_Overwrite_Sync1_Cycle.Size = new System.Drawing.Size(29, 12);
            this.label_Overwrite_Sync1_Cycle.TabIndex = 1;
            this.label_Overwrite_Sync1_Cycle.Text = "0 us";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(25, 98);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(77, 12);
            this.label9.TabIndex = 1;
            this.label9.Text = "转换时间(us)";
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(25, 0);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(53, 12);
            this.label10.TabIndex = 1;
            this.label10.Text = "周期时间";
            // 
            // panel_Overwrite_Sync0
            // 
            this.panel_Overwrite_Sync0.Controls.Add(this.numericUpDown_Overwrite_Sync0_Shift);
            this.panel_Overwrite_Sync0.Controls.Add(this.numericUpDown_Overwrite_Sync0_User);
            this.panel_Overwrite_Sync0.Controls.Add(this.comboBox_Overwrite_Sync0_Cycle);
            this.panel_Overwrite_Sync0.Controls.Add(this.radioButton_Overwrite_Sync0_User);
            this.panel_Overwrite_Sync0.Controls.Add(this.radioButton_Overwrite_Sync0_Cycle);
            this.panel_Overwrite_Sync0.Controls.Add(this.label_Overwrite_Sync0_Cycle);
            this.panel_Overwrite_Sync0.Controls.Add(this.label7);
            this.panel_Overwrite_Sync0.Controls.Add(this.label5);
            this.panel_Overwrite_Sync0.Location = new System.Drawing.Point(21, 25);
            this.panel_Overwrite_Sync0.Name = "panel_Overwrite_Sync0";
            this.panel_Overwrite_Sync0.Size = new System.Drawing.Size(390, 104);
            this.panel_Overwrite_Sync0.TabIndex = 5;
            // 
            // numericUpDown_Overwrite_Sync0_Shift
            // 
            this.numericUpDown_Overwrite_Sync0_Shift.Location = new System.Drawing.Point(140, 70);
            this.numericUpDown_Overwrite_Sync0_Shift.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
            this.numericUpDown_Overwrite_Sync0_Shift.Name = "numericUpDown_Overwrite_Sync0_Shift";
            this.numericUpDown_Overwrite_Sync0_Shift.Size = new System.Drawing.Size(95, 21);
            this.numericUpDown_Overwrite_Sync0_Shift.TabIndex = 4;
            this.numericUpDown_Overwrite_Sync0_Shift.ValueChanged += new System.EventHandler(this.numericUpDown_Overwrite_Sync0_Shift_ValueChanged);
            // 
            // numericUpDown_Overwrite_Sync0_User
            // 
            this.numericUpDown_Overwrite_Sync0_User.Location = new System.Drawing.Point(140, 43);
            this.numericUpDown_Overwrite_Sync0_User.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
            this.numericUpDown_Overwrite_Sync0_User.Name = "numericUpDown_Overwrite_Sync0_User";
            this.numericUpDown_Overwrite_Sync0_User.Size = new System.Drawing.Size(95, 21);
            this.numericUpDown_Overwrite_Sync0_User.TabIndex = 4;
            this.numericUpDown_Overwrite_Sync0_User.ValueChanged += new System.EventHandler(this.numericUpDown_Overwrite_Sync0_User_ValueChanged);
            // 
            // comboBox_Overwrite_Sync0_Cycle
            // 
            this.comboBox_Overwrite_Sync0_Cycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_Overwrite_Sync0_Cycle.FormattingEnabled = true;
            this.comboBox_Overwrite_Sync0_Cycle.Location = new System.Drawing.Point(140, 16);
            this.comboBox_Overwrite_Sync0_Cycle.Name = "comboBox_Overwrite_Sync0_Cycle";
            this.comboBox_Overwrite_Sync0_Cycle.Size = new System.Drawing.Size(95, 20);
            this.comboBox_Overwrite_Sync0_Cycle.TabIndex = 3;
            this.comboBox_Overwrite_Sync0_Cycle.SelectedIndexChanged += new System.EventHandler(this.comboBox_Overwrite_Sync0_Cycle_SelectedIndexChanged);
            // 
            // radioButton_Overwrite_Sync0_User
            // 
            this.radioButton_Overwrite_Sync0_User.AutoSize = true;
            this.radioButton_Overwrite_Sync0_User.Location = new System.Drawing.Point(50, 45);
            this.radioButton_Overwrite_Sync0_User.Name = "radioButton_Overwrite_Sync0_User";
            this.radioButton_Overwrite_Sync0_User.Size = new System.Drawing.Size(71, 16);
            this.radioButton_Overwrite_Sync0_User.TabIndex = 2;
            this.radioButton_Overwrite_Sync0_User.TabStop = true;
            this.radioButton_Overwrite_Sync0_User.Text = "用户定义";
            this.radioButton_Overwrite_Sync0_User.UseVisualStyleBackColor = true;
            this.radioButton_Overwrite_Sync0_User.CheckedChanged += new System.EventHandler(this.radioButton_Overwrite_Sync0_User_CheckedChanged);
            // 
            // radioButton_Overwrite_Sync0_Cycle
            // 
            this.radioButton_Overwrite_Sync0_Cycle.AutoSize = true;
            this.radioButton_Overwrite_Sync0_Cycle.Location = new System.Drawing.Point(50, 18);
            this.radioButton_Overwrite_Sync0_Cycle.Name = "radioButton_Overwrite_Sync0_Cycle";
            this.radioButton_Overwrite_Sync0_Cycle.Size = new System.Drawing.Size(71, 16);
            this.radioButton_Overwrite_Sync0_Cycle.TabIndex = 2;
            this.radioButton_Overwrite_Sync0_Cycle.TabStop = true;
            this.radioButton_Overwrite_Sync0_Cycle.Text = "同步周期";
            this.radioButton_Overwrite_Sync0_Cycle.UseVisualStyleBackColor = true;
            this.radioButton_Overwrite_Sync0_Cycle.CheckedChanged += new System.EventHandler(this.radioButton_Overwrite_Sync0_Cycle_CheckedChanged);
            // 
            // label_Overwrite_Sync0_Cycle
            // 
            this.label_Overwrite_Sync0_Cycle.AutoSize = true;
            this.label_Overwrite_Sync0_Cycle.Location = new System.Drawing.Point(241, 20);
            this.label_Overwrite_Sync0_Cycle.Name = "label_Overwrite_Sync0_Cycle";
            this.label_Overwrite_Sync0_Cycle.Size = new System.Drawing.Size(29, 12);
            this.label_Overwrite_Sync0_Cycle.TabIndex = 1;
            this.label_Overwrite_Sync0_Cycle.Text = "0 us";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(25, 73);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(77, 12);
            this.label7.TabIndex = 1;
            this.label7.Text = "转换时间(us)";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(25, 0);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(53, 12);
            this.label5.TabIndex = 1;
            this.label5.Text = "周期时间";
            // 
            // checkBox_Overwrite_Sync1
            // 
            this.checkBox_Overwrite_Sync1.AutoSize = true;
            this.checkBox_Overwrite_Sync1.Location = new System.Drawing.Point(21, 135);
            this.checkBox_Overwrite_Sync1.Name = "checkBox_Overwrite_Sync1";
            this.checkBox_Overwrite_Sync1.Size = new System.Drawing.Size(78, 16);
            this.checkBox_Overwrite_Sync1.TabIndex = 4;
            this.checkBox_Overwrite_Sync1.Text = "同步周期1";
            this.checkBox_Overwrite_Sync1.UseVisualStyleBackColor = true;
            this.checkBox_Overwrite_Sync1.CheckedChanged += new System.EventHandler(this.checkBox_Overwrite_Sync1_CheckedChanged);
            // 
            // checkBox_Overwrite_Sync0
            // 
            this.checkBox_Overwrite_Sync0.AutoSize = true;
            this.checkBox_Overwrite_Sync0.Location = new System.Drawing.Point(21, 3);
            this.checkBox_Overwrite_Sync0.Name = "checkBox_Overwrite_Sync0";
            this.checkBox_Overwrite_Sync0.Size = new System.Drawing.Size(78, 16);
            this.checkBox_Overwrite_Sync0.TabIndex = 4;
            this.checkBox_Overwrite_Sync0.Text = "同步周期0";
            this.checkBox_Overwrite_Sync0.UseVisualStyleBackColor = true;
            this.checkBox_Overwrite_Sync0.CheckedChanged += new System.EventHandler(this.checkBox_Overwrite_Sync0_CheckedChanged);
            // 
            // panel_OverwriteMode
            // 
            this.panel_OverwriteMode.Controls.Add(this.checkBox_Overwrite_Sync);
            this.panel_OverwriteMode.Controls.Add(this.panel_Overwrite_Sync);
            this.panel_OverwriteMode.Location = new System.Drawing.Point(26, 95);
            this.panel_OverwriteMode.Name = "panel_OverwriteMode";
            this.panel_OverwriteMode.Size = new System.Drawing.Size(472, 307);
            this.panel_OverwriteMode.TabIndex = 6;
            // 
            // SlaveDCTabControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel_OverwriteMode);
            this.Controls.Add(this.checkBox_OverwriteMode);
            this.Controls.Add(this.textBox_SyncCycle);
            this.Controls.Add(this.comboBox_OPMode);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Name = "SlaveDCTabControl";
            this.Size = new System.Drawing.Size(524, 413);
            this.Load += new System.EventHandler(this.SlaveDCTabControl_Load);
            this.panel_Overwrite_Sync.ResumeLayout(false);
            this.panel_Overwrite_Sync.PerformLayout();
            this.panel_Overwrite_Sync1.ResumeLayout(false);
            this.panel_Overwrite_Sync1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync1_Shift)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync1_User)).EndInit();
            this.panel_Overwrite_Sync0.ResumeLayout(false);
            this.panel_Overwrite_Sync0.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync0_Shift)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Overwrite_Sync0_User)).EndInit();
            this.panel_OverwriteMode.ResumeLayout(false);
            this.panel_OverwriteMode.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox comboBox_OPMode;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox_SyncCycle;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.CheckBox checkBox_OverwriteMode;
        private System.Windows.Forms.CheckBox checkBox_Overwrite_Sync;
        private System.Windows.Forms.Panel panel_Overwrite_Sync;
        private System.Windows.Forms.Panel panel_Overwrite_Sync0;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.CheckBox checkBox_Overwrite_Sync0;
        private System.Windows.Forms.RadioButton radioButton_Overwrite_Sync0_Cycle;
        private System.Windows.Forms.ComboBox comboBox_Overwrite_Sync0_Cycle;
        private System.Windows.Forms.Label label_Overwrite_Sync0_Cycle;
        private System.Windows.Forms.RadioButton radioButton_Overwrite_Sync0_User;
        private System.Windows.Forms.NumericUpDown numericUpDown_Overwrite_Sync0_User;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.NumericUpDown numericUpDown_Overwrite_Sync0_Shift;
        private System.Windows.Forms.Panel panel_Overwrite_Sync1;
        private System.Windows.Forms.NumericUpDown numericUpDown_Overwrite_Sync1_Shift;
        private System.Windows.Forms.NumericUpDown numericUpDown_Overwrite_Sync1_User;
        private System.Windows.Forms.ComboBox comboBox_Overwrite_Sync1_Cycle;
        private System.Windows.Forms.RadioButton radioButton_Overwrite_Sync1_User;
        private System.Windows.Forms.RadioButton radioButton_Overwrite_Sync1_Cycle;
        private System.Windows.Forms.Label label_Overwrite_Sync1_Cycle;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.CheckBox checkBox_Overwrite_Sync1;
        private System.Windows.Forms.ComboBox comboBox_Overwrite_Sync1_Cycle0;
        private System.Windows.Forms.RadioButton radioButton_Overwrite_Sync1_Cycle0;
        private System.Windows.Forms.Label label_Overwrite_Sync1_Cycle0;
        private System.Windows.Forms.Panel panel_OverwriteMode;
    }
}
