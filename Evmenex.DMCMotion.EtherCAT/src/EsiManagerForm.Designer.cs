namespace Evmenex.DMCMotion.EtherCAT
{
    partial class EsiManagerForm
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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EsiManagerForm));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.button_close = new System.Windows.Forms.Button();
            this.button_export = new System.Windows.Forms.Button();
            this.button_del = new System.Windows.Forms.Button();
            this.button_addfolder = new System.Windows.Forms.Button();
            this.button_addfile = new System.Windows.Forms.Button();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.panel2 = new System.Windows.Forms.Panel();
            this.label4 = new System.Windows.Forms.Label();
            this.esiGroupListView1 = new Evmenex.DMCMotion.EtherCAT.Controls.EsiGroupListView();
            this.Column1 = new Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewColumn();
            this.Column2 = new Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn();
            this.Column3 = new Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.esiGroupListView1)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.button_close);
            this.panel1.Controls.Add(this.button_export);
            this.panel1.Controls.Add(this.button_del);
            this.panel1.Controls.Add(this.button_addfolder);
            this.panel1.Controls.Add(this.button_addfile);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Name = "panel1";
            // 
            // button_close
            // 
            resources.ApplyResources(this.button_close, "button_close");
            this.button_close.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button_close.Name = "button_close";
            this.button_close.UseVisualStyleBackColor = true;
            this.button_close.Click += new System.EventHandler(this.button_close_Click);
            // 
            // button_export
            // 
            resources.ApplyResources(this.button_export, "button_export");
            this.button_export.Name = "button_export";
            this.button_export.UseVisualStyleBackColor = true;
            this.button_export.Click += new System.EventHandler(this.button_export_Click);
            // 
            // button_del
            // 
            resources.ApplyResources(this.button_del, "button_del");
            this.button_del.Name = "button_del";
            this.button_del.UseVisualStyleBackColor = true;
            this.button_del.Click += new System.EventHandler(this.button_del_Click);
            // 
            // button_addfolder
            // 
            resources.ApplyResources(this.button_addfolder, "button_addfolder");
            this.button_addfolder.Name = "button_addfolder";
            this.button_addfolder.UseVisualStyleBackColor = true;
            this.button_addfolder.Click += new System.EventHandler(this.button_addfolder_Click);
            // 
            // button_addfile
            // 
            resources.ApplyResources(this.button_addfile, "button_addfile");
            this.button_addfile.Name = "button_addfile";
            this.button_addfile.UseVisualStyleBackColor = true;
            this.button_addfile.Click += new System.EventHandler(this.button_addfile_Click);
            // 
            // progressBar1
            // 
            resources.ApplyResources(this.progressBar1, "progressBar1");
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Controls.Add(this.label4);
            this.panel2.Controls.Add(this.progressBar1);
            this.panel2.Name = "panel2";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // esiGroupListView1
            // 
            resources.ApplyResources(this.esiGroupListView1, "esiGroupListView1");
            this.esiGroupListView1.AllowUserToAddRows = false;
            this.esiGroupListView1.AllowUserToDeleteRows = false;
            this.esiGroupListView1.AllowUserToResizeRows = false;
            this.esiGroupListView1.BackgroundColor = System.Drawing.Color.White;
            this.esiGroupListView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.esiGroupListView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.esiGroupListView1.ColumnHeadersVisible = false;
            this.esiGroupListView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column1,
            this.Column2,
            this.Column3});
            this.esiGroupListView1.MultiSelect = false;
            this.esiGroupListView1.Name = "esiGroupListView1";
            this.esiGroupListView1.ReadOnly = true;
            this.esiGroupListView1.RowHeadersVisible = false;
            this.esiGroupListView1.RowTemplate.Height = 23;
            this.esiGroupListView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.esiGroupListView1.SelectChanged += new System.EventHandler(this.esiGroupListView1_SelectChanged);
            // 
            // Column1
            // 
            this.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Column1.DataPropertyName = "Name";
            resources.ApplyResources(this.Column1, "Column1");
            this.Column1.Name = "Column1";
            this.Column1.ReadOnly = true;
            this.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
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
            // EsiManagerForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button_close;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.esiGroupListView1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "EsiManagerForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.EsiManagerForm_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.esiGroupListView1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Evmenex.DMCMotion.EtherCAT.Controls.EsiGroupListView esiGroupListView1;
        private Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewColumn Column1;
        private Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn Column2;
        private Evmenex.DMCMotion.EtherCAT.Controls.GroupListViewTextColumn Column3;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button button_addfolder;
        private System.Windows.Forms.Button button_addfile;
        private System.Windows.Forms.Button button_close;
        private System.Windows.Forms.Button button_export;
        private System.Windows.Forms.Button button_del;
        private System.Windows.Forms.ProgressBar progressBar1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label label4;
    }
}
