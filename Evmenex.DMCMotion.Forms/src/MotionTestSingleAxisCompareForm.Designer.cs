namespace Evmenex.DMCMotion.Forms
{
    partial class MotionTestSingleAxisCompareForm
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
        /// 设计器支持所需的方法
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestSingleAxisCompareForm));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel6 = new System.Windows.Forms.Panel();
            this.button_ZeroPos = new System.Windows.Forms.Button();
            this.button_Run = new System.Windows.Forms.Button();
            this.button_Stop = new System.Windows.Forms.Button();
            this.button_ClearCmpPoints = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.panel18 = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel7 = new System.Windows.Forms.Panel();
            this.comboBox_CmpAxisNo = new System.Windows.Forms.ComboBox();
            this.label13 = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.comboBox_CmpPosSource = new System.Windows.Forms.ComboBox();
            this.label10 = new System.Windows.Forms.Label();
            this.panel4 = new System.Windows.Forms.Panel();
            this.comboBox_CmpEnable = new System.Windows.Forms.ComboBox();
            this.label11 = new System.Windows.Forms.Label();
            this.panel8 = new System.Windows.Forms.Panel();
            this.numericUpDown_StartVel = new System.Windows.Forms.NumericUpDown();
            this.label14 = new System.Windows.Forms.Label();
            this.panel9 = new System.Windows.Forms.Panel();
            this.numericUpDown_TargetVel = new System.Windows.Forms.NumericUpDown();
            this.label15 = new System.Windows.Forms.Label();
            this.panel10 = new System.Windows.Forms.Panel();
            this.numericUpDown_StopVel = new System.Windows.Forms.NumericUpDown();
            this.label16 = new System.Windows.Forms.Label();
            this.panel11 = new System.Windows.Forms.Panel();
            this.numericUpDown_AccTime = new System.Windows.Forms.NumericUpDown();
            this.label17 = new System.Windows.Forms.Label();
            this.panel12 = new System.Windows.Forms.Panel();
            this.numericUpDown_DecTime = new System.Windows.Forms.NumericUpDown();
            this.label18 = new System.Windows.Forms.Label();
            this.panel13 = new System.Windows.Forms.Panel();
            this.numericUpDown_STime = new System.Windows.Forms.NumericUpDown();
            this.label19 = new System.Windows.Forms.Label();
            this.panel5 = new System.Windows.Forms.Panel();
            this.comboBox_StopMode = new System.Windows.Forms.ComboBox();
            this.label12 = new System.Windows.Forms.Label();
            this.panel14 = new System.Windows.Forms.Panel();
            this.textBox_CurrentPos = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.panel17 = new System.Windows.Forms.Panel();
            this.textBox_CurrentPointsRemained = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.panel16 = new System.Windows.Forms.Panel();
            this.textBox_CurrentPointsRunned = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.panel15 = new System.Windows.Forms.Panel();
            this.textBox_CurrentCmpPos = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.dataGridView_CmpPoints = new System.Windows.Forms.DataGridView();
            this.Column1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_cmp_add = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_cmp_mod = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_cmp_del = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_cmp_clear = new System.Windows.Forms.ToolStripMenuItem();
            this.panel2.SuspendLayout();
            this.panel6.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.panel18.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel7.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel8.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_StartVel)).BeginInit();
            this.panel9.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_TargetVel)).BeginInit();
            this.panel10.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_StopVel)).BeginInit();
            this.panel11.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_AccTime)).BeginInit();
            this.panel12.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_DecTime)).BeginInit();
            this.panel13.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_STime)).BeginInit();
            this.panel5.SuspendLayout();
            this.panel14.SuspendLayout();
            this.panel1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.panel17.SuspendLayout();
            this.panel16.SuspendLayout();
            this.panel15.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_CmpPoints)).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.panel6);
            this.panel2.Controls.Add(this.groupBox1);
            this.panel2.Name = "panel2";
            // 
            // panel6
            // 
            resources.ApplyResources(this.panel6, "panel6");
            this.panel6.Controls.Add(this.button_ZeroPos);
            this.panel6.Controls.Add(this.button_Run);
            this.panel6.Controls.Add(this.button_Stop);
            this.panel6.Controls.Add(this.button_ClearCmpPoints);
            this.panel6.Name = "panel6";
            // 
            // button_ZeroPos
            // 
            resources.ApplyResources(this.button_ZeroPos, "button_ZeroPos");
            this.button_ZeroPos.Name = "button_ZeroPos";
            this.button_ZeroPos.UseVisualStyleBackColor = true;
            this.button_ZeroPos.Click += new System.EventHandler(this.Button_ZeroPos_Click);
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
            // button_ClearCmpPoints
            // 
            resources.ApplyResources(this.button_ClearCmpPoints, "button_ClearCmpPoints");
            this.button_ClearCmpPoints.Name = "button_ClearCmpPoints";
            this.button_ClearCmpPoints.UseVisualStyleBackColor = true;
            this.button_ClearCmpPoints.Click += new System.EventHandler(this.button_ClearCmpPoints_Click);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.panel18);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // panel18
            // 
            resources.ApplyResources(this.panel18, "panel18");
            this.panel18.Controls.Add(this.flowLayoutPanel1);
            this.panel18.Name = "panel18";
            // 
            // flowLayoutPanel1
            // 
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Controls.Add(this.panel7);
            this.flowLayoutPanel1.Controls.Add(this.panel3);
            this.flowLayoutPanel1.Controls.Add(this.panel4);
            this.flowLayoutPanel1.Controls.Add(this.panel8);
            this.flowLayoutPanel1.Controls.Add(this.panel9);
            this.flowLayoutPanel1.Controls.Add(this.panel10);
            this.flowLayoutPanel1.Controls.Add(this.panel11);
            this.flowLayoutPanel1.Controls.Add(this.panel12);
            this.flowLayoutPanel1.Controls.Add(this.panel13);
            this.flowLayoutPanel1.Controls.Add(this.panel5);
            this.flowLayoutPanel1.Controls.Add(this.panel14);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // panel7
            // 
            resources.ApplyResources(this.panel7, "panel7");
            this.panel7.Controls.Add(this.comboBox_CmpAxisNo);
            this.panel7.Controls.Add(this.label13);
            this.panel7.Name = "panel7";
            // 
            // comboBox_CmpAxisNo
            // 
            resources.ApplyResources(this.comboBox_CmpAxisNo, "comboBox_CmpAxisNo");
            this.comboBox_CmpAxisNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_CmpAxisNo.FormattingEnabled = true;
            this.comboBox_CmpAxisNo.Name = "comboBox_CmpAxisNo";
            this.comboBox_CmpAxisNo.SelectedIndexChanged += new System.EventHandler(this.comboBox_CmpAxisNo_SelectedIndexChanged);
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Controls.Add(this.comboBox_CmpPosSource);
            this.panel3.Controls.Add(this.label10);
            this.panel3.Name = "panel3";
            // 
            // comboBox_CmpPosSource
            // 
            resources.ApplyResources(this.comboBox_CmpPosSource, "comboBox_CmpPosSource");
            this.comboBox_CmpPosSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_CmpPosSource.FormattingEnabled = true;
            this.comboBox_CmpPosSource.Name = "comboBox_CmpPosSource";
            this.comboBox_CmpPosSource.SelectedIndexChanged += new System.EventHandler(this.comboBox_CmpPosSource_SelectedIndexChanged);
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // panel4
            // 
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Controls.Add(this.comboBox_CmpEnable);
            this.panel4.Controls.Add(this.label11);
            this.panel4.Name = "panel4";
            // 
            // comboBox_CmpEnable
            // 
            resources.ApplyResources(this.comboBox_CmpEnable, "comboBox_CmpEnable");
            this.comboBox_CmpEnable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_CmpEnable.FormattingEnabled = true;
            this.comboBox_CmpEnable.Name = "comboBox_CmpEnable";
            this.comboBox_CmpEnable.SelectedIndexChanged += new System.EventHandler(this.comboBox_CmpEnable_SelectedIndexChanged);
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // panel8
            // 
            resources.ApplyResources(this.panel8, "panel8");
            this.panel8.Controls.Add(this.numericUpDown_StartVel);
            this.panel8.Controls.Add(this.label14);
            this.panel8.Name = "panel8";
            // 
            // numericUpDown_StartVel
            // 
            resources.ApplyResources(this.numericUpDown_StartVel, "numericUpDown_StartVel");
            this.numericUpDown_StartVel.DecimalPlaces = 3;
            this.numericUpDown_StartVel.Maximum = new decimal(new int[] {
            1410065408,
            2,
            0,
            0});
            this.numericUpDown_StartVel.Name = "numericUpDown_StartVel";
            // 
            // label14
            // 
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            // 
            // panel9
            // 
            resources.ApplyResources(this.panel9, "panel9");
            this.panel9.Controls.Add(this.numericUpDown_TargetVel);
            this.panel9.Controls.Add(this.label15);
            this.panel9.Name = "panel9";
            // 
            // numericUpDown_TargetVel
            // 
            resources.ApplyResources(this.numericUpDown_TargetVel, "numericUpDown_TargetVel");
            this.numericUpDown_TargetVel.DecimalPlaces = 3;
            this.numericUpDown_TargetVel.Maximum = new decimal(new int[] {
            1410065408,
            2,
            0,
            0});
            this.numericUpDown_TargetVel.Name = "numericUpDown_TargetVel";
            // 
            // label15
            // 
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            // 
            // panel10
            // 
            resources.ApplyResources(this.panel10, "panel10");
            this.panel10.Controls.Add(this.numericUpDown_StopVel);
            this.panel10.Controls.Add(this.label16);
            this.panel10.Name = "panel10";
            // 
            // numericUpDown_StopVel
            // 
            resources.ApplyResources(this.numericUpDown_StopVel, "numericUpDown_StopVel");
            this.numericUpDown_StopVel.DecimalPlaces = 3;
            this.numericUpDown_StopVel.Maximum = new decimal(new int[] {
            1410065408,
            2,
            0,
            0});
            this.numericUpDown_StopVel.Name = "numericUpDown_StopVel";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // panel11
            // 
            resources.ApplyResources(this.panel11, "panel11");
            this.panel11.Controls.Add(this.numericUpDown_AccTime);
            this.panel11.Controls.Add(this.label17);
            this.panel11.Name = "panel11";
            // 
            // numericUpDown_AccTime
            // 
            resources.ApplyResources(this.numericUpDown_AccTime, "numericUpDown_AccTime");
            this.numericUpDown_AccTime.DecimalPlaces = 3;
            this.numericUpDown_AccTime.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numericUpDown_AccTime.Name = "numericUpDown_AccTime";
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.Name = "label17";
            // 
            // panel12
            // 
            resources.ApplyResources(this.panel12, "panel12");
            this.panel12.Controls.Add(this.numericUpDown_DecTime);
            this.panel12.Controls.Add(this.label18);
            this.panel12.Name = "panel12";
            // 
            // numericUpDown_DecTime
            // 
            resources.ApplyResources(this.numericUpDown_DecTime, "numericUpDown_DecTime");
            this.numericUpDown_DecTime.DecimalPlaces = 3;
            this.numericUpDown_DecTime.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numericUpDown_DecTime.Name = "numericUpDown_DecTime";
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.label18.Name = "label18";
            // 
            // panel13
            // 
            resources.ApplyResources(this.panel13, "panel13");
            this.panel13.Controls.Add(this.numericUpDown_STime);
            this.panel13.Controls.Add(this.label19);
            this.panel13.Name = "panel13";
            // 
            // numericUpDown_STime
            // 
            resources.ApplyResources(this.numericUpDown_STime, "numericUpDown_STime");
            this.numericUpDown_STime.DecimalPlaces = 3;
            this.numericUpDown_STime.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numericUpDown_STime.Name = "numericUpDown_STime";
            // 
            // label19
            // 
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            // 
            // panel5
            // 
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Controls.Add(this.comboBox_StopMode);
            this.panel5.Controls.Add(this.label12);
            this.panel5.Name = "panel5";
            // 
            // comboBox_StopMode
            // 
            resources.ApplyResources(this.comboBox_StopMode, "comboBox_StopMode");
            this.comboBox_StopMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_StopMode.FormattingEnabled = true;
            this.comboBox_StopMode.Name = "comboBox_StopMode";
            this.comboBox_StopMode.SelectedIndexChanged += new System.EventHandler(this.comboBox_StopMode_SelectedIndexChanged);
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // panel14
            // 
            resources.ApplyResources(this.panel14, "panel14");
            this.panel14.Controls.Add(this.textBox_CurrentPos);
            this.panel14.Controls.Add(this.label1);
            this.panel14.Name = "panel14";
            // 
            // textBox_CurrentPos
            // 
            resources.ApplyResources(this.textBox_CurrentPos, "textBox_CurrentPos");
            this.textBox_CurrentPos.Name = "textBox_CurrentPos";
            this.textBox_CurrentPos.ReadOnly = true;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.groupBox2);
            this.panel1.Controls.Add(this.panel17);
            this.panel1.Controls.Add(this.panel16);
            this.panel1.Controls.Add(this.panel15);
            this.panel1.Controls.Add(this.dataGridView_CmpPoints);
            this.panel1.Name = "panel1";
            // 
            // groupBox2
            // 
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.pictureBox1);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            this.pictureBox1.SizeChanged += new System.EventHandler(this.pictureBox1_SizeChanged);
            // 
            // panel17
            // 
            resources.ApplyResources(this.panel17, "panel17");
            this.panel17.Controls.Add(this.textBox_CurrentPointsRemained);
            this.panel17.Controls.Add(this.label4);
            this.panel17.Name = "panel17";
            // 
            // textBox_CurrentPointsRemained
            // 
            resources.ApplyResources(this.textBox_CurrentPointsRemained, "textBox_CurrentPointsRemained");
            this.textBox_CurrentPointsRemained.Name = "textBox_CurrentPointsRemained";
            this.textBox_CurrentPointsRemained.ReadOnly = true;
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // panel16
            // 
            resources.ApplyResources(this.panel16, "panel16");
            this.panel16.Controls.Add(this.textBox_CurrentPointsRunned);
            this.panel16.Controls.Add(this.label3);
            this.panel16.Name = "panel16";
            // 
            // textBox_CurrentPointsRunned
            // 
            resources.ApplyResources(this.textBox_CurrentPointsRunned, "textBox_CurrentPointsRunned");
            this.textBox_CurrentPointsRunned.Name = "textBox_CurrentPointsRunned";
            this.textBox_CurrentPointsRunned.ReadOnly = true;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // panel15
            // 
            resources.ApplyResources(this.panel15, "panel15");
            this.panel15.Controls.Add(this.textBox_CurrentCmpPos);
            this.panel15.Controls.Add(this.label2);
            this.panel15.Name = "panel15";
            // 
            // textBox_CurrentCmpPos
            // 
            resources.ApplyResources(this.textBox_CurrentCmpPos, "textBox_CurrentCmpPos");
            this.textBox_CurrentCmpPos.Name = "textBox_CurrentCmpPos";
            this.textBox_CurrentCmpPos.ReadOnly = true;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // dataGridView_CmpPoints
            // 
            resources.ApplyResources(this.dataGridView_CmpPoints, "dataGridView_CmpPoints");
            this.dataGridView_CmpPoints.AllowUserToAddRows = false;
            this.dataGridView_CmpPoints.AllowUserToDeleteRows = false;
            this.dataGridView_CmpPoints.AllowUserToResizeColumns = false;
            this.dataGridView_CmpPoints.AllowUserToResizeRows = false;
            this.dataGridView_CmpPoints.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView_CmpPoints.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView_CmpPoints.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridView_CmpPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView_CmpPoints.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column1,
            this.Column4,
            this.Column3,
            this.Column5,
            this.Column6});
            this.dataGridView_CmpPoints.ContextMenuStrip = this.contextMenuStrip1;
            this.dataGridView_CmpPoints.MultiSelect = false;
            this.dataGridView_CmpPoints.Name = "dataGridView_CmpPoints";
            this.dataGridView_CmpPoints.ReadOnly = true;
            this.dataGridView_CmpPoints.RowHeadersVisible = false;
            this.dataGridView_CmpPoints.RowTemplate.Height = 23;
            this.dataGridView_CmpPoints.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridView_CmpPoints.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_CmpPoints_CellDoubleClick);
            // 
            // Column1
            // 
            this.Column1.DataPropertyName = "Id";
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle2.NullValue = null;
            this.Column1.DefaultCellStyle = dataGridViewCellStyle2;
            this.Column1.Frozen = true;
            resources.ApplyResources(this.Column1, "Column1");
            this.Column1.Name = "Column1";
            this.Column1.ReadOnly = true;
            this.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column4
            // 
            this.Column4.DataPropertyName = "CmpMode";
            resources.ApplyResources(this.Column4, "Column4");
            this.Column4.Name = "Column4";
            this.Column4.ReadOnly = true;
            this.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column3
            // 
            this.Column3.DataPropertyName = "CmpPos";
            resources.ApplyResources(this.Column3, "Column3");
            this.Column3.Name = "Column3";
            this.Column3.ReadOnly = true;
            this.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column5
            // 
            this.Column5.DataPropertyName = "CmpAct";
            resources.ApplyResources(this.Column5, "Column5");
            this.Column5.Name = "Column5";
            this.Column5.ReadOnly = true;
            this.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column6
            // 
            this.Column6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Column6.DataPropertyName = "CmpActParam";
            resources.ApplyResources(this.Column6, "Column6");
            this.Column6.Name = "Column6";
            this.Column6.ReadOnly = true;
            this.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // contextMenuStrip1
            // 
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_cmp_add,
            this.toolStripMenuItem_cmp_mod,
            this.toolStripMenuItem_cmp_del,
            this.toolStripMenuItem_cmp_clear});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            // 
            // toolStripMenuItem_cmp_add
            // 
            resources.ApplyResources(this.toolStripMenuItem_cmp_add, "toolStripMenuItem_cmp_add");
            this.toolStripMenuItem_cmp_add.Name = "toolStripMenuItem_cmp_add";
            this.toolStripMenuItem_cmp_add.Click += new System.EventHandler(this.toolStripMenuItem_cmp_add_Click);
            // 
            // toolStripMenuItem_cmp_mod
            // 
            resources.ApplyResources(this.toolStripMenuItem_cmp_mod, "toolStripMenuItem_cmp_mod");
            this.toolStripMenuItem_cmp_mod.Name = "toolStripMenuItem_cmp_mod";
            this.toolStripMenuItem_cmp_mod.Click += new System.EventHandler(this.toolStripMenuItem_cmp_mod_Click);
            // 
            // toolStripMenuItem_cmp_del
            // 
            resources.ApplyResources(this.toolStripMenuItem_cmp_del, "toolStripMenuItem_cmp_del");
            this.toolStripMenuItem_cmp_del.Name = "toolStripMenuItem_cmp_del";
            this.toolStripMenuItem_cmp_del.Click += new System.EventHandler(this.toolStripMenuItem_cmp_del_Click);
            // 
            // toolStripMenuItem_cmp_clear
            // 
            resources.ApplyResources(this.toolStripMenuItem_cmp_clear, "toolStripMenuItem_cmp_clear");
            this.toolStripMenuItem_cmp_clear.Name = "toolStripMenuItem_cmp_clear";
            this.toolStripMenuItem_cmp_clear.Click += new System.EventHandler(this.toolStripMenuItem_cmp_clear_Click);
            // 
            // MotionTestSingleAxisCompareForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "MotionTestSingleAxisCompareForm";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MotionTestSingleAxisCompareForm_FormClosed);
            this.Load += new System.EventHandler(this.MotionTestSingleAxisCompareForm_Load);
            this.panel2.ResumeLayout(false);
            this.panel6.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.panel18.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.panel8.ResumeLayout(false);
            this.panel8.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_StartVel)).EndInit();
            this.panel9.ResumeLayout(false);
            this.panel9.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_TargetVel)).EndInit();
            this.panel10.ResumeLayout(false);
            this.panel10.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_StopVel)).EndInit();
            this.panel11.ResumeLayout(false);
            this.panel11.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_AccTime)).EndInit();
            this.panel12.ResumeLayout(false);
            this.panel12.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_DecTime)).EndInit();
            this.panel13.ResumeLayout(false);
            this.panel13.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_STime)).EndInit();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.panel14.ResumeLayout(false);
            this.panel14.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.panel17.ResumeLayout(false);
            this.panel17.PerformLayout();
            this.panel16.ResumeLayout(false);
            this.panel16.PerformLayout();
            this.panel15.ResumeLayout(false);
            this.panel15.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_CmpPoints)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button button_ZeroPos;
        private System.Windows.Forms.Button button_ClearCmpPoints;
        private System.Windows.Forms.Button button_Stop;
        private System.Windows.Forms.Button button_Run;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.ComboBox comboBox_CmpPosSource;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.ComboBox comboBox_StopMode;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Panel panel7;
        private System.Windows.Forms.ComboBox comboBox_CmpAxisNo;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Panel panel8;
        private System.Windows.Forms.NumericUpDown numericUpDown_StartVel;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Panel panel9;
        private System.Windows.Forms.NumericUpDown numericUpDown_TargetVel;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Panel panel10;
        private System.Windows.Forms.NumericUpDown numericUpDown_StopVel;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Panel panel11;
        private System.Windows.Forms.NumericUpDown numericUpDown_AccTime;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Panel panel12;
        private System.Windows.Forms.NumericUpDown numericUpDown_DecTime;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Panel panel13;
        private System.Windows.Forms.NumericUpDown numericUpDown_STime;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.ComboBox comboBox_CmpEnable;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.DataGridView dataGridView_CmpPoints;
        private System.Windows.Forms.Panel panel17;
        private System.Windows.Forms.TextBox textBox_CurrentPointsRemained;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel panel16;
        private System.Windows.Forms.TextBox textBox_CurrentPointsRunned;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel panel15;
        private System.Windows.Forms.TextBox textBox_CurrentCmpPos;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panel14;
        private System.Windows.Forms.TextBox textBox_CurrentPos;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panel18;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_cmp_add;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_cmp_mod;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_cmp_del;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_cmp_clear;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column1;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column4;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column3;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column5;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column6;
    }
}
