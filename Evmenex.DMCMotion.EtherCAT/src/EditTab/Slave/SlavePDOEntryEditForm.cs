/*
 * Dialog that adds a mapping entry to a PDO or edits an existing one. The object list is filtered
 * to receive or transmit objects by the rx flag. Picking a sub-entry fills in its name, index,
 * sub-index, bit length and data type. OK rejects a zero bit length, writes the fields and appends
 * the entry to _Pdo.PdoEntries only when it is new. An entry with index 0 is stored as a gap with
 * sub-index 0, an empty name and a null data type, keeping only its bit length and comment.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using EcCore;
using Evmenex.DMCMotion.EtherCAT.Controls;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// PDO映射项编辑: pick a mappable object or type index, sub-index and bit length; index 0
    /// makes a gap.
    /// </summary>
    public class SlavePDOEntryEditForm : Form
    {
        private ODGroupListView odGroupListView1;
        private Label label1;
        private TextBox textBox_name;
        private Label label2;
        private HexEditTextBox hexEditTextBox_index;
        private Label label3;
        private NumericUpDown numericUpDown_subindex;
        private Label label4;
        private NumericUpDown numericUpDown_bitlen;
        private Label label5;
        private TextBox textBox_datatype;
        private Label label6;
        private TextBox textBox_comment;
        private Button button_ok;
        private Button button_cancel;

        private EcSlave _Slave = null;
        private EcSlaveCfgPdo.Pdo _Pdo = null;
        private EcSlaveCfgPdo.PdoEntry _Entry = null;
        private bool _IsRx = false;

        public SlavePDOEntryEditForm(EcSlave slave, EcSlaveCfgPdo.Pdo pdo, bool rx)
            : this(slave, pdo, null, rx)
        {
        }

        public SlavePDOEntryEditForm(EcSlave slave, EcSlaveCfgPdo.Pdo pdo, EcSlaveCfgPdo.PdoEntry entry, bool rx)
        {
            InitializeComponent();
            _Slave = slave;
            _Pdo = pdo;
            _Entry = entry;
            _IsRx = rx;

            // The filter is set before the slave is assigned.
            odGroupListView1.Filter = rx ? ODGroupListView.OdFilter.Rx : ODGroupListView.OdFilter.Tx;
            odGroupListView1.Slave = slave;
            hexEditTextBox_index.HexMode = true;
            hexEditTextBox_index.MaxValue = 0xFFFF;

            if (_Entry != null)
            {
                this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_1", "编辑PDO映射项");
                textBox_name.Text = _Entry.Name;
                hexEditTextBox_index.Value = _Entry.Index;
                numericUpDown_subindex.Value = _Entry.Subindex;
                numericUpDown_bitlen.Value = _Entry.BitLen;
                textBox_datatype.Text = _Entry.Datatype;
                textBox_comment.Text = _Entry.Comment;
                // This runs before the SelectionChanged handler is attached, so the loaded values
                // are not overwritten by this selection.
                odGroupListView1.Select(_Entry.Index, _Entry.Subindex);
            }
            else
            {
                // Together with the bit length of 8 set in the layout, pressing OK without changes
                // adds an 8-bit gap.
                hexEditTextBox_index.Value = 0;
            }
            odGroupListView1.SelectionChanged += new EventHandler(odGroupListView1_SelectionChanged);
        }

        private void odGroupListView1_SelectionChanged(object sender, EventArgs e)
        {
            EcSlaveCfgCoe.OdSubEntry sub = odGroupListView1.GetSelectedOdSubEntity();
            if (sub == null)
            {
                return;
            }

            textBox_name.Text = sub.Name;
            hexEditTextBox_index.Value = sub.Parent.Index;
            numericUpDown_subindex.Value = sub.SubIndex;
            // BitLen is used when nonzero; otherwise it is derived from the byte size, so BitLen 0
            // and ByteSize 4 give 32.
            numericUpDown_bitlen.Value = sub.BitLen > 0 ? sub.BitLen : (uint)(sub.ByteSize * 8);
            textBox_datatype.Text = sub.TypeAsString;
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            uint index = (uint)hexEditTextBox_index.Value;
            uint bitlen = decimal.ToUInt32(numericUpDown_bitlen.Value);
            // Bit length must be 1 to 65535, the upper limit coming from the box maximum.
            if (bitlen == 0)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_2", "位长度不能为0!"));
                return;
            }

            // When editing, the existing entry object is changed in place.
            EcSlaveCfgPdo.PdoEntry entry = _Entry ?? new EcSlaveCfgPdo.PdoEntry();
            entry.Index = index;
            // A gap always gets sub-index 0, whatever the box shows.
            entry.Subindex = index == 0 ? 0 : decimal.ToUInt32(numericUpDown_subindex.Value);
            entry.BitLen = bitlen;
            // A gap (index 0) carries no name or type.
            entry.Name = index == 0 ? "" : textBox_name.Text.Trim();
            entry.Datatype = index == 0 ? null : textBox_datatype.Text.Trim();
            entry.Comment = textBox_comment.Text;
            // Only a new entry is appended; an edited one is already in the PDO's list.
            if (_Entry == null)
            {
                _Pdo.PdoEntries.Add(entry);
            }

            DialogResult = DialogResult.OK;
            Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// The bit length box defaults to 8 with a maximum of 65535, and the sub-index box is
        /// limited to 0 to 255.
        /// </summary>
        private void InitializeComponent()
        {
            this.odGroupListView1 = new ODGroupListView();
            this.label1 = new Label();
            this.textBox_name = new TextBox();
            this.label2 = new Label();
            this.hexEditTextBox_index = new HexEditTextBox();
            this.label3 = new Label();
            this.numericUpDown_subindex = new NumericUpDown();
            this.label4 = new Label();
            this.numericUpDown_bitlen = new NumericUpDown();
            this.label5 = new Label();
            this.textBox_datatype = new TextBox();
            this.label6 = new Label();
            this.textBox_comment = new TextBox();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            ((System.ComponentModel.ISupportInitialize)(this.odGroupListView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_subindex)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_bitlen)).BeginInit();
            this.SuspendLayout();
            this.odGroupListView1.Location = new Point(12, 12);
            this.odGroupListView1.Size = new Size(560, 220);
            this.odGroupListView1.Name = "odGroupListView1";
            this.odGroupListView1.Columns.AddRange(new DataGridViewColumn[] {
                new GroupListViewColumn { DataPropertyName = "Index", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_3", "索引"), Width = 140 },
                new GroupListViewTextColumn { DataPropertyName = "Name", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_4", "名称"), Width = 200 },
                new GroupListViewTextColumn { DataPropertyName = "Flags", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_5", "标志"), Width = 80 },
                new GroupListViewTextColumn { DataPropertyName = "Type", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_6", "类型"), Width = 80 } });
            this.label1.Location = new Point(12, 245);
            this.label1.Size = new Size(70, 20);
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_7", "名称:");
            this.textBox_name.Location = new Point(88, 242);
            this.textBox_name.Size = new Size(200, 21);
            this.textBox_name.Name = "textBox_name";
            this.label2.Location = new Point(300, 245);
            this.label2.Size = new Size(70, 20);
            this.label2.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_8", "索引:");
            this.hexEditTextBox_index.Location = new Point(376, 242);
            this.hexEditTextBox_index.Size = new Size(100, 21);
            this.hexEditTextBox_index.Name = "hexEditTextBox_index";
            this.label3.Location = new Point(12, 275);
            this.label3.Size = new Size(70, 20);
            this.label3.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_9", "子索引:");
            this.numericUpDown_subindex.Location = new Point(88, 272);
            this.numericUpDown_subindex.Size = new Size(80, 21);
            this.numericUpDown_subindex.Maximum = 255;
            this.numericUpDown_subindex.Name = "numericUpDown_subindex";
            this.label4.Location = new Point(300, 275);
            this.label4.Size = new Size(70, 20);
            this.label4.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_10", "位长度:");
            this.numericUpDown_bitlen.Location = new Point(376, 272);
            this.numericUpDown_bitlen.Size = new Size(80, 21);
            this.numericUpDown_bitlen.Maximum = 65535;
            this.numericUpDown_bitlen.Value = 8;
            this.numericUpDown_bitlen.Name = "numericUpDown_bitlen";
            this.label5.Location = new Point(12, 305);
            this.label5.Size = new Size(70, 20);
            this.label5.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_11", "数据类型:");
            this.textBox_datatype.Location = new Point(88, 302);
            this.textBox_datatype.Size = new Size(200, 21);
            this.textBox_datatype.Name = "textBox_datatype";
            this.label6.Location = new Point(12, 335);
            this.label6.Size = new Size(70, 20);
            this.label6.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_12", "注释:");
            this.textBox_comment.Location = new Point(88, 332);
            this.textBox_comment.Size = new Size(484, 21);
            this.textBox_comment.Name = "textBox_comment";
            this.button_ok.Location = new Point(416, 366);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_13", "确定");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(497, 366);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_14", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.ClientSize = new Size(584, 403);
            this.Controls.AddRange(new Control[] { this.odGroupListView1, this.label1, this.textBox_name, this.label2, this.hexEditTextBox_index, this.label3, this.numericUpDown_subindex, this.label4, this.numericUpDown_bitlen, this.label5, this.textBox_datatype, this.label6, this.textBox_comment, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEntryEditForm_15", "添加PDO映射项");
            ((System.ComponentModel.ISupportInitialize)(this.odGroupListView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_subindex)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_bitlen)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
