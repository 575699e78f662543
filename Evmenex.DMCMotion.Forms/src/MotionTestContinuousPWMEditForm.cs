/*
 * Edits the PWM follow settings of a LinerProfile in a grid with one row per PWM channel, with the
 * channel count taken from the controller. The constructor copies the profile's per-channel arrays
 * into the rows, showing 0 or NoFollow where an array is missing or too short. Nothing reaches the
 * profile until OK, which replaces all seven arrays with new ones of the channel count and fills
 * them from the grid. Cancel leaves the profile as it was.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 连续插补PWM跟随设置：每个PWM通道一行
    /// </summary>
    public class MotionTestContinuousPWMEditForm : Form
    {
        private MotionControllerBase _Motion = null;
        private MotionControllerBase.LinerProfile _Profile = null;
        private int _PWMNum = 0;
        /// <summary>
        /// Entry i here is item i of the mode column, and button_ok_Click maps a chosen text back
        /// by that index, so both must keep the same order.
        /// </summary>
        private static readonly PWMFollowModes[] _Modes = new PWMFollowModes[] { PWMFollowModes.NoFollow, PWMFollowModes.NoFollowLow, PWMFollowModes.NoFollowHigh, PWMFollowModes.FollowDuty, PWMFollowModes.FollowFre };

        private CheckBox checkBox_enable;
        private DataGridView dataGridView1;
        private Button button_ok;
        private Button button_cancel;

        /// <summary>
        /// 初始化；表格的值在确定时才写回插补参数
        /// </summary>
        public MotionTestContinuousPWMEditForm(MotionControllerBase motion, MotionControllerBase.LinerProfile profile)
        {
            _Motion = motion;
            _Profile = profile;
            // With no controller there are no rows, and OK writes zero-length arrays.
            _PWMNum = motion != null ? motion.PWMFeature.Num : 0;
            InitializeComponent();

            // A null profile leaves the grid empty, and OK then writes nothing.
            if (_Profile != null)
            {
                checkBox_enable.Checked = _Profile.PWMEnable;
                for (int i = 0; i < _PWMNum; i++)
                {
                    dataGridView1.Rows.Add(string.Format("PWM{0}", i),
                        Get(_Profile.PWMOnDuty, i), Get(_Profile.PWMOffDuty, i), Get(_Profile.PWMFre, i),
                        MotionControllerBase.PWMFollowModeToString((_Profile.PWMFollowMode != null && i < _Profile.PWMFollowMode.Length) ? _Profile.PWMFollowMode[i] : PWMFollowModes.NoFollow),
                        Get(_Profile.PWMFollowMaxVel, i), Get(_Profile.PWMFollowDuty, i), Get(_Profile.PWMFollowFre, i));
                }
            }
        }

        private static double Get(double[] values, int i)
        {
            // Returns 0 past the end of a short or null array. For example, a 2-element PWMFre
            // gives 0 for channels 2 and up.
            return (values != null && i < values.Length) ? values[i] : 0;
        }

        private static string S(int n, string text)
        {
            return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousPWMEditForm_" + n, text);
        }

        private DataGridViewTextBoxColumn NumberColumn(string text)
        {
            DataGridViewTextBoxColumn col = new DataGridViewTextBoxColumn();
            col.HeaderText = text;
            // ValueType double makes the grid parse typed text into a double, and a failed parse
            // raises DataError. The width is the header text's measured width plus 4, but at least
            // 90.
            col.ValueType = typeof(double);
            col.Width = Math.Max(90, TextRenderer.MeasureText(text, this.Font).Width + 4);
            return col;
        }

        private void InitializeComponent()
        {
            this.checkBox_enable = new CheckBox();
            this.checkBox_enable.Name = "checkBox_enable";
            this.dataGridView1 = new DataGridView();
            this.dataGridView1.Name = "dataGridView1";
            this.button_ok = new Button();
            this.button_ok.Name = "button_ok";
            this.button_cancel = new Button();
            this.button_cancel.Name = "button_cancel";
            this.SuspendLayout();

            this.checkBox_enable.AutoSize = true;
            this.checkBox_enable.Location = new Point(12, 12);
            this.checkBox_enable.Text = S(2, "使能PWM跟随");

            DataGridViewTextBoxColumn name = new DataGridViewTextBoxColumn();
            name.HeaderText = S(3, "通道");
            name.ReadOnly = true;
            name.Width = 60;
            DataGridViewComboBoxColumn mode = new DataGridViewComboBoxColumn();
            mode.HeaderText = S(7, "跟随模式");
            mode.Width = 160;
            // Plain texts, mapped back to the mode on OK (Mono's combo cell does not map a shown text to a bound value).
            foreach (PWMFollowModes m in _Modes)
            {
                mode.Items.Add(MotionControllerBase.PWMFollowModeToString(m));
            }
            this.dataGridView1.Columns.Add(name);
            this.dataGridView1.Columns.Add(NumberColumn(S(4, "开启占空比")));
            this.dataGridView1.Columns.Add(NumberColumn(S(5, "关闭占空比")));
            this.dataGridView1.Columns.Add(NumberColumn(S(6, "频率(Hz)")));
            this.dataGridView1.Columns.Add(mode);
            this.dataGridView1.Columns.Add(NumberColumn(S(8, "最大速度(unit/s)")));
            this.dataGridView1.Columns.Add(NumberColumn(S(9, "跟随占空比")));
            this.dataGridView1.Columns.Add(NumberColumn(S(10, "跟随频率(Hz)")));
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.Location = new Point(12, 40);
            this.dataGridView1.Size = new Size(860, 200);
            this.dataGridView1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dataGridView1.DataError += new DataGridViewDataErrorEventHandler(this.dataGridView1_DataError);
            // Mono makes the binding context at the first edit of a combo cell and then drops that edit: make it here.
            this.BindingContext = new BindingContext();

            this.button_ok.Location = new Point(716, 250);
            this.button_ok.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.button_ok.Text = S(11, "确定");
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(797, 250);
            this.button_cancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.button_cancel.Text = S(12, "取消");
            this.button_cancel.DialogResult = DialogResult.Cancel;

            this.AcceptButton = this.button_ok;
            this.CancelButton = this.button_cancel;
            this.ClientSize = new Size(884, 286);
            this.Controls.Add(this.checkBox_enable);
            this.Controls.Add(this.dataGridView1);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.button_cancel);
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = S(1, "PWM跟随设置");
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void dataGridView1_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // A cell that does not hold a number keeps its old value.
            e.Cancel = true;
        }

        private double Cell(int row, int col)
        {
            object v = dataGridView1.Rows[row].Cells[col].Value;
            return v == null ? 0 : Convert.ToDouble(v);
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // Commits a cell that is still being edited, so its value is read below.
            dataGridView1.EndEdit();
            if (_Profile != null)
            {
                int n = _PWMNum;
                _Profile.PWMEnable = checkBox_enable.Checked;
                // New arrays sized to the channel count replace the old ones, so any entries
                // beyond n are dropped.
                _Profile.PWMOnDuty = new double[n];
                _Profile.PWMOffDuty = new double[n];
                _Profile.PWMFre = new double[n];
                _Profile.PWMFollowMode = new PWMFollowModes[n];
                _Profile.PWMFollowMaxVel = new double[n];
                _Profile.PWMFollowDuty = new double[n];
                _Profile.PWMFollowFre = new double[n];
                for (int i = 0; i < n; i++)
                {
                    _Profile.PWMOnDuty[i] = Cell(i, 1);
                    _Profile.PWMOffDuty[i] = Cell(i, 2);
                    _Profile.PWMFre[i] = Cell(i, 3);
                    // The cell holds the shown text, and its position in the column's items is its
                    // index in _Modes. Text that is not found gives -1 and becomes NoFollow.
                    int mode = ((DataGridViewComboBoxColumn)dataGridView1.Columns[4]).Items.IndexOf(dataGridView1.Rows[i].Cells[4].Value);
                    _Profile.PWMFollowMode[i] = mode >= 0 ? _Modes[mode] : PWMFollowModes.NoFollow;
                    _Profile.PWMFollowMaxVel[i] = Cell(i, 5);
                    _Profile.PWMFollowDuty[i] = Cell(i, 6);
                    _Profile.PWMFollowFre[i] = Cell(i, 7);
                }
            }
            // OK is returned even when no profile was given.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
    }
}
