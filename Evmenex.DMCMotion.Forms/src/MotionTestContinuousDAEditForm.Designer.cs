namespace Evmenex.DMCMotion.Forms
{
    partial class MotionTestContinuousDAEditForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestContinuousDAEditForm));
            this.button_ok = new System.Windows.Forms.Button();
            this.button_cancel = new System.Windows.Forms.Button();
            this.motionControllerPropertySetPanel2 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.SuspendLayout();
            // 
            // button_ok
            // 
            resources.ApplyResources(this.button_ok, "button_ok");
            this.button_ok.Name = "button_ok";
            this.button_ok.UseVisualStyleBackColor = true;
            this.button_ok.Click += new System.EventHandler(this.button_ok_Click);
            // 
            // button_cancel
            // 
            resources.ApplyResources(this.button_cancel, "button_cancel");
            this.button_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.UseVisualStyleBackColor = true;
            this.button_cancel.Click += new System.EventHandler(this.button_cancel_Click);
            // 
            // motionControllerPropertySetPanel2
            // 
            resources.ApplyResources(this.motionControllerPropertySetPanel2, "motionControllerPropertySetPanel2");
            this.motionControllerPropertySetPanel2.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel2.ColumnNames = null;
            this.motionControllerPropertySetPanel2.EditObject = null;
            this.motionControllerPropertySetPanel2.Motion = null;
            this.motionControllerPropertySetPanel2.Name = "motionControllerPropertySetPanel2";
            // 
            // motionControllerPropertySetPanel1
            // 
            resources.ApplyResources(this.motionControllerPropertySetPanel1, "motionControllerPropertySetPanel1");
            this.motionControllerPropertySetPanel1.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel1.ColumnNames = null;
            this.motionControllerPropertySetPanel1.EditObject = null;
            this.motionControllerPropertySetPanel1.Motion = null;
            this.motionControllerPropertySetPanel1.Name = "motionControllerPropertySetPanel1";
            // 
            // MotionTestContinuousDAEditForm
            // 
            this.AcceptButton = this.button_ok;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button_cancel;
            this.Controls.Add(this.button_cancel);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.motionControllerPropertySetPanel2);
            this.Controls.Add(this.motionControllerPropertySetPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MotionTestContinuousDAEditForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.MotionTestContinuousDAEditForm_Load);
            this.ResumeLayout(false);

        }

        private Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
        private Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel2;
        private System.Windows.Forms.Button button_ok;
        private System.Windows.Forms.Button button_cancel;
    }
}
