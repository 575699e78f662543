namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    partial class SlavePDOEditForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SlavePDOEditForm));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.hexEditTextBox_index = new Evmenex.DMCMotion.EtherCAT.Controls.HexEditTextBox();
            this.textBox_name = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.checkBox_virtual = new System.Windows.Forms.CheckBox();
            this.checkBox_fixed = new System.Windows.Forms.CheckBox();
            this.checkBox_mandtory = new System.Windows.Forms.CheckBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.radioButton_rx = new System.Windows.Forms.RadioButton();
            this.radioButton_tx = new System.Windows.Forms.RadioButton();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.listView_entries = new System.Windows.Forms.ListView();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.button_movedown = new System.Windows.Forms.Button();
            this.button_edit = new System.Windows.Forms.Button();
            this.button_del = new System.Windows.Forms.Button();
            this.button_moveup = new System.Windows.Forms.Button();
            this.button_add = new System.Windows.Forms.Button();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.listView_excluded = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.button_ok = new System.Windows.Forms.Button();
            this.button_cancel = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.hexEditTextBox_index);
            this.groupBox1.Controls.Add(this.textBox_name);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // hexEditTextBox_index
            // 
            resources.ApplyResources(this.hexEditTextBox_index, "hexEditTextBox_index");
            this.hexEditTextBox_index.HexMode = false;
            this.hexEditTextBox_index.MaxValue = ((ulong)(65535ul));
            this.hexEditTextBox_index.MinValue = ((ulong)(0ul));
            this.hexEditTextBox_index.Name = "hexEditTextBox_index";
            this.hexEditTextBox_index.Value = ((ulong)(0ul));
            // 
            // textBox_name
            // 
            resources.ApplyResources(this.textBox_name, "textBox_name");
            this.textBox_name.Name = "textBox_name";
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
            this.groupBox2.Controls.Add(this.checkBox_virtual);
            this.groupBox2.Controls.Add(this.checkBox_fixed);
            this.groupBox2.Controls.Add(this.checkBox_mandtory);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // checkBox_virtual
            // 
            resources.ApplyResources(this.checkBox_virtual, "checkBox_virtual");
            this.checkBox_virtual.Name = "checkBox_virtual";
            this.checkBox_virtual.UseVisualStyleBackColor = true;
            // 
            // checkBox_fixed
            // 
            resources.ApplyResources(this.checkBox_fixed, "checkBox_fixed");
            this.checkBox_fixed.Name = "checkBox_fixed";
            this.checkBox_fixed.UseVisualStyleBackColor = true;
            // 
            // checkBox_mandtory
            // 
            resources.ApplyResources(this.checkBox_mandtory, "checkBox_mandtory");
            this.checkBox_mandtory.Name = "checkBox_mandtory";
            this.checkBox_mandtory.UseVisualStyleBackColor = true;
            // 
            // groupBox3
            // 
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Controls.Add(this.radioButton_rx);
            this.groupBox3.Controls.Add(this.radioButton_tx);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // radioButton_rx
            // 
            resources.ApplyResources(this.radioButton_rx, "radioButton_rx");
            this.radioButton_rx.Name = "radioButton_rx";
            this.radioButton_rx.TabStop = true;
            this.radioButton_rx.UseVisualStyleBackColor = true;
            this.radioButton_rx.CheckedChanged += new System.EventHandler(this.radioButton_rx_CheckedChanged);
            // 
            // radioButton_tx
            // 
            resources.ApplyResources(this.radioButton_tx, "radioButton_tx");
            this.radioButton_tx.Name = "radioButton_tx";
            this.radioButton_tx.TabStop = true;
            this.radioButton_tx.UseVisualStyleBackColor = true;
            this.radioButton_tx.CheckedChanged += new System.EventHandler(this.radioButton_tx_CheckedChanged);
            // 
            // groupBox4
            // 
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Controls.Add(this.listView_entries);
            this.groupBox4.Controls.Add(this.button_movedown);
            this.groupBox4.Controls.Add(this.button_edit);
            this.groupBox4.Controls.Add(this.button_del);
            this.groupBox4.Controls.Add(this.button_moveup);
            this.groupBox4.Controls.Add(this.button_add);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // listView_entries
            // 
            resources.ApplyResources(this.listView_entries, "listView_entries");
            this.listView_entries.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5});
            this.listView_entries.FullRowSelect = true;
            this.listView_entries.GridLines = true;
            this.listView_entries.HideSelection = false;
            this.listView_entries.Name = "listView_entries";
            this.listView_entries.UseCompatibleStateImageBehavior = false;
            this.listView_entries.View = System.Windows.Forms.View.Details;
            this.listView_entries.SelectedIndexChanged += new System.EventHandler(this.listView_entries_SelectedIndexChanged);
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // button_movedown
            // 
            resources.ApplyResources(this.button_movedown, "button_movedown");
            this.button_movedown.Name = "button_movedown";
            this.button_movedown.UseVisualStyleBackColor = true;
            this.button_movedown.Click += new System.EventHandler(this.button_movedown_Click);
            // 
            // button_edit
            // 
            resources.ApplyResources(this.button_edit, "button_edit");
            this.button_edit.Name = "button_edit";
            this.button_edit.UseVisualStyleBackColor = true;
            this.button_edit.Click += new System.EventHandler(this.button_edit_Click);
            // 
            // button_del
            // 
            resources.ApplyResources(this.button_del, "button_del");
            this.button_del.Name = "button_del";
            this.button_del.UseVisualStyleBackColor = true;
            this.button_del.Click += new System.EventHandler(this.button_del_Click);
            // 
            // button_moveup
            // 
            resources.ApplyResources(this.button_moveup, "button_moveup");
            this.button_moveup.Name = "button_moveup";
            this.button_moveup.UseVisualStyleBackColor = true;
            this.button_moveup.Click += new System.EventHandler(this.button_moveup_Click);
            // 
            // button_add
            // 
            resources.ApplyResources(this.button_add, "button_add");
            this.button_add.Name = "button_add";
            this.button_add.UseVisualStyleBackColor = true;
            this.button_add.Click += new System.EventHandler(this.button_add_Click);
            // 
            // groupBox5
            // 
            resources.ApplyResources(this.groupBox5, "groupBox5");
            this.groupBox5.Controls.Add(this.listView_excluded);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.TabStop = false;
            // 
            // listView_excluded
            // 
            resources.ApplyResources(this.listView_excluded, "listView_excluded");
            this.listView_excluded.CheckBoxes = true;
            this.listView_excluded.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1});
            this.listView_excluded.FullRowSelect = true;
            this.listView_excluded.GridLines = true;
            this.listView_excluded.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.listView_excluded.HideSelection = false;
            this.listView_excluded.Name = "listView_excluded";
            this.listView_excluded.UseCompatibleStateImageBehavior = false;
            this.listView_excluded.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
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
            // SlavePDOEditForm
            // 
            this.AcceptButton = this.button_ok;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button_cancel;
            this.Controls.Add(this.groupBox5);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.button_cancel);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "SlavePDOEditForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.SlavePDOEditForm_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox5.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.GroupBox groupBox5;
        private System.Windows.Forms.Button button_movedown;
        private System.Windows.Forms.Button button_moveup;
        private System.Windows.Forms.Button button_edit;
        private System.Windows.Forms.Button button_del;
        private System.Windows.Forms.Button button_add;
        private System.Windows.Forms.Button button_ok;
        private System.Windows.Forms.Button button_cancel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox textBox_name;
        private System.Windows.Forms.Label label2;
        private Evmenex.DMCMotion.EtherCAT.Controls.HexEditTextBox hexEditTextBox_index;
        private System.Windows.Forms.CheckBox checkBox_virtual;
        private System.Windows.Forms.CheckBox checkBox_fixed;
        private System.Windows.Forms.CheckBox checkBox_mandtory;
        private System.Windows.Forms.RadioButton radioButton_tx;
        private System.Windows.Forms.RadioButton radioButton_rx;
        private System.Windows.Forms.ListView listView_entries;
        private System.Windows.Forms.ListView listView_excluded;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader columnHeader5;
    }
}
