/*
 * Edits one continuous-interpolation step (a line or arc segment, a single-axis move, or an
 * action) in a dialog whose controls are built in code, one table row per field. The constructor
 * reads the axis count from the controller, builds the controls, copies the item (or a default
 * one) into them, and then sets which inputs are enabled for the chosen type. The type combo, the
 * action combo and the speed checkbox all re-run that enable logic when they change. On OK the
 * inputs are checked, written back into the same item object (or a new one), and the dialog closes
 * with DialogResult.OK; Cancel writes nothing.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 连续插补数据编辑：一段插补或一个动作
    /// </summary>
    public class MotionTestContinuousEditForm : Form
    {
        private MotionControllerBase _Motion = null;
        private MotionTestContinuousForm.ContinuousConfig.ContinuousItem _Item = null;
        /// <summary>
        /// Number of axis rows and move-axis choices. It is 0 when no controller is given, which
        /// leaves the axis grid empty.
        /// </summary>
        private int _AxisNum = 0;

        private TableLayoutPanel table;
        private ComboBox comboBox_type;
        private ComboBox comboBox_posmode;
        private DataGridView dataGridView_axis;
        private NumericUpDown numericUpDown_radius;
        private ComboBox comboBox_dir;
        private NumericUpDown numericUpDown_circle;
        private ComboBox comboBox_moveaxis;
        private NumericUpDown numericUpDown_movepos;
        private CheckBox checkBox_moveblock;
        private CheckBox checkBox_speed;
        private NumericUpDown numericUpDown_startspeed;
        private NumericUpDown numericUpDown_speed;
        private NumericUpDown numericUpDown_endspeed;
        private NumericUpDown numericUpDown_acc;
        private NumericUpDown numericUpDown_dec;
        private ComboBox comboBox_action;
        private NumericUpDown numericUpDown_delay;
        private NumericUpDown numericUpDown_inputio;
        private CheckBox checkBox_inputstate;
        private NumericUpDown numericUpDown_timeout;
        private NumericUpDown numericUpDown_outputio;
        private CheckBox checkBox_outputstate;
        private ComboBox comboBox_valuetype;
        private NumericUpDown numericUpDown_value;
        private NumericUpDown numericUpDown_reversetime;
        private Button button_ok;
        private Button button_cancel;

        // 各类型、动作对应的输入控件，用于启用/禁用
        private List<Control> _LineControls = new List<Control>();
        private List<Control> _MoveControls = new List<Control>();
        private List<Control> _ActionControls = new List<Control>();

        /// <summary>
        /// 初始化
        /// </summary>
        /// <param name="motion">运动控制卡</param>
        /// <param name="item">要修改的数据，null 表示新建</param>
        public MotionTestContinuousEditForm(MotionControllerBase motion, MotionTestContinuousForm.ContinuousConfig.ContinuousItem item)
        {
            _Motion = motion;
            _Item = item;
            // Must be set before InitializeComponent, because its loops fill the move-axis combo
            // and the axis grid from it.
            _AxisNum = motion != null ? motion.AxisFeature.AxisNum : 0;
            InitializeComponent();
            // A null item loads the defaults of a fresh ContinuousItem, but _Item stays null until
            // OK creates one.
            LoadItem(item ?? new MotionTestContinuousForm.ContinuousConfig.ContinuousItem());
            // Makes the enable state match every loaded value, whichever change events happened to
            // fire during LoadItem.
            RefreshEnabled();
        }

        /// <summary>
        /// 编辑结果；修改时为传入的同一对象
        /// </summary>
        public MotionTestContinuousForm.ContinuousConfig.ContinuousItem Item
        {
            // Stays null after Cancel when the form was opened for a new item.
            get { return _Item; }
        }

        #region 界面

        private NumericUpDown NewNumeric(int decimals)
        {
            // Integer fields (0 decimals) pass 0 as MotionFormUtil.NewNumeric's second argument,
            // and fractional fields pass -100000000.
            return MotionFormUtil.NewNumeric(decimals, decimals == 0 ? 0 : -100000000);
        }

        private ComboBox NewCombo()
        {
            ComboBox c = new ComboBox();
            c.DropDownStyle = ComboBoxStyle.DropDownList;
            c.Width = 175;
            return c;
        }

        /// <summary>
        /// Adds the labelled row and, when a group is given, registers the control so
        /// RefreshEnabled can switch the whole group at once.
        /// </summary>
        private void AddRow(string text, Control control, List<Control> group)
        {
            MotionFormUtil.AddRow(table, text, control, true);
            if (group != null) group.Add(control);
        }

        private static string S(int n, string text)
        {
            // Each text is fetched by a key made of the form's full name and n (e.g. ..._18 for
            // the type label), with the built-in text passed as the second argument.
            return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousEditForm_" + n, text);
        }

        /// <summary>
        /// The order of the AddRow calls sets the row order, and the group passed to each decides
        /// which enable rule in RefreshEnabled applies. The axis grid gets one row per axis, and
        /// the row index is the axis number. Its columns 0 to 3 hold select, name, end position and
        /// centre/mid position, and LoadItem and button_ok_Click index those columns directly. The
        /// OK button has no DialogResult, so its handler can reject input and keep the dialog open.
        /// </summary>
        private void InitializeComponent()
        {
            this.table = new TableLayoutPanel();
            this.comboBox_type = NewCombo();
            this.comboBox_type.Name = "comboBox_type";
            this.comboBox_posmode = NewCombo();
            this.comboBox_posmode.Name = "comboBox_posmode";
            this.dataGridView_axis = new DataGridView();
            this.dataGridView_axis.Name = "dataGridView_axis";
            this.numericUpDown_radius = NewNumeric(3);
            this.numericUpDown_radius.Name = "numericUpDown_radius";
            this.comboBox_dir = NewCombo();
            this.comboBox_dir.Name = "comboBox_dir";
            this.numericUpDown_circle = NewNumeric(0);
            this.numericUpDown_circle.Name = "numericUpDown_circle";
            this.comboBox_moveaxis = NewCombo();
            this.comboBox_moveaxis.Name = "comboBox_moveaxis";
            this.numericUpDown_movepos = NewNumeric(3);
            this.numericUpDown_movepos.Name = "numericUpDown_movepos";
            this.checkBox_moveblock = new CheckBox();
            this.checkBox_moveblock.Name = "checkBox_moveblock";
            this.checkBox_speed = new CheckBox();
            this.checkBox_speed.Name = "checkBox_speed";
            this.numericUpDown_startspeed = NewNumeric(3);
            this.numericUpDown_startspeed.Name = "numericUpDown_startspeed";
            this.numericUpDown_speed = NewNumeric(3);
            this.numericUpDown_speed.Name = "numericUpDown_speed";
            this.numericUpDown_endspeed = NewNumeric(3);
            this.numericUpDown_endspeed.Name = "numericUpDown_endspeed";
            this.numericUpDown_acc = NewNumeric(3);
            this.numericUpDown_acc.Name = "numericUpDown_acc";
            this.numericUpDown_dec = NewNumeric(3);
            this.numericUpDown_dec.Name = "numericUpDown_dec";
            this.comboBox_action = NewCombo();
            this.comboBox_action.Name = "comboBox_action";
            this.numericUpDown_delay = NewNumeric(3);
            this.numericUpDown_delay.Name = "numericUpDown_delay";
            this.numericUpDown_inputio = NewNumeric(0);
            this.numericUpDown_inputio.Name = "numericUpDown_inputio";
            this.checkBox_inputstate = new CheckBox();
            this.checkBox_inputstate.Name = "checkBox_inputstate";
            this.numericUpDown_timeout = NewNumeric(3);
            this.numericUpDown_timeout.Name = "numericUpDown_timeout";
            this.numericUpDown_outputio = NewNumeric(0);
            this.numericUpDown_outputio.Name = "numericUpDown_outputio";
            this.checkBox_outputstate = new CheckBox();
            this.checkBox_outputstate.Name = "checkBox_outputstate";
            this.comboBox_valuetype = NewCombo();
            this.comboBox_valuetype.Name = "comboBox_valuetype";
            this.numericUpDown_value = NewNumeric(3);
            this.numericUpDown_value.Name = "numericUpDown_value";
            this.numericUpDown_reversetime = NewNumeric(3);
            this.numericUpDown_reversetime.Name = "numericUpDown_reversetime";
            this.button_ok = new Button();
            this.button_ok.Name = "button_ok";
            this.button_cancel = new Button();
            this.button_cancel.Name = "button_cancel";
            this.SuspendLayout();

            this.table.ColumnCount = 2;
            this.table.AutoSize = true;
            this.table.Location = new Point(8, 8);

            // Only the kinds the run code turns into liner items are offered.
            LinerTypes[] types = new LinerTypes[] { LinerTypes.Line, LinerTypes.Arc, LinerTypes.ArcRadius, LinerTypes.Arc23Point, LinerTypes.Move, LinerTypes.Action };
            string[] typenames = new string[] { S(2, "直线插补"), S(3, "圆心终点圆弧"), S(4, "半径终点圆弧"), S(5, "三点圆弧"), S(6, "定位"), S(7, "动作") };
            for (int i = 0; i < types.Length; i++)
            {
                this.comboBox_type.Items.Add(new ComboItem(types[i], typenames[i]));
            }
            this.comboBox_type.SelectedIndexChanged += new EventHandler(this.comboBox_SelectedIndexChanged);
            this.comboBox_posmode.Items.Add(S(8, "相对定位"));
            this.comboBox_posmode.Items.Add(S(9, "绝对定位"));
            this.comboBox_dir.Items.Add(S(10, "顺时针"));
            this.comboBox_dir.Items.Add(S(11, "逆时针"));
            for (int i = 0; i < _AxisNum; i++)
            {
                this.comboBox_moveaxis.Items.Add(MotionContext.GetAxisName(i));
            }

            this.dataGridView_axis.AllowUserToAddRows = false;
            this.dataGridView_axis.AllowUserToDeleteRows = false;
            this.dataGridView_axis.RowHeadersVisible = false;
            this.dataGridView_axis.Size = new Size(395, 140);
            this.dataGridView_axis.Columns.Add(new DataGridViewCheckBoxColumn() { HeaderText = S(12, "选择"), Width = 50 });
            this.dataGridView_axis.Columns.Add(new DataGridViewTextBoxColumn() { HeaderText = S(13, "轴"), ReadOnly = true, Width = 80 });
            this.dataGridView_axis.Columns.Add(new DataGridViewTextBoxColumn() { HeaderText = S(14, "终点(unit)"), Width = 110 });
            this.dataGridView_axis.Columns.Add(new DataGridViewTextBoxColumn() { HeaderText = S(15, "圆心/中间点(unit)"), Width = 135 });
            for (int i = 0; i < _AxisNum; i++)
            {
                this.dataGridView_axis.Rows.Add(false, MotionContext.GetAxisName(i), 0d, 0d);
            }

            this.comboBox_valuetype.Items.Add(S(16, "距离"));
            this.comboBox_valuetype.Items.Add(S(17, "时间"));
            this.comboBox_action.SelectedIndexChanged += new EventHandler(this.comboBox_SelectedIndexChanged);
            LinerActions[] actions = new LinerActions[] { LinerActions.Delay, LinerActions.InputIO, LinerActions.OutputIO_Dynamic,
                LinerActions.OutputIO_DL, LinerActions.OutputIO_DN, LinerActions.OutputIO_DZ, LinerActions.PwmFreqOut,
                LinerActions.Pwm_DL, LinerActions.Pwm_DN, LinerActions.DaBind, LinerActions.ChangeSpeed };
            foreach (LinerActions a in actions)
            {
                this.comboBox_action.Items.Add(new ComboItem(a, MotionControllerBase.LinerActionToString(a)));
            }
            this.checkBox_speed.CheckedChanged += new EventHandler(this.comboBox_SelectedIndexChanged);

            AddRow(S(18, "类型"), comboBox_type, null);
            AddRow(S(19, "坐标模式"), comboBox_posmode, null);
            AddRow(S(20, "插补轴"), dataGridView_axis, _LineControls);
            AddRow(S(21, "半径(unit)"), numericUpDown_radius, _LineControls);
            AddRow(S(22, "圆弧方向"), comboBox_dir, _LineControls);
            AddRow(S(23, "圈数"), numericUpDown_circle, _LineControls);
            AddRow(S(24, "定位轴"), comboBox_moveaxis, _MoveControls);
            AddRow(S(25, "定位位置(unit)"), numericUpDown_movepos, _MoveControls);
            AddRow(S(26, "阻塞"), checkBox_moveblock, _MoveControls);
            AddRow(S(27, "单独设置速度"), checkBox_speed, null);
            AddRow(S(28, "起始速度(unit/s)"), numericUpDown_startspeed, null);
            AddRow(S(29, "插补速度(unit/s)"), numericUpDown_speed, null);
            AddRow(S(30, "结束速度(unit/s)"), numericUpDown_endspeed, null);
            AddRow(S(31, "加速时间(s)"), numericUpDown_acc, null);
            AddRow(S(32, "减速时间(s)"), numericUpDown_dec, null);
            AddRow(S(33, "动作"), comboBox_action, _ActionControls);
            AddRow(S(34, "时间(s)/比率(%)"), numericUpDown_delay, _ActionControls);
            AddRow(S(35, "输入IO"), numericUpDown_inputio, _ActionControls);
            AddRow(S(36, "输入高电平"), checkBox_inputstate, _ActionControls);
            AddRow(S(37, "超时时间(s)"), numericUpDown_timeout, _ActionControls);
            AddRow(S(38, "输出IO/PWM/DA通道"), numericUpDown_outputio, _ActionControls);
            AddRow(S(39, "输出高电平/打开"), checkBox_outputstate, _ActionControls);
            AddRow(S(40, "滞后/提前值类型"), comboBox_valuetype, _ActionControls);
            AddRow(S(41, "滞后/提前值"), numericUpDown_value, _ActionControls);
            AddRow(S(42, "翻转时间(s)"), numericUpDown_reversetime, _ActionControls);

            this.button_ok.Text = S(43, "确定");
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Text = S(44, "取消");
            this.button_cancel.DialogResult = DialogResult.Cancel;
            FlowLayoutPanel buttons = new FlowLayoutPanel();
            buttons.AutoSize = true;
            buttons.Controls.Add(this.button_ok);
            buttons.Controls.Add(this.button_cancel);
            this.table.Controls.Add(new Label());
            this.table.Controls.Add(buttons);

            this.AcceptButton = this.button_ok;
            this.CancelButton = this.button_cancel;
            this.AutoScroll = true;
            this.ClientSize = new Size(590, 700);
            this.Controls.Add(this.table);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = S(1, "连续插补数据");
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// 下拉项：枚举值与显示文本
        /// </summary>
        private class ComboItem
        {
            /// <summary>
            /// Boxed enum value (LinerTypes or LinerActions), read back by casting to the combo's
            /// enum type.
            /// </summary>
            public readonly object Value;
            private readonly string _Text;

            public ComboItem(object value, string text)
            {
                Value = value;
                _Text = text;
            }

            /// <summary>
            /// ComboBox shows an item by its ToString, so this supplies the display text.
            /// </summary>
            public override string ToString()
            {
                return _Text;
            }
        }

        /// <summary>
        /// Finds the item whose Value equals value; both are boxed enums, so Equals compares type
        /// and number. A value that is not offered falls back to the first item: Line for the type
        /// combo, Delay for actions.
        /// </summary>
        private static void Select(ComboBox combo, object value)
        {
            for (int i = 0; i < combo.Items.Count; i++)
            {
                if (((ComboItem)combo.Items[i]).Value.Equals(value))
                {
                    combo.SelectedIndex = i;
                    return;
                }
            }
            if (combo.Items.Count > 0) combo.SelectedIndex = 0;
        }

        private static decimal ToDecimal(NumericUpDown n, double v)
        {
            // Clamps into the control's Minimum..Maximum before assignment, because setting
            // NumericUpDown.Value outside that range throws. For example, -5 loads as 0 on a
            // control whose Minimum is 0.
            return Math.Max(n.Minimum, Math.Min(n.Maximum, (decimal)v));
        }

        private void comboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshEnabled();
        }

        /// <summary>
        /// 只启用当前类型用得到的输入项
        /// </summary>
        private void RefreshEnabled()
        {
            // An unselected type combo counts as Line, the same default that button_ok_Click uses.
            LinerTypes type = comboBox_type.SelectedItem != null ? (LinerTypes)((ComboItem)comboBox_type.SelectedItem).Value : LinerTypes.Line;
            bool isaction = type == LinerTypes.Action;
            // The group rules run first, and the radius, direction and circle lines below then
            // narrow the line group. Moving those lines above these loops would let the loops
            // re-enable them.
            foreach (Control c in _LineControls) c.Enabled = !isaction && type != LinerTypes.Move;
            foreach (Control c in _MoveControls) c.Enabled = type == LinerTypes.Move;
            // All action inputs are enabled together for whichever action is chosen.
            foreach (Control c in _ActionControls) c.Enabled = isaction;
            comboBox_posmode.Enabled = !isaction;
            // Trace: Line keeps only the axis grid; Arc enables direction and circle; ArcRadius
            // adds radius; Arc23Point enables circle but not direction.
            numericUpDown_radius.Enabled = type == LinerTypes.ArcRadius;
            comboBox_dir.Enabled = type == LinerTypes.Arc || type == LinerTypes.ArcRadius;
            numericUpDown_circle.Enabled = type == LinerTypes.Arc || type == LinerTypes.ArcRadius || type == LinerTypes.Arc23Point;
            checkBox_speed.Enabled = !isaction;
            // The speed fields follow the checkbox only for non-action types; for an action they
            // stay off whatever the checkbox holds.
            bool speed = !isaction && checkBox_speed.Checked;
            numericUpDown_startspeed.Enabled = speed;
            numericUpDown_speed.Enabled = speed;
            numericUpDown_endspeed.Enabled = speed;
            numericUpDown_acc.Enabled = speed;
            numericUpDown_dec.Enabled = speed;
        }

        #endregion

        #region 数据

        /// <summary>
        /// Copies every field into its control regardless of type, so switching the type in the
        /// dialog shows the item's stored values for that type too. Entry k of AxisList fills the
        /// grid row of that axis number, with EndPos[k] and MidPos[k] in columns 2 and 3. Axis
        /// numbers outside 0.._AxisNum-1 are skipped, and shorter position lists leave the cells at
        /// 0.
        /// </summary>
        private void LoadItem(MotionTestContinuousForm.ContinuousConfig.ContinuousItem item)
        {
            Select(comboBox_type, item.Type);
            comboBox_posmode.SelectedIndex = item.IsAbs ? 1 : 0;
            for (int k = 0; k < item.AxisList.Count; k++)
            {
                int axis = item.AxisList[k];
                if (axis < 0 || axis >= _AxisNum) continue;
                DataGridViewRow row = dataGridView_axis.Rows[axis];
                row.Cells[0].Value = true;
                if (k < item.EndPos.Count) row.Cells[2].Value = item.EndPos[k];
                if (k < item.MidPos.Count) row.Cells[3].Value = item.MidPos[k];
            }
            numericUpDown_radius.Value = ToDecimal(numericUpDown_radius, item.Radius);
            comboBox_dir.SelectedIndex = item.CCW ? 1 : 0;
            numericUpDown_circle.Value = ToDecimal(numericUpDown_circle, item.Circle);
            // An out-of-range MoveAxisIndex leaves the combo unselected.
            if (item.MoveAxisIndex >= 0 && item.MoveAxisIndex < comboBox_moveaxis.Items.Count)
                comboBox_moveaxis.SelectedIndex = item.MoveAxisIndex;
            numericUpDown_movepos.Value = ToDecimal(numericUpDown_movepos, item.MovePos);
            checkBox_moveblock.Checked = item.MoveIsBlock;
            checkBox_speed.Checked = item.SpeedEnabled;
            numericUpDown_startspeed.Value = ToDecimal(numericUpDown_startspeed, item.StartSpeed);
            numericUpDown_speed.Value = ToDecimal(numericUpDown_speed, item.Speed);
            numericUpDown_endspeed.Value = ToDecimal(numericUpDown_endspeed, item.EndSpeed);
            numericUpDown_acc.Value = ToDecimal(numericUpDown_acc, item.Acc);
            numericUpDown_dec.Value = ToDecimal(numericUpDown_dec, item.Dec);
            Select(comboBox_action, item.Action);
            numericUpDown_delay.Value = ToDecimal(numericUpDown_delay, item.Delay);
            numericUpDown_inputio.Value = ToDecimal(numericUpDown_inputio, item.InputIO);
            checkBox_inputstate.Checked = item.InputIOState;
            numericUpDown_timeout.Value = ToDecimal(numericUpDown_timeout, item.InputIOTimeOut);
            numericUpDown_outputio.Value = ToDecimal(numericUpDown_outputio, item.OutputIO);
            checkBox_outputstate.Checked = item.OutputIOState;
            comboBox_valuetype.SelectedIndex = item.OutputIOValueIsTime ? 1 : 0;
            numericUpDown_value.Value = ToDecimal(numericUpDown_value, item.OutputIOValue);
            numericUpDown_reversetime.Value = ToDecimal(numericUpDown_reversetime, item.OutputIOTime);
        }

        /// <summary>
        /// A cell may hold its initial double or the text the user typed, so it is read through
        /// ToString and parsed. Text that does not parse gives 0, because TryParse sets v to 0 on
        /// failure.
        /// </summary>
        private static double CellValue(DataGridViewCell cell)
        {
            double v = 0;
            if (cell.Value != null) double.TryParse(cell.Value.ToString(), out v);
            return v;
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // Commits a cell that is still being edited, so its value is read below.
            dataGridView_axis.EndEdit();
            LinerTypes type = comboBox_type.SelectedItem != null ? (LinerTypes)((ComboItem)comboBox_type.SelectedItem).Value : LinerTypes.Line;

            List<int> axes = new List<int>();
            List<double> endpos = new List<double>();
            List<double> midpos = new List<double>();
            for (int i = 0; i < dataGridView_axis.Rows.Count; i++)
            {
                DataGridViewRow row = dataGridView_axis.Rows[i];
                // true.Equals treats an unchecked cell as not selected, whether it holds false or
                // null.
                if (true.Equals(row.Cells[0].Value))
                {
                    // Axes are collected in row order, so AxisList comes back sorted by axis
                    // number. For example, a loaded [2, 0] is saved as [0, 2], with its positions
                    // moved along.
                    axes.Add(i);
                    endpos.Add(CellValue(row.Cells[2]));
                    midpos.Add(CellValue(row.Cells[3]));
                }
            }
            // Line needs at least one checked axis and each arc type needs two; Move and Action
            // skip this check. For example, an Arc with one checked axis shows the error and the
            // dialog stays open.
            if (type != LinerTypes.Action && type != LinerTypes.Move && axes.Count < (type == LinerTypes.Line ? 1 : 2))
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(S(45, "请选择插补轴!"));
                return;
            }
            if (type == LinerTypes.Action && comboBox_action.SelectedItem == null)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(S(46, "请选择动作!"));
                return;
            }

            // When editing, the writes go into the caller's object, so the caller sees the changes
            // through its own reference once validation passes.
            if (_Item == null) _Item = new MotionTestContinuousForm.ContinuousConfig.ContinuousItem();
            MotionTestContinuousForm.ContinuousConfig.ContinuousItem item = _Item;
            item.Type = type;
            item.IsAbs = comboBox_posmode.SelectedIndex == 1;
            item.AxisList.Clear();
            item.EndPos.Clear();
            item.MidPos.Clear();
            // Position lists are filled only for interpolation types. MidPos is filled only for
            // Arc and Arc23Point, so Line and ArcRadius save it empty.
            if (type != LinerTypes.Action && type != LinerTypes.Move)
            {
                item.AxisList.AddRange(axes);
                item.EndPos.AddRange(endpos);
                if (type != LinerTypes.Line && type != LinerTypes.ArcRadius)
                    item.MidPos.AddRange(midpos);
            }
            // Fields that belong to other types are still written from whatever their controls
            // hold.
            item.Radius = decimal.ToDouble(numericUpDown_radius.Value);
            item.CCW = comboBox_dir.SelectedIndex == 1;
            item.Circle = decimal.ToInt32(numericUpDown_circle.Value);
            // SelectedIndex is -1 when nothing is chosen (e.g. with zero axes), and that is stored
            // as 0.
            item.MoveAxisIndex = Math.Max(0, comboBox_moveaxis.SelectedIndex);
            item.MovePos = decimal.ToDouble(numericUpDown_movepos.Value);
            item.MoveIsBlock = checkBox_moveblock.Checked;
            // An action never keeps its own speed setting, matching the disabled speed inputs.
            item.SpeedEnabled = type != LinerTypes.Action && checkBox_speed.Checked;
            item.StartSpeed = decimal.ToDouble(numericUpDown_startspeed.Value);
            item.Speed = decimal.ToDouble(numericUpDown_speed.Value);
            item.EndSpeed = decimal.ToDouble(numericUpDown_endspeed.Value);
            item.Acc = decimal.ToDouble(numericUpDown_acc.Value);
            item.Dec = decimal.ToDouble(numericUpDown_dec.Value);
            // Only the Action type carries an action; every other type stores LinerActions.None.
            // The earlier check guarantees SelectedItem is set here.
            item.Action = type == LinerTypes.Action ? (LinerActions)((ComboItem)comboBox_action.SelectedItem).Value : LinerActions.None;
            item.Delay = decimal.ToDouble(numericUpDown_delay.Value);
            item.InputIO = decimal.ToInt32(numericUpDown_inputio.Value);
            item.InputIOState = checkBox_inputstate.Checked;
            item.InputIOTimeOut = decimal.ToDouble(numericUpDown_timeout.Value);
            item.OutputIO = decimal.ToInt32(numericUpDown_outputio.Value);
            item.OutputIOState = checkBox_outputstate.Checked;
            item.OutputIOValueIsTime = comboBox_valuetype.SelectedIndex == 1;
            item.OutputIOValue = decimal.ToDouble(numericUpDown_value.Value);
            item.OutputIOTime = decimal.ToDouble(numericUpDown_reversetime.Value);

            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        #endregion
    }
}
