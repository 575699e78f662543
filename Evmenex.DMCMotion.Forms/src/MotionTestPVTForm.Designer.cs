namespace Evmenex.DMCMotion.Forms
{
    partial class MotionTestPVTForm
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestPVTForm));
            this.axisSelGroup = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pvtCurveViewControl3 = new Evmenex.DMCMotion.Forms.Controls.PVTCurveViewControl();
            this.pvtCurveViewControl2 = new Evmenex.DMCMotion.Forms.Controls.PVTCurveViewControl();
            this.pvtCurveViewControl1 = new Evmenex.DMCMotion.Forms.Controls.PVTCurveViewControl();
            this.dataGridView1 = new Evmenex.DMCMotion.Forms.Controls.DataGridViewEx();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.numericUpDownEx2 = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label3 = new System.Windows.Forms.Label();
            this.numericUpDownEx1 = new Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBox_mode = new Evmenex.DMCMotion.Forms.Controls.ComboBoxEx();
            this.label1 = new System.Windows.Forms.Label();
            this.motionAxisStatePanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel();
            this.button_clear = new System.Windows.Forms.Button();
            this.button_zero = new System.Windows.Forms.Button();
            this.button_run = new System.Windows.Forms.Button();
            this.button_stop = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.checkBox_tracefile = new System.Windows.Forms.CheckBox();
            this.checkBox_curve_path = new System.Windows.Forms.CheckBox();
            this.checkBox_curve_position = new System.Windows.Forms.CheckBox();
            this.checkBox_curve_speed = new System.Windows.Forms.CheckBox();
            this.panel3 = new System.Windows.Forms.Panel();
            this.axisSelGroup.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownEx2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownEx1)).BeginInit();
            this.panel2.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.SuspendLayout();
            resources.ApplyResources(this.axisSelGroup, "axisSelGroup");
            this.axisSelGroup.Controls.Add(this.flowLayoutPanel1);
            this.axisSelGroup.Name = "axisSelGroup";
            this.axisSelGroup.TabStop = false;
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.pvtCurveViewControl3);
            this.panel1.Controls.Add(this.pvtCurveViewControl2);
            this.panel1.Controls.Add(this.pvtCurveViewControl1);
            this.panel1.Name = "panel1";
            this.panel1.SizeChanged += new System.EventHandler(this.panel1_SizeChanged);
            resources.ApplyResources(this.pvtCurveViewControl3, "pvtCurveViewControl3");
            this.pvtCurveViewControl3.Name = "pvtCurveViewControl3";
            this.pvtCurveViewControl3.Title = "";
            this.pvtCurveViewControl3.XUnit = "";
            this.pvtCurveViewControl3.YUnit = "";
            resources.ApplyResources(this.pvtCurveViewControl2, "pvtCurveViewControl2");
            this.pvtCurveViewControl2.Name = "pvtCurveViewControl2";
            this.pvtCurveViewControl2.Title = "";
            this.pvtCurveViewControl2.XUnit = "";
            this.pvtCurveViewControl2.YUnit = "";
            resources.ApplyResources(this.pvtCurveViewControl1, "pvtCurveViewControl1");
            this.pvtCurveViewControl1.Name = "pvtCurveViewControl1";
            this.pvtCurveViewControl1.Title = "";
            this.pvtCurveViewControl1.XUnit = "";
            this.pvtCurveViewControl1.YUnit = "";
            resources.ApplyResources(this.dataGridView1, "dataGridView1");
            this.dataGridView1.AllowUserToOrderColumns = true;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowTemplate.Height = 23;
            this.dataGridView1.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dataGridView1_CellValidating);
            this.dataGridView1.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dataGridView1_DataBindingComplete);
            this.dataGridView1.RowsAdded += new System.Windows.Forms.DataGridViewRowsAddedEventHandler(this.dataGridView1_RowsAdded);
            this.dataGridView1.RowsRemoved += new System.Windows.Forms.DataGridViewRowsRemovedEventHandler(this.dataGridView1_RowsRemoved);
            this.dataGridView1.UserAddedRow += new System.Windows.Forms.DataGridViewRowEventHandler(this.dataGridView1_UserAddedRow);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.numericUpDownEx2);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.numericUpDownEx1);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.comboBox_mode);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            resources.ApplyResources(this.numericUpDownEx2, "numericUpDownEx2");
            this.numericUpDownEx2.DecimalPlaces = 3;
            this.numericUpDownEx2.Maximum = new decimal(new int[] {
            1874919424,
            2328306,
            0,
            0});
            this.numericUpDownEx2.Name = "numericUpDownEx2";
            this.numericUpDownEx2.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.numericUpDownEx2.ValueChanged += new System.EventHandler(this.numericUpDownEx2_ValueChanged);
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            resources.ApplyResources(this.numericUpDownEx1, "numericUpDownEx1");
            this.numericUpDownEx1.DecimalPlaces = 3;
            this.numericUpDownEx1.Maximum = new decimal(new int[] {
            1874919424,
            2328306,
            0,
            0});
            this.numericUpDownEx1.Name = "numericUpDownEx1";
            this.numericUpDownEx1.Value = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.numericUpDownEx1.ValueChanged += new System.EventHandler(this.numericUpDownEx1_ValueChanged);
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            resources.ApplyResources(this.comboBox_mode, "comboBox_mode");
            this.comboBox_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_mode.FormattingEnabled = true;
            this.comboBox_mode.Name = "comboBox_mode";
            this.comboBox_mode.SelectedIndexChanged += new System.EventHandler(this.comboBox_mode_SelectedIndexChanged);
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            resources.ApplyResources(this.motionAxisStatePanel1, "motionAxisStatePanel1");
            this.motionAxisStatePanel1.AxisProperties = Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.None;
            this.motionAxisStatePanel1.Name = "motionAxisStatePanel1";
            resources.ApplyResources(this.button_clear, "button_clear");
            this.button_clear.Name = "button_clear";
            this.button_clear.UseVisualStyleBackColor = true;
            this.button_clear.Click += new System.EventHandler(this.button_clear_Click);
            resources.ApplyResources(this.button_zero, "button_zero");
            this.button_zero.Name = "button_zero";
            this.button_zero.UseVisualStyleBackColor = true;
            this.button_zero.Click += new System.EventHandler(this.button_zero_Click);
            resources.ApplyResources(this.button_run, "button_run");
            this.button_run.Name = "button_run";
            this.button_run.UseVisualStyleBackColor = true;
            this.button_run.Click += new System.EventHandler(this.button_run_Click);
            resources.ApplyResources(this.button_stop, "button_stop");
            this.button_stop.Name = "button_stop";
            this.button_stop.UseVisualStyleBackColor = true;
            this.button_stop.Click += new System.EventHandler(this.button_stop_Click);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.button_clear);
            this.panel2.Controls.Add(this.button_stop);
            this.panel2.Controls.Add(this.button_zero);
            this.panel2.Controls.Add(this.button_run);
            this.panel2.Name = "panel2";
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.checkBox_tracefile);
            this.groupBox2.Controls.Add(this.checkBox_curve_path);
            this.groupBox2.Controls.Add(this.checkBox_curve_position);
            this.groupBox2.Controls.Add(this.checkBox_curve_speed);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            resources.ApplyResources(this.checkBox_tracefile, "checkBox_tracefile");
            this.checkBox_tracefile.Name = "checkBox_tracefile";
            this.checkBox_tracefile.UseVisualStyleBackColor = true;
            this.checkBox_tracefile.CheckedChanged += new System.EventHandler(this.checkBox_tracefile_CheckedChanged);
            resources.ApplyResources(this.checkBox_curve_path, "checkBox_curve_path");
            this.checkBox_curve_path.Name = "checkBox_curve_path";
            this.checkBox_curve_path.UseVisualStyleBackColor = true;
            this.checkBox_curve_path.CheckedChanged += new System.EventHandler(this.checkBox_curve_path_CheckedChanged);
            resources.ApplyResources(this.checkBox_curve_position, "checkBox_curve_position");
            this.checkBox_curve_position.Name = "checkBox_curve_position";
            this.checkBox_curve_position.UseVisualStyleBackColor = true;
            this.checkBox_curve_position.CheckedChanged += new System.EventHandler(this.checkBox_curve_position_CheckedChanged);
            resources.ApplyResources(this.checkBox_curve_speed, "checkBox_curve_speed");
            this.checkBox_curve_speed.Name = "checkBox_curve_speed";
            this.checkBox_curve_speed.UseVisualStyleBackColor = true;
            this.checkBox_curve_speed.CheckedChanged += new System.EventHandler(this.checkBox_curve_speed_CheckedChanged);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Controls.Add(this.groupBox1);
            this.panel3.Controls.Add(this.dataGridView1);
            this.panel3.Controls.Add(this.motionAxisStatePanel1);
            this.panel3.Name = "panel3";
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.axisSelGroup);
            this.Controls.Add(this.panel1);
            this.Name = "MotionTestPVTForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MotionTestPVTForm_FormClosing);
            this.Load += new System.EventHandler(this.MotionTestPVTForm_Load);
            this.axisSelGroup.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownEx2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownEx1)).EndInit();
            this.panel2.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.GroupBox axisSelGroup;
        private System.Windows.Forms.Panel panel1;
        private Evmenex.DMCMotion.Forms.Controls.PVTCurveViewControl pvtCurveViewControl3;
        private Evmenex.DMCMotion.Forms.Controls.PVTCurveViewControl pvtCurveViewControl2;
        private Evmenex.DMCMotion.Forms.Controls.PVTCurveViewControl pvtCurveViewControl1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private Evmenex.DMCMotion.Forms.Controls.DataGridViewEx dataGridView1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label1;
        private Evmenex.DMCMotion.Forms.Controls.ComboBoxEx comboBox_mode;
        private Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx numericUpDownEx2;
        private System.Windows.Forms.Label label3;
        private Evmenex.DMCMotion.Forms.Controls.NumericUpDownEx numericUpDownEx1;
        private System.Windows.Forms.Label label2;
        private Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel motionAxisStatePanel1;
        private System.Windows.Forms.Button button_clear;
        private System.Windows.Forms.Button button_zero;
        private System.Windows.Forms.Button button_run;
        private System.Windows.Forms.Button button_stop;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.CheckBox checkBox_tracefile;
        private System.Windows.Forms.CheckBox checkBox_curve_path;
        private System.Windows.Forms.CheckBox checkBox_curve_position;
        private System.Windows.Forms.CheckBox checkBox_curve_speed;
        private System.Windows.Forms.Panel panel3;
    }
}
