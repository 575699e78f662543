namespace Evmenex.DMCMotion.Forms {
    partial class MotionTestHighLatchExForm {
        /// <summary> 
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        /// <summary> 
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestHighLatchExForm));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this.dataGridView_LatchValue = new System.Windows.Forms.DataGridView();
            this.panel2 = new System.Windows.Forms.Panel();
            this.motionControllerPropertySetPanel2 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.button_zero_pos = new System.Windows.Forms.Button();
            this.button_Config = new System.Windows.Forms.Button();
            this.button_Reset = new System.Windows.Forms.Button();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_LatchValue)).BeginInit();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // dataGridView_LatchValue
            // 
            resources.ApplyResources(this.dataGridView_LatchValue, "dataGridView_LatchValue");
            this.dataGridView_LatchValue.AllowUserToAddRows = false;
            this.dataGridView_LatchValue.AllowUserToDeleteRows = false;
            this.dataGridView_LatchValue.AllowUserToResizeColumns = false;
            this.dataGridView_LatchValue.AllowUserToResizeRows = false;
            this.dataGridView_LatchValue.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView_LatchValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView_LatchValue.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridView_LatchValue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridView_LatchValue.DefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridView_LatchValue.MultiSelect = false;
            this.dataGridView_LatchValue.Name = "dataGridView_LatchValue";
            this.dataGridView_LatchValue.ReadOnly = true;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView_LatchValue.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dataGridView_LatchValue.RowHeadersVisible = false;
            this.dataGridView_LatchValue.RowTemplate.Height = 23;
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.motionControllerPropertySetPanel2);
            this.panel2.Controls.Add(this.panel3);
            this.panel2.Name = "panel2";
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
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Controls.Add(this.button_zero_pos);
            this.panel3.Controls.Add(this.button_Config);
            this.panel3.Controls.Add(this.button_Reset);
            this.panel3.Name = "panel3";
            // 
            // button_zero_pos
            // 
            resources.ApplyResources(this.button_zero_pos, "button_zero_pos");
            this.button_zero_pos.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_zero_pos.Name = "button_zero_pos";
            this.button_zero_pos.UseVisualStyleBackColor = true;
            this.button_zero_pos.Click += new System.EventHandler(this.button_zero_pos_Click);
            // 
            // button_Config
            // 
            resources.ApplyResources(this.button_Config, "button_Config");
            this.button_Config.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Config.Name = "button_Config";
            this.button_Config.UseVisualStyleBackColor = true;
            this.button_Config.Click += new System.EventHandler(this.button_Config_Click);
            // 
            // button_Reset
            // 
            resources.ApplyResources(this.button_Reset, "button_Reset");
            this.button_Reset.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Reset.Name = "button_Reset";
            this.button_Reset.UseVisualStyleBackColor = true;
            this.button_Reset.Click += new System.EventHandler(this.button_Reset_Click);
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
            // dataGridView1
            // 
            resources.ApplyResources(this.dataGridView1, "dataGridView1");
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeColumns = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView1.MultiSelect = false;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.RowTemplate.Height = 23;
            // 
            // MotionTestHighLatchExForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dataGridView1);
            this.Controls.Add(this.motionControllerPropertySetPanel1);
            this.Controls.Add(this.dataGridView_LatchValue);
            this.Controls.Add(this.panel2);
            this.Name = "MotionTestHighLatchExForm";
            this.Load += new System.EventHandler(this.MotionTestHighLatchExForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_LatchValue)).EndInit();
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.DataGridView dataGridView_LatchValue;
        private System.Windows.Forms.Panel panel2;
        private Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Button button_Config;
        private System.Windows.Forms.Button button_Reset;
        private Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
        private System.Windows.Forms.DataGridView dataGridView1;
        private System.Windows.Forms.Button button_zero_pos;
    }
}
