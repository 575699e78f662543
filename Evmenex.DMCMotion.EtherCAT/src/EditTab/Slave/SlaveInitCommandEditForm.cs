/*
 * Dialog that adds a CoE init command to a slave or edits an existing one: its transitions, object
 * index and sub-index, value and comment. The constructor fills the transition list in the fixed
 * order of _Transitions, then loads the existing command or, for a new one, checks the second
 * transition. Selecting a sub-entry in the object list copies its index and sub-index into the
 * fields. OK requires at least one transition, converts the value text to bytes, writes all fields
 * into the command and appends it to the slave's CoE data only when it is new; an existing command
 * is changed in place.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EcCore;
using Evmenex.DMCMotion.EtherCAT.Controls;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// CoE启动参数编辑: transitions, object (index:sub-index), value and comment.
    /// </summary>
    public class SlaveInitCommandEditForm : Form
    {
        /// <summary>
        /// This order fixes the checkbox positions: the constructor checks item i against
        /// _Transitions[i], and the default for a new command checks item 1, which is PS.
        /// </summary>
        private static readonly EcSlaveCfgInitCmd.ETransition[] _Transitions = new EcSlaveCfgInitCmd.ETransition[]
        {
            EcSlaveCfgInitCmd.ETransition.IP,
            EcSlaveCfgInitCmd.ETransition.PS,
            EcSlaveCfgInitCmd.ETransition.SO,
            EcSlaveCfgInitCmd.ETransition.SP,
            EcSlaveCfgInitCmd.ETransition.OS,
            EcSlaveCfgInitCmd.ETransition.OP,
            EcSlaveCfgInitCmd.ETransition.PI,
            EcSlaveCfgInitCmd.ETransition.SI,
            EcSlaveCfgInitCmd.ETransition.OI
        };

        private CheckedListBox checkedListBox_transition;
        private ODGroupListView odGroupListView1;
        private Label label1;
        private HexEditTextBox hexEditTextBox_index;
        private Label label2;
        private NumericUpDown numericUpDown_subindex;
        private Label label3;
        private TextBox textBox_value;
        private Label label4;
        private TextBox textBox_comment;
        private Button button_ok;
        private Button button_cancel;

        private EcSlave _Slave = null;
        /// <summary>
        /// Null while adding a new command; set when editing.
        /// </summary>
        private EcSlaveCfgCoe.InitCmd _Cmd = null;

        public SlaveInitCommandEditForm(EcSlave slave)
            : this(slave, null)
        {
        }

        public SlaveInitCommandEditForm(EcSlave slave, EcSlaveCfgCoe.InitCmd cmd)
        {
            InitializeComponent();
            _Slave = slave;
            _Cmd = cmd;

            foreach (EcSlaveCfgInitCmd.ETransition t in _Transitions)
            {
                // The enum values themselves are the list items, so button_ok can cast each
                // checked item straight back to ETransition.
                checkedListBox_transition.Items.Add(t);
            }
            odGroupListView1.Slave = slave;
            hexEditTextBox_index.HexMode = true;
            hexEditTextBox_index.MaxValue = 0xFFFF;

            if (_Cmd != null)
            {
                this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_1", "编辑启动参数");
                for (int i = 0; i < _Transitions.Length; i++)
                {
                    // A box is checked when the command's transition list contains that
                    // transition.
                    checkedListBox_transition.SetItemChecked(i, _Cmd.Transition.Contains(_Transitions[i]));
                }
                hexEditTextBox_index.Value = _Cmd.Index;
                numericUpDown_subindex.Value = _Cmd.SubIndex;
                // Uses the same value formatting as the commands tab.
                textBox_value.Text = SlaveInitCommandsTabControl.GetCoeInitCmdValueString(_Slave, _Cmd);
                textBox_comment.Text = _Cmd.Comment;
                // This runs before the SelectionChanged handler is attached, so selecting the
                // object here does not overwrite the loaded index, sub-index or comment.
                odGroupListView1.Select(_Cmd.Index, _Cmd.SubIndex);
            }
            else
            {
                // Parameters are usually written on the way from Pre-Op to Safe-Op.
                checkedListBox_transition.SetItemChecked(1, true);
                // A new command starts at index 0.
                hexEditTextBox_index.Value = 0;
            }
            // Attached last so that no selection made during setup copies values into the fields.
            odGroupListView1.SelectionChanged += new EventHandler(odGroupListView1_SelectionChanged);
        }

        private void odGroupListView1_SelectionChanged(object sender, EventArgs e)
        {
            EcSlaveCfgCoe.OdSubEntry sub = odGroupListView1.GetSelectedOdSubEntity();
            // With no sub-entry selected the fields keep their values.
            if (sub == null)
            {
                return;
            }

            hexEditTextBox_index.Value = sub.Parent.Index;
            numericUpDown_subindex.Value = sub.SubIndex;
            // The object's name fills the comment only while it is empty, so a typed comment is
            // kept.
            if (string.IsNullOrEmpty(textBox_comment.Text))
            {
                textBox_comment.Text = sub.Name;
            }
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            List<EcSlaveCfgInitCmd.ETransition> transitions = new List<EcSlaveCfgInitCmd.ETransition>();
            foreach (object item in checkedListBox_transition.CheckedItems)
            {
                transitions.Add((EcSlaveCfgInitCmd.ETransition)item);
            }
            // A command with no transition is rejected and the dialog stays open.
            if (transitions.Count <= 0)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_2", "请选择状态转换!"));
                return;
            }

            // When editing, the fields are written into the existing command object itself.
            EcSlaveCfgCoe.InitCmd cmd = _Cmd ?? new EcSlaveCfgCoe.InitCmd();
            // Index and sub-index are set before the lookup below, which receives cmd.
            cmd.Index = (uint)hexEditTextBox_index.Value;
            cmd.SubIndex = decimal.ToUInt32(numericUpDown_subindex.Value);
            byte[] data;
            try
            {
                // A known object converts the value by its type, anything else is taken as bytes.
                EcSlaveCfgCoe.OdSubEntry sub = SlaveInitCommandsTabControl.GetOdSubEntity(_Slave, cmd);
                data = sub != null ? sub.StringToByteArray(textBox_value.Text) : EcTypeConverter.ConvertStringToByteArray(textBox_value.Text);
            }
            catch (Exception)
            {
                // When editing, the existing command already holds the new index and sub-index
                // here, while its data, transitions and comment are unchanged.
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_3", "数值格式错误!"));
                return;
            }

            cmd.Data = data;
            cmd.Transition = transitions;
            cmd.Comment = textBox_comment.Text;
            // Only a new command is appended; an edited one is already in the slave's list.
            if (_Cmd == null)
            {
                _Slave.CoeData.AddInitCmd(cmd);
            }

            // The caller reads DialogResult to know whether anything was saved.
            DialogResult = DialogResult.OK;
            Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// The sub-index box allows 0 to 255 and the index box is set to hex mode with a 0xFFFF
        /// maximum in the constructor.
        /// </summary>
        private void InitializeComponent()
        {
            this.checkedListBox_transition = new CheckedListBox();
            this.odGroupListView1 = new ODGroupListView();
            this.label1 = new Label();
            this.hexEditTextBox_index = new HexEditTextBox();
            this.label2 = new Label();
            this.numericUpDown_subindex = new NumericUpDown();
            this.label3 = new Label();
            this.textBox_value = new TextBox();
            this.label4 = new Label();
            this.textBox_comment = new TextBox();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            ((System.ComponentModel.ISupportInitialize)(this.odGroupListView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_subindex)).BeginInit();
            this.SuspendLayout();
            this.checkedListBox_transition.Location = new Point(12, 12);
            this.checkedListBox_transition.Size = new Size(80, 220);
            this.checkedListBox_transition.CheckOnClick = true;
            this.checkedListBox_transition.Name = "checkedListBox_transition";
            this.odGroupListView1.Location = new Point(100, 12);
            this.odGroupListView1.Size = new Size(472, 220);
            this.odGroupListView1.Name = "odGroupListView1";
            this.odGroupListView1.Columns.AddRange(new DataGridViewColumn[] {
                new GroupListViewColumn { DataPropertyName = "Index", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_4", "索引"), Width = 140 },
                new GroupListViewTextColumn { DataPropertyName = "Name", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_5", "名称"), Width = 160 },
                new GroupListViewTextColumn { DataPropertyName = "Type", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_6", "类型"), Width = 70 },
                new GroupListViewTextColumn { DataPropertyName = "Value", HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_7", "值"), Width = 80 } });
            this.label1.Location = new Point(12, 245);
            this.label1.Size = new Size(70, 20);
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_8", "索引:");
            this.hexEditTextBox_index.Location = new Point(88, 242);
            this.hexEditTextBox_index.Size = new Size(100, 21);
            this.hexEditTextBox_index.Name = "hexEditTextBox_index";
            this.label2.Location = new Point(300, 245);
            this.label2.Size = new Size(70, 20);
            this.label2.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_9", "子索引:");
            this.numericUpDown_subindex.Location = new Point(376, 242);
            this.numericUpDown_subindex.Size = new Size(80, 21);
            this.numericUpDown_subindex.Maximum = 255;
            this.numericUpDown_subindex.Name = "numericUpDown_subindex";
            this.label3.Location = new Point(12, 275);
            this.label3.Size = new Size(70, 20);
            this.label3.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_10", "值:");
            this.textBox_value.Location = new Point(88, 272);
            this.textBox_value.Size = new Size(200, 21);
            this.textBox_value.Name = "textBox_value";
            this.label4.Location = new Point(12, 305);
            this.label4.Size = new Size(70, 20);
            this.label4.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_11", "注释:");
            this.textBox_comment.Location = new Point(88, 302);
            this.textBox_comment.Size = new Size(484, 21);
            this.textBox_comment.Name = "textBox_comment";
            this.button_ok.Location = new Point(416, 336);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_12", "确定");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(497, 336);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_13", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.ClientSize = new Size(584, 373);
            this.Controls.AddRange(new Control[] { this.checkedListBox_transition, this.odGroupListView1, this.label1, this.hexEditTextBox_index, this.label2, this.numericUpDown_subindex, this.label3, this.textBox_value, this.label4, this.textBox_comment, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandEditForm_14", "添加启动参数");
            ((System.ComponentModel.ISupportInitialize)(this.odGroupListView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_subindex)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
