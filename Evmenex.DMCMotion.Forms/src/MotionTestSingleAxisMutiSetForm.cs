/*
 * A modal dialog that collects one set of motion parameters for every checked axis. The caller
 * fills AxisSelected and the value properties before showing it. Load copies those values into the
 * controls, clamping each to its control's range. OK reads the controls back into the same fields,
 * writes the checks into the caller's array in place, and closes with DialogResult.OK. The mode
 * passed to the constructor sets the speed labels and the flag given to MotionFormUtil.AddRow for
 * each row, and the controller's HomeFeature limits which home modes are listed.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 单轴测试批量设置：一组参数写入所有选择的轴
    /// </summary>
    public class MotionTestSingleAxisMutiSetForm : Form
    {
        /// <summary>
        /// May be null, in which case every home mode is listed and the home mode number row gets a
        /// false flag.
        /// </summary>
        private MotionControllerBase _Motion = null;
        /// <summary>
        /// Fixed at construction and read only through Mode; 0 is fixed-length, 1 is fixed-speed
        /// and 2 is homing.
        /// </summary>
        private int _Mode = 0;
        /// <summary>
        /// Owned by the caller, and OK writes into this instance in place, so the caller reads the
        /// result from the array it passed in.
        /// </summary>
        private bool[] _AxisSelected = new bool[0];

        /// <summary>
        /// Cancel leaves these fields exactly as the caller set them.
        /// </summary>
        private double _StartSpeed = 0;
        private double _Speed = 0;
        private double _EndSpeed = 0;
        private double _SCurve = 0;
        private double _Acc = 0;
        private double _Dec = 0;
        private double _Pos = 0;
        private bool _Repeat = false;
        /// <summary>
        /// True maps to combo index 1, the positive-direction entry, and false maps to index 0.
        /// </summary>
        private bool _Dir = false;
        private HomeSpeedModes _HomeSpeedMode = HomeSpeedModes.LowSpeed;
        private HomeModes _HomeMode = HomeModes.None;
        private int _HomeModeInput = 0;

        private TableLayoutPanel table;
        private CheckedListBox checkedListBox_axis;
        private NumericUpDown numericUpDown_startspeed;
        private NumericUpDown numericUpDown_speed;
        private NumericUpDown numericUpDown_endspeed;
        private NumericUpDown numericUpDown_acc;
        private NumericUpDown numericUpDown_dec;
        private NumericUpDown numericUpDown_scurve;
        private NumericUpDown numericUpDown_pos;
        private CheckBox checkBox_repeat;
        private ComboBox comboBox_dir;
        private ComboBox comboBox_homemode;
        private ComboBox comboBox_homespeedmode;
        private NumericUpDown numericUpDown_homemodeinput;
        private Button button_ok;
        private Button button_cancel;

        /// <summary>
        /// 初始化
        /// </summary>
        /// <param name="motion">运动控制卡</param>
        /// <param name="mode">运动模式：0 定长运动，1 定速运动，2 回零运动</param>
        public MotionTestSingleAxisMutiSetForm(MotionControllerBase motion, int mode)
        {
            _Motion = motion;
            _Mode = mode;
            InitializeComponent();
        }

        /// <summary>
        /// Runs from the constructor after _Motion and _Mode are assigned, because the home mode
        /// filter and the row flags both read them.
        /// </summary>
        private void InitializeComponent()
        {
            this.table = new TableLayoutPanel();
            this.checkedListBox_axis = new CheckedListBox();
            this.checkedListBox_axis.Name = "checkedListBox_axis";
            this.numericUpDown_startspeed = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_startspeed.Name = "numericUpDown_startspeed";
            this.numericUpDown_speed = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_speed.Name = "numericUpDown_speed";
            this.numericUpDown_endspeed = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_endspeed.Name = "numericUpDown_endspeed";
            this.numericUpDown_acc = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_acc.Name = "numericUpDown_acc";
            this.numericUpDown_dec = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_dec.Name = "numericUpDown_dec";
            this.numericUpDown_scurve = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_scurve.Name = "numericUpDown_scurve";
            this.numericUpDown_pos = MotionFormUtil.NewNumeric(3, -100000000);
            this.numericUpDown_pos.Name = "numericUpDown_pos";
            this.checkBox_repeat = new CheckBox();
            this.checkBox_repeat.Name = "checkBox_repeat";
            this.comboBox_dir = new ComboBox();
            this.comboBox_dir.Name = "comboBox_dir";
            this.comboBox_homemode = new ComboBox();
            this.comboBox_homemode.Name = "comboBox_homemode";
            this.comboBox_homespeedmode = new ComboBox();
            this.comboBox_homespeedmode.Name = "comboBox_homespeedmode";
            this.numericUpDown_homemodeinput = MotionFormUtil.NewNumeric(0, -100000000);
            this.numericUpDown_homemodeinput.Name = "numericUpDown_homemodeinput";
            this.button_ok = new Button();
            this.button_ok.Name = "button_ok";
            this.button_cancel = new Button();
            this.button_cancel.Name = "button_cancel";
            this.SuspendLayout();

            this.table.ColumnCount = 2;
            this.table.AutoSize = true;
            this.table.Location = new Point(8, 8);

            this.checkedListBox_axis.CheckOnClick = true;
            this.checkedListBox_axis.Size = new Size(150, 100);
            this.comboBox_dir.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_dir.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_2", "负方向"));
            this.comboBox_dir.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_3", "正方向"));
            this.comboBox_homemode.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_homemode.Width = 150;
            this.comboBox_homespeedmode.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_homespeedmode.Items.Add(HomeSpeedModes.LowSpeed);
            this.comboBox_homespeedmode.Items.Add(HomeSpeedModes.HighSpeed);
            this.comboBox_homespeedmode.FormattingEnabled = true;
            this.comboBox_homespeedmode.Format += new ListControlConvertEventHandler(this.comboBox_Format);
            this.comboBox_homemode.FormattingEnabled = true;
            this.comboBox_homemode.Format += new ListControlConvertEventHandler(this.comboBox_Format);
            // The home modes the driver has a code for, as the axis grid lists them.
            HomeModes[] modes = { HomeModes.Once, HomeModes.OnceBack, HomeModes.Twice, HomeModes.OnceEZ, HomeModes.EZ,
                                  HomeModes.OnceBackEZ, HomeModes.HomeLatch, HomeModes.HomeEZLatch, HomeModes.EZLatch,
                                  HomeModes.HomeBackEZLatch, HomeModes.TwiceHomeLatch, HomeModes.ELOnce, HomeModes.ELBack,
                                  HomeModes.ELTwice, HomeModes.ELBackEZ, HomeModes.ELEZ };
            foreach (HomeModes m in modes)
            {
                if (_Motion == null || _Motion.HomeFeature.HomeModesHas(m))
                    this.comboBox_homemode.Items.Add(m);
            }
            // A card that declares its home modes under other names gets the whole list.
            if (this.comboBox_homemode.Items.Count == 0)
            {
                foreach (HomeModes m in modes)
                    this.comboBox_homemode.Items.Add(m);
            }

            bool home = _Mode == 2;
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_4", "运动轴"), checkedListBox_axis, true);
            MotionFormUtil.AddRow(table, home ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_5", "回零低速(unit/s)") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_6", "起始速度(unit/s)"), numericUpDown_startspeed, true);
            MotionFormUtil.AddRow(table, home ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_7", "回零高速(unit/s)") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_8", "最大速度(unit/s)"), numericUpDown_speed, true);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_9", "终止速度(unit/s)"), numericUpDown_endspeed, !home);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_10", "加速时间 (s)"), numericUpDown_acc, true);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_11", "减速时间 (s)"), numericUpDown_dec, true);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_12", "S 段时间 (s)"), numericUpDown_scurve, true);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_13", "目标位置(unit)"), numericUpDown_pos, _Mode == 0);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_14", "往返运动"), checkBox_repeat, _Mode == 0);
            MotionFormUtil.AddRow(table, home ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_15", "回零方向") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_16", "运动方向"), comboBox_dir, _Mode == 1 || home);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_17", "回零模式"), comboBox_homemode, home);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_18", "回零速度模式"), comboBox_homespeedmode, home);
            MotionFormUtil.AddRow(table, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_19", "回零模式号"), numericUpDown_homemodeinput, home && _Motion != null && _Motion.HomeFeature.HomeModeInput);

            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_20", "确定");
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_21", "取消");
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
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisMutiSetForm_1", "批量设置");
            this.Load += new EventHandler(this.MotionTestSingleAxisMutiSetForm_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #region 属性

        /// <summary>运动模式：0 定长运动，1 定速运动，2 回零运动</summary>
        public int Mode
        {
            get { return _Mode; }
        }

        /// <summary>各轴选择状态，确定时写回同一个数组</summary>
        public bool[] AxisSelected
        {
            get { return _AxisSelected; }
            // Null becomes an empty array, so the Load and OK loops never see null; the axis list
            // is then simply empty.
            set { _AxisSelected = value ?? new bool[0]; }
        }

        public double StartSpeed { get { return _StartSpeed; } set { _StartSpeed = value; } }
        public double Speed { get { return _Speed; } set { _Speed = value; } }
        public double EndSpeed { get { return _EndSpeed; } set { _EndSpeed = value; } }
        public double SCurve { get { return _SCurve; } set { _SCurve = value; } }
        public double Acc { get { return _Acc; } set { _Acc = value; } }
        public double Dec { get { return _Dec; } set { _Dec = value; } }
        public double Pos { get { return _Pos; } set { _Pos = value; } }
        public bool Repeat { get { return _Repeat; } set { _Repeat = value; } }
        public bool Dir { get { return _Dir; } set { _Dir = value; } }
        public HomeSpeedModes HomeSpeedMode { get { return _HomeSpeedMode; } set { _HomeSpeedMode = value; } }
        public HomeModes HomeMode { get { return _HomeMode; } set { _HomeMode = value; } }
        public int HomeModeInput { get { return _HomeModeInput; } set { _HomeModeInput = value; } }

        #endregion

        /// <summary>
        /// Items stay stored as enum values and only their displayed text changes, which is why OK
        /// can cast SelectedItem straight back to the enum.
        /// </summary>
        private void comboBox_Format(object sender, ListControlConvertEventArgs e)
        {
            if (e.ListItem is HomeModes)
                e.Value = MotionControllerBase.HomeModeToString((HomeModes)e.ListItem);
            else if (e.ListItem is HomeSpeedModes)
                e.Value = MotionControllerBase.HomeSpeedModeToString((HomeSpeedModes)e.ListItem);
        }

        /// <summary>
        /// NumericUpDown.Value throws if set outside Minimum..Maximum, so the value is clamped
        /// first; with a Maximum of 1000, an input of 2500.5 becomes 1000.
        /// </summary>
        private static decimal ToDecimal(NumericUpDown n, double v)
        {
            return Math.Max(n.Minimum, Math.Min(n.Maximum, (decimal)v));
        }

        private void MotionTestSingleAxisMutiSetForm_Load(object sender, EventArgs e)
        {
            checkedListBox_axis.Items.Clear();
            // The array length sets how many axes are listed, with each entry named by
            // MotionContext.GetAxisName.
            for (int i = 0; i < _AxisSelected.Length; i++)
            {
                checkedListBox_axis.Items.Add(MotionContext.GetAxisName(i), _AxisSelected[i]);
            }
            numericUpDown_startspeed.Value = ToDecimal(numericUpDown_startspeed, _StartSpeed);
            numericUpDown_speed.Value = ToDecimal(numericUpDown_speed, _Speed);
            numericUpDown_endspeed.Value = ToDecimal(numericUpDown_endspeed, _EndSpeed);
            numericUpDown_acc.Value = ToDecimal(numericUpDown_acc, _Acc);
            numericUpDown_dec.Value = ToDecimal(numericUpDown_dec, _Dec);
            numericUpDown_scurve.Value = ToDecimal(numericUpDown_scurve, _SCurve);
            numericUpDown_pos.Value = ToDecimal(numericUpDown_pos, _Pos);
            numericUpDown_homemodeinput.Value = ToDecimal(numericUpDown_homemodeinput, _HomeModeInput);
            checkBox_repeat.Checked = _Repeat;
            comboBox_dir.SelectedIndex = _Dir ? 1 : 0;
            // A mode missing from the filtered list, such as the default HomeModes.None, leaves
            // SelectedIndex at -1, so the first listed mode is selected instead.
            comboBox_homemode.SelectedItem = _HomeMode;
            if (comboBox_homemode.SelectedIndex < 0 && comboBox_homemode.Items.Count > 0)
                comboBox_homemode.SelectedIndex = 0;
            comboBox_homespeedmode.SelectedItem = _HomeSpeedMode;
            // Both speed modes are always listed, so the fallback lands on LowSpeed.
            if (comboBox_homespeedmode.SelectedIndex < 0)
                comboBox_homespeedmode.SelectedIndex = 0;
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // The loop is bounded by both lengths, so a caller that swaps the array after Load
            // cannot push the index out of range.
            for (int i = 0; i < _AxisSelected.Length && i < checkedListBox_axis.Items.Count; i++)
            {
                _AxisSelected[i] = checkedListBox_axis.GetItemChecked(i);
            }
            _StartSpeed = decimal.ToDouble(numericUpDown_startspeed.Value);
            _Speed = decimal.ToDouble(numericUpDown_speed.Value);
            _EndSpeed = decimal.ToDouble(numericUpDown_endspeed.Value);
            _Acc = decimal.ToDouble(numericUpDown_acc.Value);
            _Dec = decimal.ToDouble(numericUpDown_dec.Value);
            _SCurve = decimal.ToDouble(numericUpDown_scurve.Value);
            _Pos = decimal.ToDouble(numericUpDown_pos.Value);
            // The control is built with 0 decimals, so the value is already whole before it is
            // truncated to int.
            _HomeModeInput = decimal.ToInt32(numericUpDown_homemodeinput.Value);
            _Repeat = checkBox_repeat.Checked;
            _Dir = comboBox_dir.SelectedIndex == 1;
            // With nothing selected, the previous home mode is kept.
            if (comboBox_homemode.SelectedItem != null)
                _HomeMode = (HomeModes)comboBox_homemode.SelectedItem;
            if (comboBox_homespeedmode.SelectedItem != null)
                _HomeSpeedMode = (HomeSpeedModes)comboBox_homespeedmode.SelectedItem;

            // The OK result tells the caller to read the properties; Cancel gets its result from
            // button_cancel and leaves the fields unchanged.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
    }
}
