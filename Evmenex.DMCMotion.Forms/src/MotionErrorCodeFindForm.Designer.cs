namespace Evmenex.DMCMotion.Forms
{
    partial class MotionErrorCodeFindForm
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
            this.label1 = new System.Windows.Forms.Label();
            this.textBox_code = new System.Windows.Forms.TextBox();
            this.radioButton_card = new System.Windows.Forms.RadioButton();
            this.radioButton_bus = new System.Windows.Forms.RadioButton();
            this.button_find = new System.Windows.Forms.Button();
            this.textBox_description = new System.Windows.Forms.TextBox();
            this.button_close = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(12, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(60, 17);
            this.label1.TabIndex = 0;
            this.label1.Text = "错误码:";
            // 
            // textBox_code
            // 
            this.textBox_code.Location = new System.Drawing.Point(78, 12);
            this.textBox_code.Name = "textBox_code";
            this.textBox_code.Size = new System.Drawing.Size(120, 21);
            this.textBox_code.TabIndex = 1;
            // 
            // radioButton_card
            // 
            this.radioButton_card.Checked = true;
            this.radioButton_card.Location = new System.Drawing.Point(210, 13);
            this.radioButton_card.Name = "radioButton_card";
            this.radioButton_card.Size = new System.Drawing.Size(80, 20);
            this.radioButton_card.TabIndex = 2;
            this.radioButton_card.TabStop = true;
            this.radioButton_card.Text = "控制卡";
            // 
            // radioButton_bus
            // 
            this.radioButton_bus.Location = new System.Drawing.Point(290, 13);
            this.radioButton_bus.Name = "radioButton_bus";
            this.radioButton_bus.Size = new System.Drawing.Size(70, 20);
            this.radioButton_bus.TabIndex = 3;
            this.radioButton_bus.Text = "总线";
            // 
            // button_find
            // 
            this.button_find.Location = new System.Drawing.Point(370, 10);
            this.button_find.Name = "button_find";
            this.button_find.Size = new System.Drawing.Size(80, 25);
            this.button_find.TabIndex = 4;
            this.button_find.Text = "查询";
            this.button_find.UseVisualStyleBackColor = true;
            this.button_find.Click += new System.EventHandler(this.button_find_Click);
            // 
            // textBox_description
            // 
            this.textBox_description.Location = new System.Drawing.Point(12, 44);
            this.textBox_description.Multiline = true;
            this.textBox_description.Name = "textBox_description";
            this.textBox_description.ReadOnly = true;
            this.textBox_description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.textBox_description.Size = new System.Drawing.Size(438, 110);
            this.textBox_description.TabIndex = 5;
            // 
            // button_close
            // 
            this.button_close.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button_close.Location = new System.Drawing.Point(370, 162);
            this.button_close.Name = "button_close";
            this.button_close.Size = new System.Drawing.Size(80, 25);
            this.button_close.TabIndex = 6;
            this.button_close.Text = "关闭";
            this.button_close.UseVisualStyleBackColor = true;
            this.button_close.Click += new System.EventHandler(this.button_close_Click);
            // 
            // MotionErrorCodeFindForm
            // 
            this.AcceptButton = this.button_find;
            this.CancelButton = this.button_close;
            this.ClientSize = new System.Drawing.Size(462, 197);
            this.Controls.Add(this.button_close);
            this.Controls.Add(this.textBox_description);
            this.Controls.Add(this.button_find);
            this.Controls.Add(this.radioButton_bus);
            this.Controls.Add(this.radioButton_card);
            this.Controls.Add(this.textBox_code);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MotionErrorCodeFindForm";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "错误码查询";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox textBox_code;
        private System.Windows.Forms.RadioButton radioButton_card;
        private System.Windows.Forms.RadioButton radioButton_bus;
        private System.Windows.Forms.Button button_find;
        private System.Windows.Forms.TextBox textBox_description;
        private System.Windows.Forms.Button button_close;
    }
}
