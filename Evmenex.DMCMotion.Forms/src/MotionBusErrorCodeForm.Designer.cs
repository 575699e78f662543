namespace Evmenex.DMCMotion.Forms
{
    partial class MotionBusErrorCodeForm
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
            this.textBox_error = new System.Windows.Forms.TextBox();
            this.button_clear = new System.Windows.Forms.Button();
            this.button_close = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // textBox_error
            // 
            this.textBox_error.Location = new System.Drawing.Point(12, 12);
            this.textBox_error.Multiline = true;
            this.textBox_error.Name = "textBox_error";
            this.textBox_error.ReadOnly = true;
            this.textBox_error.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.textBox_error.Size = new System.Drawing.Size(360, 100);
            this.textBox_error.TabIndex = 0;
            // 
            // button_clear
            // 
            this.button_clear.Location = new System.Drawing.Point(186, 122);
            this.button_clear.Name = "button_clear";
            this.button_clear.Size = new System.Drawing.Size(90, 25);
            this.button_clear.TabIndex = 1;
            this.button_clear.Text = "清除错误";
            this.button_clear.UseVisualStyleBackColor = true;
            this.button_clear.Click += new System.EventHandler(this.button_clear_Click);
            // 
            // button_close
            // 
            this.button_close.Location = new System.Drawing.Point(282, 122);
            this.button_close.Name = "button_close";
            this.button_close.Size = new System.Drawing.Size(90, 25);
            this.button_close.TabIndex = 2;
            this.button_close.Text = "关闭";
            this.button_close.UseVisualStyleBackColor = true;
            this.button_close.Click += new System.EventHandler(this.button_close_Click);
            // 
            // MotionBusErrorCodeForm
            // 
            this.CancelButton = this.button_close;
            this.ClientSize = new System.Drawing.Size(384, 157);
            this.Controls.Add(this.button_close);
            this.Controls.Add(this.button_clear);
            this.Controls.Add(this.textBox_error);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MotionBusErrorCodeForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "总线错误";
            this.Load += new System.EventHandler(this.MotionBusErrorCodeForm_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.TextBox textBox_error;
        private System.Windows.Forms.Button button_clear;
        private System.Windows.Forms.Button button_close;
    }
}
