namespace Evmenex.DMCMotion.EtherCAT
{
    partial class SlaveAddForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SlaveAddForm));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.checkBox_showhide = new System.Windows.Forms.CheckBox();
            this.comboBox_vendors = new System.Windows.Forms.ComboBox();
            this.textBox_search = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.comboBox_outputport = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.slaveGroupListView1 = new Evmenex.DMCMotion.EtherCAT.Controls.SlaveGroupListView();
            this.Column1 = new Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewColumn();
            this.Column2 = new Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn();
            this.Column3 = new Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn();
            this.button_ok = new System.Windows.Forms.Button();
            this.button_cancel = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.numericUpDown_num = new System.Windows.Forms.NumericUpDown();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.slaveGroupListView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_num)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.checkBox_showhide);
            this.groupBox1.Controls.Add(this.comboBox_vendors);
            this.groupBox1.Controls.Add(this.textBox_search);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // checkBox_showhide
            // 
            resources.ApplyResources(this.checkBox_showhide, "checkBox_showhide");
            this.checkBox_showhide.Name = "checkBox_showhide";
            this.checkBox_showhide.UseVisualStyleBackColor = true;
            this.checkBox_showhide.CheckedChanged += new System.EventHandler(this.checkBox_showhide_CheckedChanged);
            // 
            // comboBox_vendors
            // 
            resources.ApplyResources(this.comboBox_vendors, "comboBox_vendors");
            this.comboBox_vendors.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBox_vendors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_vendors.FormattingEnabled = true;
            this.comboBox_vendors.Name = "comboBox_vendors";
            this.comboBox_vendors.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.comboBox_vendors_DrawItem);
            this.comboBox_vendors.SelectedIndexChanged += new System.EventHandler(this.comboBox_vendors_SelectedIndexChanged);
            // 
            // textBox_search
            // 
            resources.ApplyResources(this.textBox_search, "textBox_search");
            this.textBox_search.Name = "textBox_search";
            this.textBox_search.TextChanged += new System.EventHandler(this.textBox_search_TextChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // groupBox2
            // 
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.comboBox_outputport);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // comboBox_outputport
            // 
            resources.ApplyResources(this.comboBox_outputport, "comboBox_outputport");
            this.comboBox_outputport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_outputport.FormattingEnabled = true;
            this.comboBox_outputport.Name = "comboBox_outputport";
            this.comboBox_outputport.SelectedIndexChanged += new System.EventHandler(this.comboBox_outputport_SelectedIndexChanged);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // groupBox3
            // 
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Controls.Add(this.slaveGroupListView1);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // slaveGroupListView1
            // 
            resources.ApplyResources(this.slaveGroupListView1, "slaveGroupListView1");
            this.slaveGroupListView1.AllowUserToAddRows = false;
            this.slaveGroupListView1.AllowUserToDeleteRows = false;
            this.slaveGroupListView1.AllowUserToResizeRows = false;
            this.slaveGroupListView1.BackgroundColor = System.Drawing.Color.White;
            this.slaveGroupListView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.slaveGroupListView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.slaveGroupListView1.ColumnHeadersVisible = false;
            this.slaveGroupListView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column1,
            this.Column2,
            this.Column3});
            this.slaveGroupListView1.MultiSelect = false;
            this.slaveGroupListView1.Name = "slaveGroupListView1";
            this.slaveGroupListView1.ReadOnly = true;
            this.slaveGroupListView1.RowHeadersVisible = false;
            this.slaveGroupListView1.RowTemplate.Height = 23;
            this.slaveGroupListView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // Column1
            // 
            this.Column1.DataPropertyName = "Name";
            resources.ApplyResources(this.Column1, "Column1");
            this.Column1.Name = "Column1";
            this.Column1.ReadOnly = true;
            // 
            // Column2
            // 
            this.Column2.DataPropertyName = "Description";
            resources.ApplyResources(this.Column2, "Column2");
            this.Column2.Name = "Column2";
            this.Column2.ReadOnly = true;
            // 
            // Column3
            // 
            this.Column3.DataPropertyName = "Version";
            resources.ApplyResources(this.Column3, "Column3");
            this.Column3.Name = "Column3";
            this.Column3.ReadOnly = true;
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
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // numericUpDown_num
            // 
            resources.ApplyResources(this.numericUpDown_num, "numericUpDown_num");
            this.numericUpDown_num.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDown_num.Name = "numericUpDown_num";
            this.numericUpDown_num.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            // 
            // SlaveAddForm
            // 
            this.AcceptButton = this.button_ok;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button_cancel;
            this.Controls.Add(this.numericUpDown_num);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.button_cancel);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "SlaveAddForm";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.SlaveAddForm_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.slaveGroupListView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_num)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TextBox textBox_search;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox comboBox_vendors;
        private System.Windows.Forms.CheckBox checkBox_showhide;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ComboBox comboBox_outputport;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Button button_ok;
        private System.Windows.Forms.Button button_cancel;
        private Evmenex.DMCMotion.EtherCAT.Controls.SlaveGroupListView slaveGroupListView1;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.NumericUpDown numericUpDown_num;
        private Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewColumn Column1;
        private Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn Column2;
        private Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn Column3;
    }
}
