namespace Evmenex.DMCMotion.Forms
{
    partial class MotionTestGearEditForm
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
            this.button_cancel = new System.Windows.Forms.Button();
            this.button_ok = new System.Windows.Forms.Button();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.SuspendLayout();
            // 
            // button_cancel
            // 
            this.button_cancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.button_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button_cancel.Location = new System.Drawing.Point(595, 41);
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Size = new System.Drawing.Size(117, 23);
            this.button_cancel.TabIndex = 3;
            this.button_cancel.Text = "取消";
            this.button_cancel.UseVisualStyleBackColor = true;
            this.button_cancel.Click += new System.EventHandler(this.button_cancel_Click);
            // 
            // button_ok
            // 
            this.button_ok.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.button_ok.Location = new System.Drawing.Point(595, 12);
            this.button_ok.Name = "button_ok";
            this.button_ok.Size = new System.Drawing.Size(117, 23);
            this.button_ok.TabIndex = 4;
            this.button_ok.Text = "确定";
            this.button_ok.UseVisualStyleBackColor = true;
            this.button_ok.Click += new System.EventHandler(this.button_ok_Click);
            // 
            // motionControllerPropertySetPanel1
            // 
            this.motionControllerPropertySetPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.motionControllerPropertySetPanel1.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel1.ColumnNames = null;
            this.motionControllerPropertySetPanel1.EditObject = null;
            this.motionControllerPropertySetPanel1.Location = new System.Drawing.Point(12, 12);
            this.motionControllerPropertySetPanel1.Motion = null;
            this.motionControllerPropertySetPanel1.Name = "motionControllerPropertySetPanel1";
            this.motionControllerPropertySetPanel1.Size = new System.Drawing.Size(577, 385);
            this.motionControllerPropertySetPanel1.TabIndex = 2;
            // 
            // MotionTestGearEditForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(719, 409);
            this.Controls.Add(this.button_cancel);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.motionControllerPropertySetPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "MotionTestGearEditForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "龙门模式";
            this.Load += new System.EventHandler(this.MotionTestGearEditForm_Load);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.Button button_cancel;
        private System.Windows.Forms.Button button_ok;
        private Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
    }
}
