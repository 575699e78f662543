namespace Evmenex.DMCMotion.Forms
{
    partial class MotionTestPWMForm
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestPWMForm));
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.panel9 = new System.Windows.Forms.Panel();
            this.panel8 = new System.Windows.Forms.Panel();
            this.panel6 = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.trackBar_PwmDutyCycle = new System.Windows.Forms.TrackBar();
            this.panel_PwmDutyCycle = new System.Windows.Forms.Panel();
            this.numericUpDown_PwmDutyCycle = new System.Windows.Forms.NumericUpDown();
            this.label1 = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.numericUpDown_Frequency = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.panel7 = new System.Windows.Forms.Panel();
            this.comboBox_PwmChannel = new System.Windows.Forms.ComboBox();
            this.label13 = new System.Windows.Forms.Label();
            this.panel4 = new System.Windows.Forms.Panel();
            this.checkBox_PwmEnable = new System.Windows.Forms.CheckBox();
            this.label2 = new System.Windows.Forms.Label();
            this.button_set = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pictureBox_Pwm = new System.Windows.Forms.PictureBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBar_PwmDutyCycle)).BeginInit();
            this.panel_PwmDutyCycle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_PwmDutyCycle)).BeginInit();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Frequency)).BeginInit();
            this.panel7.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Pwm)).BeginInit();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.panel9);
            this.groupBox2.Controls.Add(this.panel8);
            this.groupBox2.Controls.Add(this.panel6);
            this.groupBox2.Controls.Add(this.panel5);
            this.groupBox2.Controls.Add(this.trackBar_PwmDutyCycle);
            this.groupBox2.Controls.Add(this.panel_PwmDutyCycle);
            this.groupBox2.Controls.Add(this.panel3);
            this.groupBox2.Controls.Add(this.panel7);
            this.groupBox2.Controls.Add(this.panel4);
            this.groupBox2.Controls.Add(this.button_set);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // panel9
            // 
            resources.ApplyResources(this.panel9, "panel9");
            this.panel9.Name = "panel9";
            // 
            // panel8
            // 
            resources.ApplyResources(this.panel8, "panel8");
            this.panel8.Name = "panel8";
            // 
            // panel6
            // 
            resources.ApplyResources(this.panel6, "panel6");
            this.panel6.Name = "panel6";
            // 
            // panel5
            // 
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // trackBar_PwmDutyCycle
            // 
            resources.ApplyResources(this.trackBar_PwmDutyCycle, "trackBar_PwmDutyCycle");
            this.trackBar_PwmDutyCycle.Maximum = 100;
            this.trackBar_PwmDutyCycle.Name = "trackBar_PwmDutyCycle";
            this.trackBar_PwmDutyCycle.TickFrequency = 5;
            this.trackBar_PwmDutyCycle.Scroll += new System.EventHandler(this.trackBar_PwmDutyCycle_Scroll);
            // 
            // panel_PwmDutyCycle
            // 
            resources.ApplyResources(this.panel_PwmDutyCycle, "panel_PwmDutyCycle");
            this.panel_PwmDutyCycle.Controls.Add(this.numericUpDown_PwmDutyCycle);
            this.panel_PwmDutyCycle.Controls.Add(this.label1);
            this.panel_PwmDutyCycle.Name = "panel_PwmDutyCycle";
            // 
            // numericUpDown_PwmDutyCycle
            // 
            resources.ApplyResources(this.numericUpDown_PwmDutyCycle, "numericUpDown_PwmDutyCycle");
            this.numericUpDown_PwmDutyCycle.DecimalPlaces = 2;
            this.numericUpDown_PwmDutyCycle.Increment = new decimal(new int[] {
            5,
            0,
            0,
            131072});
            this.numericUpDown_PwmDutyCycle.Maximum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDown_PwmDutyCycle.Name = "numericUpDown_PwmDutyCycle";
            this.numericUpDown_PwmDutyCycle.ValueChanged += new System.EventHandler(this.numericUpDown_PwmDutyCycle_ValueChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Controls.Add(this.numericUpDown_Frequency);
            this.panel3.Controls.Add(this.label4);
            this.panel3.Name = "panel3";
            // 
            // numericUpDown_Frequency
            // 
            resources.ApplyResources(this.numericUpDown_Frequency, "numericUpDown_Frequency");
            this.numericUpDown_Frequency.Increment = new decimal(new int[] {
            100,
            0,
            0,
            0});
            this.numericUpDown_Frequency.Maximum = new decimal(new int[] {
            500000,
            0,
            0,
            0});
            this.numericUpDown_Frequency.Name = "numericUpDown_Frequency";
            this.numericUpDown_Frequency.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDown_Frequency.ValueChanged += new System.EventHandler(this.numericUpDown_Frequency_ValueChanged);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // panel7
            // 
            resources.ApplyResources(this.panel7, "panel7");
            this.panel7.Controls.Add(this.comboBox_PwmChannel);
            this.panel7.Controls.Add(this.label13);
            this.panel7.Name = "panel7";
            // 
            // comboBox_PwmChannel
            // 
            resources.ApplyResources(this.comboBox_PwmChannel, "comboBox_PwmChannel");
            this.comboBox_PwmChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_PwmChannel.FormattingEnabled = true;
            this.comboBox_PwmChannel.Name = "comboBox_PwmChannel";
            this.comboBox_PwmChannel.SelectedIndexChanged += new System.EventHandler(this.comboBox_PwmChannel_SelectedIndexChanged);
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // panel4
            // 
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Controls.Add(this.checkBox_PwmEnable);
            this.panel4.Controls.Add(this.label2);
            this.panel4.Name = "panel4";
            // 
            // checkBox_PwmEnable
            // 
            resources.ApplyResources(this.checkBox_PwmEnable, "checkBox_PwmEnable");
            this.checkBox_PwmEnable.Name = "checkBox_PwmEnable";
            this.checkBox_PwmEnable.UseVisualStyleBackColor = true;
            this.checkBox_PwmEnable.CheckedChanged += new System.EventHandler(this.checkBox_PwmEnable_CheckedChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // button_set
            // 
            resources.ApplyResources(this.button_set, "button_set");
            this.button_set.Name = "button_set";
            this.button_set.UseVisualStyleBackColor = true;
            this.button_set.Click += new System.EventHandler(this.button_set_Click);
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.pictureBox_Pwm);
            this.panel1.Name = "panel1";
            // 
            // pictureBox_Pwm
            // 
            resources.ApplyResources(this.pictureBox_Pwm, "pictureBox_Pwm");
            this.pictureBox_Pwm.BackColor = System.Drawing.Color.Transparent;
            this.pictureBox_Pwm.Name = "pictureBox_Pwm";
            this.pictureBox_Pwm.TabStop = false;
            this.pictureBox_Pwm.SizeChanged += new System.EventHandler(this.pictureBox_Pwm_SizeChanged);
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.groupBox2);
            this.panel2.Name = "panel2";
            // 
            // MotionTestPWMForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "MotionTestPWMForm";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MotionTestPWMForm_FormClosed);
            this.Load += new System.EventHandler(this.MotionTestPWMForm_Load);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBar_PwmDutyCycle)).EndInit();
            this.panel_PwmDutyCycle.ResumeLayout(false);
            this.panel_PwmDutyCycle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_PwmDutyCycle)).EndInit();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Frequency)).EndInit();
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Pwm)).EndInit();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel_PwmDutyCycle;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.NumericUpDown numericUpDown_PwmDutyCycle;
        private System.Windows.Forms.TrackBar trackBar_PwmDutyCycle;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.NumericUpDown numericUpDown_Frequency;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.CheckBox checkBox_PwmEnable;
        private System.Windows.Forms.Panel panel7;
        private System.Windows.Forms.ComboBox comboBox_PwmChannel;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.PictureBox pictureBox_Pwm;
        private System.Windows.Forms.Button button_set;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Panel panel9;
        private System.Windows.Forms.Panel panel8;
    }
}
