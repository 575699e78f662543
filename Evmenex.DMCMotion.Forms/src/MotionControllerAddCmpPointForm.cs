/*
 * Dialog that adds or edits one compare point. The constructor records whether the card is a bus
 * card, builds the rows (compare action and parameter for other cards; output, state and cycle for
 * bus cards), then loads the values of the given item, or of a fresh CompareItem, clamped into the
 * controls' ranges. OK writes every field back into the item, creating it only if none was passed,
 * so an edit changes the caller's object in place. Cancel leaves the item as it was.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 添加/修改比较点
    /// </summary>
    public class MotionControllerAddCmpPointForm : Form
    {
        private MotionControllerBase _Motion = null;
        private CompareItem _Item = null;
        private bool _IsBus = false;

        private TableLayoutPanel table;
        private ComboBox comboBox_mode;
        private NumericUpDown numericUpDown_pos;
        private ComboBox comboBox_action;
        private NumericUpDown numericUpDown_param;
        private NumericUpDown numericUpDown_io;
        private ComboBox comboBox_state;
        private NumericUpDown numericUpDown_cycle;
        private Button button_ok;
        private Button button_cancel;

        /// <summary>
        /// 初始化
        /// </summary>
        /// <param name="motion">运动控制卡</param>
        /// <param name="item">要修改的比较点，null 表示新建</param>
        public MotionControllerAddCmpPointForm(MotionControllerBase motion, CompareItem item)
        {
            _Motion = motion;
            _Item = item;
            // Bus cards compare onto a digital output; the others use a compare action.
            _IsBus = motion != null && (motion.RTEXFeature.Enabled || motion.EtherCATFeature.Enabled);
            // Must come after _Motion and _IsBus are set, because the action list is filtered by
            // the card and the rows follow _IsBus.
            InitializeComponent();

            // For a new point the defaults come from a temporary object, and _Item stays null
            // until OK is pressed.
            CompareItem src = item ?? new CompareItem();
            // Only element 0 of CmpMode and CmpPos is edited; true maps to index 0, "大于等于".
            comboBox_mode.SelectedIndex = src.CmpMode[0] ? 0 : 1;
            // Clamped because NumericUpDown.Value throws ArgumentOutOfRangeException for a value
            // outside Minimum to Maximum.
            numericUpDown_pos.Value = Math.Max(numericUpDown_pos.Minimum, Math.Min(numericUpDown_pos.Maximum, (decimal)src.CmpPos[0]));
            numericUpDown_io.Value = Math.Max(0, Math.Min(numericUpDown_io.Maximum, src.IO));
            comboBox_state.SelectedIndex = src.State ? 1 : 0;
            numericUpDown_cycle.Value = Math.Max(0, Math.Min(numericUpDown_cycle.Maximum, src.Cycle));
            numericUpDown_param.Value = Math.Max(0, Math.Min(numericUpDown_param.Maximum, src.CmpActParam));
            // If the stored action is not in the list, SelectedIndex stays -1 and the first listed
            // action is chosen instead.
            comboBox_action.SelectedItem = src.CmpAct;
            if (comboBox_action.SelectedIndex < 0 && comboBox_action.Items.Count > 0)
                comboBox_action.SelectedIndex = 0;
        }

        /// <summary>
        /// 编辑结果；修改时为传入的同一对象
        /// </summary>
        public CompareItem Item
        {
            get { return _Item; }
        }

        /// <summary>
        /// Example: S(6, "比较方向") looks up the key
        /// "Evmenex.DMCMotion.Forms.MotionControllerAddCmpPointForm_6".
        /// </summary>
        private static string S(int n, string text)
        {
            return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionControllerAddCmpPointForm_" + n, text);
        }

        private void InitializeComponent()
        {
            this.table = new TableLayoutPanel();
            this.comboBox_mode = new ComboBox();
            this.comboBox_mode.Name = "comboBox_mode";
            this.numericUpDown_pos = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_pos.Name = "numericUpDown_pos";
            this.comboBox_action = new ComboBox();
            this.comboBox_action.Name = "comboBox_action";
            this.numericUpDown_param = MotionFormUtil.NewNumeric(0, 0);
            this.numericUpDown_param.Name = "numericUpDown_param";
            this.numericUpDown_io = MotionFormUtil.NewNumeric(0, 0);
            this.numericUpDown_io.Name = "numericUpDown_io";
            this.comboBox_state = new ComboBox();
            this.comboBox_state.Name = "comboBox_state";
            this.numericUpDown_cycle = MotionFormUtil.NewNumeric(0, 0);
            this.numericUpDown_cycle.Name = "numericUpDown_cycle";
            this.button_ok = new Button();
            this.button_ok.Name = "button_ok";
            this.button_cancel = new Button();
            this.button_cancel.Name = "button_cancel";
            this.SuspendLayout();

            this.table.ColumnCount = 2;
            this.table.AutoSize = true;
            this.table.Location = new Point(8, 8);

            this.comboBox_mode.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_mode.Width = 150;
            this.comboBox_mode.Items.Add(S(2, "大于等于"));
            this.comboBox_mode.Items.Add(S(3, "小于等于"));
            this.comboBox_state.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_state.Width = 150;
            this.comboBox_state.Items.Add(S(4, "导通"));
            this.comboBox_state.Items.Add(S(5, "断开"));
            this.comboBox_action.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_action.Width = 200;
            this.comboBox_action.FormattingEnabled = true;
            this.comboBox_action.Format += new ListControlConvertEventHandler(this.comboBox_action_Format);
            // The point actions the card supports; flags without a text are not point actions.
            foreach (CompareActions a in Enum.GetValues(typeof(CompareActions)))
            {
                if (a != CompareActions.None && _Motion != null && _Motion.CompareFeature.CompareActionsHas(a)
                    && !string.IsNullOrEmpty(MotionControllerBase.CompareActionToString(a)))
                {
                    this.comboBox_action.Items.Add(a);
                }
            }
            // A card that declares its compare actions under other names gets every point action.
            if (this.comboBox_action.Items.Count == 0)
            {
                foreach (CompareActions a in Enum.GetValues(typeof(CompareActions)))
                {
                    if (!string.IsNullOrEmpty(MotionControllerBase.CompareActionToString(a)))
                        this.comboBox_action.Items.Add(a);
                }
            }

            MotionFormUtil.AddRow(table, S(6, "比较方向"), comboBox_mode, true);
            MotionFormUtil.AddRow(table, S(7, "比较位置(unit)"), numericUpDown_pos, true);
            MotionFormUtil.AddRow(table, S(8, "比较动作"), comboBox_action, !_IsBus);
            MotionFormUtil.AddRow(table, S(9, "动作参数(轴号/输出口号)"), numericUpDown_param, !_IsBus);
            MotionFormUtil.AddRow(table, S(10, "输出口(DO)"), numericUpDown_io, _IsBus);
            MotionFormUtil.AddRow(table, S(11, "输出状态"), comboBox_state, _IsBus);
            MotionFormUtil.AddRow(table, S(12, "翻转周期数(0为不翻转)"), numericUpDown_cycle, _IsBus);

            this.button_ok.Text = S(13, "确定");
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Text = S(14, "取消");
            this.button_cancel.DialogResult = DialogResult.Cancel;
            FlowLayoutPanel buttons = new FlowLayoutPanel();
            buttons.AutoSize = true;
            buttons.Controls.Add(this.button_ok);
            buttons.Controls.Add(this.button_cancel);
            this.table.Controls.Add(new Label());
            this.table.Controls.Add(buttons);

            this.AcceptButton = this.button_ok;
            this.CancelButton = this.button_cancel;
            this.AutoSize = true;
            this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.Padding = new Padding(8);
            this.Controls.Add(this.table);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = S(1, "比较点");
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void comboBox_action_Format(object sender, ListControlConvertEventArgs e)
        {
            if (e.ListItem is CompareActions)
            {
                // Only the displayed text changes; the items stay CompareActions values, so OK can
                // cast SelectedItem straight back.
                e.Value = MotionControllerBase.CompareActionToString((CompareActions)e.ListItem);
            }
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // All fields are written, including those from rows hidden for this card type.
            if (_Item == null) _Item = new CompareItem();
            _Item.CmpMode[0] = comboBox_mode.SelectedIndex == 0;
            _Item.CmpPos[0] = decimal.ToDouble(numericUpDown_pos.Value);
            // SelectedItem is null only when the action list is empty, and then CmpAct keeps its
            // previous value.
            if (comboBox_action.SelectedItem != null)
                _Item.CmpAct = (CompareActions)comboBox_action.SelectedItem;
            // decimal.ToInt32 truncates toward zero.
            _Item.CmpActParam = decimal.ToInt32(numericUpDown_param.Value);
            _Item.IO = decimal.ToInt32(numericUpDown_io.Value);
            _Item.State = comboBox_state.SelectedIndex == 1;
            _Item.Cycle = decimal.ToInt32(numericUpDown_cycle.Value);

            this.DialogResult = DialogResult.OK;
            this.Close();
        }
    }
}
