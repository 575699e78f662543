namespace Evmenex.DMCMotion.Forms
{
    partial class SetForm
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
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage_color = new System.Windows.Forms.TabPage();
            this.dataGridView_colors = new System.Windows.Forms.DataGridView();
            this.Column_item = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column_color = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tabPage_other = new System.Windows.Forms.TabPage();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.numericUpDown_pathx = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_pathy = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_pathz = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_outputsize = new System.Windows.Forms.NumericUpDown();
            this.tabPage_name = new System.Windows.Forms.TabPage();
            this.dataGridView_names = new System.Windows.Forms.DataGridView();
            this.Column_index = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column_axis = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column_in = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column_out = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.button_ok = new System.Windows.Forms.Button();
            this.button_cancel = new System.Windows.Forms.Button();
            this.tabControl1.SuspendLayout();
            this.tabPage_color.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_colors)).BeginInit();
            this.tabPage_other.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pathx)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pathy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pathz)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_outputsize)).BeginInit();
            this.tabPage_name.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_names)).BeginInit();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl1.Controls.Add(this.tabPage_color);
            this.tabControl1.Controls.Add(this.tabPage_other);
            this.tabControl1.Controls.Add(this.tabPage_name);
            this.tabControl1.Location = new System.Drawing.Point(12, 12);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(460, 360);
            this.tabControl1.TabIndex = 0;
            // 
            // tabPage_color
            // 
            this.tabPage_color.Controls.Add(this.dataGridView_colors);
            this.tabPage_color.Name = "tabPage_color";
            this.tabPage_color.Text = "曲线颜色";
            this.tabPage_color.UseVisualStyleBackColor = true;
            // 
            // dataGridView_colors
            // 
            this.dataGridView_colors.AllowUserToAddRows = false;
            this.dataGridView_colors.AllowUserToDeleteRows = false;
            this.dataGridView_colors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView_colors.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column_item,
            this.Column_color});
            this.dataGridView_colors.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView_colors.Name = "dataGridView_colors";
            this.dataGridView_colors.ReadOnly = true;
            this.dataGridView_colors.RowHeadersVisible = false;
            this.dataGridView_colors.TabIndex = 0;
            this.dataGridView_colors.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_colors_CellDoubleClick);
            // 
            // Column_item
            // 
            this.Column_item.HeaderText = "项目";
            this.Column_item.Name = "Column_item";
            this.Column_item.Width = 200;
            // 
            // Column_color
            // 
            this.Column_color.HeaderText = "颜色(双击修改)";
            this.Column_color.Name = "Column_color";
            this.Column_color.Width = 200;
            // 
            // tabPage_other
            // 
            this.tabPage_other.Controls.Add(this.numericUpDown_outputsize);
            this.tabPage_other.Controls.Add(this.numericUpDown_pathz);
            this.tabPage_other.Controls.Add(this.numericUpDown_pathy);
            this.tabPage_other.Controls.Add(this.numericUpDown_pathx);
            this.tabPage_other.Controls.Add(this.label4);
            this.tabPage_other.Controls.Add(this.label3);
            this.tabPage_other.Controls.Add(this.label2);
            this.tabPage_other.Controls.Add(this.label1);
            this.tabPage_other.Name = "tabPage_other";
            this.tabPage_other.Text = "轨迹/输出";
            this.tabPage_other.UseVisualStyleBackColor = true;
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(16, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(150, 17);
            this.label1.Text = "轨迹X轴:";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(16, 50);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(150, 17);
            this.label2.Text = "轨迹Y轴:";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(16, 80);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(150, 17);
            this.label3.Text = "轨迹Z轴:";
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(16, 110);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(150, 17);
            this.label4.Text = "消息输出大小(K):";
            // 
            // numericUpDown_pathx
            // 
            this.numericUpDown_pathx.Location = new System.Drawing.Point(172, 18);
            this.numericUpDown_pathx.Maximum = new decimal(new int[] { 63, 0, 0, 0 });
            this.numericUpDown_pathx.Name = "numericUpDown_pathx";
            this.numericUpDown_pathx.Size = new System.Drawing.Size(100, 21);
            this.numericUpDown_pathx.TabIndex = 0;
            // 
            // numericUpDown_pathy
            // 
            this.numericUpDown_pathy.Location = new System.Drawing.Point(172, 48);
            this.numericUpDown_pathy.Maximum = new decimal(new int[] { 63, 0, 0, 0 });
            this.numericUpDown_pathy.Name = "numericUpDown_pathy";
            this.numericUpDown_pathy.Size = new System.Drawing.Size(100, 21);
            this.numericUpDown_pathy.TabIndex = 1;
            // 
            // numericUpDown_pathz
            // 
            this.numericUpDown_pathz.Location = new System.Drawing.Point(172, 78);
            this.numericUpDown_pathz.Maximum = new decimal(new int[] { 63, 0, 0, 0 });
            this.numericUpDown_pathz.Name = "numericUpDown_pathz";
            this.numericUpDown_pathz.Size = new System.Drawing.Size(100, 21);
            this.numericUpDown_pathz.TabIndex = 2;
            // 
            // numericUpDown_outputsize
            // 
            this.numericUpDown_outputsize.Location = new System.Drawing.Point(172, 108);
            this.numericUpDown_outputsize.Maximum = new decimal(new int[] { 10240, 0, 0, 0 });
            this.numericUpDown_outputsize.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.numericUpDown_outputsize.Name = "numericUpDown_outputsize";
            this.numericUpDown_outputsize.Size = new System.Drawing.Size(100, 21);
            this.numericUpDown_outputsize.TabIndex = 3;
            this.numericUpDown_outputsize.Value = new decimal(new int[] { 10, 0, 0, 0 });
            // 
            // tabPage_name
            // 
            this.tabPage_name.Controls.Add(this.dataGridView_names);
            this.tabPage_name.Name = "tabPage_name";
            this.tabPage_name.Text = "名称";
            this.tabPage_name.UseVisualStyleBackColor = true;
            // 
            // dataGridView_names
            // 
            this.dataGridView_names.AllowUserToAddRows = false;
            this.dataGridView_names.AllowUserToDeleteRows = false;
            this.dataGridView_names.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView_names.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column_index,
            this.Column_axis,
            this.Column_in,
            this.Column_out});
            this.dataGridView_names.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView_names.Name = "dataGridView_names";
            this.dataGridView_names.RowHeadersVisible = false;
            this.dataGridView_names.TabIndex = 0;
            // 
            // Column_index
            // 
            this.Column_index.HeaderText = "序号";
            this.Column_index.Name = "Column_index";
            this.Column_index.ReadOnly = true;
            this.Column_index.Width = 50;
            // 
            // Column_axis
            // 
            this.Column_axis.HeaderText = "轴名称";
            this.Column_axis.Name = "Column_axis";
            this.Column_axis.Width = 120;
            // 
            // Column_in
            // 
            this.Column_in.HeaderText = "输入IO名称";
            this.Column_in.Name = "Column_in";
            this.Column_in.Width = 120;
            // 
            // Column_out
            // 
            this.Column_out.HeaderText = "输出IO名称";
            this.Column_out.Name = "Column_out";
            this.Column_out.Width = 120;
            // 
            // button_ok
            // 
            this.button_ok.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.button_ok.Location = new System.Drawing.Point(306, 380);
            this.button_ok.Name = "button_ok";
            this.button_ok.Size = new System.Drawing.Size(80, 25);
            this.button_ok.TabIndex = 1;
            this.button_ok.Text = "确定";
            this.button_ok.UseVisualStyleBackColor = true;
            this.button_ok.Click += new System.EventHandler(this.button_ok_Click);
            // 
            // button_cancel
            // 
            this.button_cancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.button_cancel.Location = new System.Drawing.Point(392, 380);
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Size = new System.Drawing.Size(80, 25);
            this.button_cancel.TabIndex = 2;
            this.button_cancel.Text = "取消";
            this.button_cancel.UseVisualStyleBackColor = true;
            this.button_cancel.Click += new System.EventHandler(this.button_cancel_Click);
            // 
            // SetForm
            // 
            this.CancelButton = this.button_cancel;
            this.ClientSize = new System.Drawing.Size(484, 415);
            this.Controls.Add(this.button_cancel);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.tabControl1);
            this.MinimizeBox = false;
            this.Name = "SetForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "系统设置";
            this.Load += new System.EventHandler(this.SetForm_Load);
            this.tabControl1.ResumeLayout(false);
            this.tabPage_color.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_colors)).EndInit();
            this.tabPage_other.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pathx)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pathy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_pathz)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_outputsize)).EndInit();
            this.tabPage_name.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_names)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage_color;
        private System.Windows.Forms.DataGridView dataGridView_colors;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column_item;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column_color;
        private System.Windows.Forms.TabPage tabPage_other;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.NumericUpDown numericUpDown_pathx;
        private System.Windows.Forms.NumericUpDown numericUpDown_pathy;
        private System.Windows.Forms.NumericUpDown numericUpDown_pathz;
        private System.Windows.Forms.NumericUpDown numericUpDown_outputsize;
        private System.Windows.Forms.TabPage tabPage_name;
        private System.Windows.Forms.DataGridView dataGridView_names;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column_index;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column_axis;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column_in;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column_out;
        private System.Windows.Forms.Button button_ok;
        private System.Windows.Forms.Button button_cancel;
    }
}
