namespace Evmenex.DMCMotion.Forms
{
    partial class MotionTestHomeLatchForm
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

        #region Windows Form Designer generated code

        /// <summary>
        /// 设计器支持所需的方法 - 不要修改
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestHomeLatchForm));
            this.button_ZeroPos = new System.Windows.Forms.Button();
            this.button_LocateOrigin = new System.Windows.Forms.Button();
            this.button_Stop = new System.Windows.Forms.Button();
            this.button_Run = new System.Windows.Forms.Button();
            this.button_Reset = new System.Windows.Forms.Button();
            this.button_Config = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.dataGridView_LatchState = new System.Windows.Forms.DataGridView();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_LatchState)).BeginInit();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // button_ZeroPos
            // 
            resources.ApplyResources(this.button_ZeroPos, "button_ZeroPos");
            this.button_ZeroPos.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_ZeroPos.Name = "button_ZeroPos";
            this.button_ZeroPos.UseVisualStyleBackColor = true;
            this.button_ZeroPos.Click += new System.EventHandler(this.button_ZeroPos_Click);
            // 
            // button_LocateOrigin
            // 
            resources.ApplyResources(this.button_LocateOrigin, "button_LocateOrigin");
            this.button_LocateOrigin.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_LocateOrigin.Name = "button_LocateOrigin";
            this.button_LocateOrigin.UseVisualStyleBackColor = true;
            this.button_LocateOrigin.Click += new System.EventHandler(this.button_LocateOrigin_Click);
            // 
            // button_Stop
            // 
            resources.ApplyResources(this.button_Stop, "button_Stop");
            this.button_Stop.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Stop.Name = "button_Stop";
            this.button_Stop.UseVisualStyleBackColor = true;
            this.button_Stop.Click += new System.EventHandler(this.button_Stop_Click);
            // 
            // button_Run
            // 
            resources.ApplyResources(this.button_Run, "button_Run");
            this.button_Run.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Run.Name = "button_Run";
            this.button_Run.UseVisualStyleBackColor = true;
            this.button_Run.Click += new System.EventHandler(this.button_Run_Click);
            // 
            // button_Reset
            // 
            resources.ApplyResources(this.button_Reset, "button_Reset");
            this.button_Reset.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Reset.Name = "button_Reset";
            this.button_Reset.UseVisualStyleBackColor = true;
            this.button_Reset.Click += new System.EventHandler(this.button_Reset_Click);
            // 
            // button_Config
            // 
            resources.ApplyResources(this.button_Config, "button_Config");
            this.button_Config.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Config.Name = "button_Config";
            this.button_Config.UseVisualStyleBackColor = true;
            this.button_Config.Click += new System.EventHandler(this.button_Config_Click);
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.dataGridView_LatchState);
            this.panel1.Controls.Add(this.motionControllerPropertySetPanel1);
            this.panel1.Name = "panel1";
            // 
            // dataGridView_LatchState
            // 
            resources.ApplyResources(this.dataGridView_LatchState, "dataGridView_LatchState");
            this.dataGridView_LatchState.AllowUserToAddRows = false;
            this.dataGridView_LatchState.AllowUserToDeleteRows = false;
            this.dataGridView_LatchState.AllowUserToResizeColumns = false;
            this.dataGridView_LatchState.AllowUserToResizeRows = false;
            this.dataGridView_LatchState.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dataGridView_LatchState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dataGridView_LatchState.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView_LatchState.MultiSelect = false;
            this.dataGridView_LatchState.Name = "dataGridView_LatchState";
            this.dataGridView_LatchState.ReadOnly = true;
            this.dataGridView_LatchState.RowHeadersVisible = false;
            this.dataGridView_LatchState.RowTemplate.Height = 23;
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
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.button_ZeroPos);
            this.panel2.Controls.Add(this.button_LocateOrigin);
            this.panel2.Controls.Add(this.button_Config);
            this.panel2.Controls.Add(this.button_Stop);
            this.panel2.Controls.Add(this.button_Reset);
            this.panel2.Controls.Add(this.button_Run);
            this.panel2.Name = "panel2";
            // 
            // MotionTestHomeLatchForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "MotionTestHomeLatchForm";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MotionTestHomeLatchForm_FormClosed);
            this.Load += new System.EventHandler(this.MotionTestHomeLatchForm_Load);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_LatchState)).EndInit();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button button_ZeroPos;
        private System.Windows.Forms.Button button_LocateOrigin;
        private System.Windows.Forms.Button button_Stop;
        private System.Windows.Forms.Button button_Run;
        private System.Windows.Forms.Button button_Reset;
        private System.Windows.Forms.Button button_Config;
        private System.Windows.Forms.Panel panel1;
        private Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
        private System.Windows.Forms.DataGridView dataGridView_LatchState;
        private System.Windows.Forms.Panel panel2;
    }
}
