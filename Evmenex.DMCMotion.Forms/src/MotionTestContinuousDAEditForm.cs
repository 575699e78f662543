/*
 * Dialog that edits the DA settings of a linear profile in place. When a controller is given, the
 * constructor copies the per-axis encoder-follow flags and the per-channel DA values out of the
 * profile into two property objects, one shown in each panel. OK copies the edited values back
 * into the same profile arrays, and Cancel closes without touching the profile. Axis and DA
 * channel counts come from the controller, so the profile arrays must hold at least that many
 * entries. With a null controller nothing is loaded or written, and OK simply closes with an OK
 * result.
 */
using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>连续DA
    /// </summary>
    public partial class MotionTestContinuousDAEditForm : Form
    {
        /// <summary>
        /// Supplies the axis and DA channel counts; when null, the panels stay empty and no values
        /// flow in either direction.
        /// </summary>
        private MotionControllerBase _Motion = null;
        /// <summary>
        /// Edited in place: OK writes into its arrays, so the caller sees the changes through its
        /// own reference without any return value.
        /// </summary>
        private MotionControllerBase.LinerProfile _Profile = null;
        /// <summary>
        /// Backs panel 1; stays null when no controller is given.
        /// </summary>
        private PropertyEncoderData _EncoderData = null;
        /// <summary>
        /// Backs panel 2; stays null when no controller is given.
        /// </summary>
        private PropertyDAData _DAData = null;

        public MotionTestContinuousDAEditForm(MotionControllerBase motion, MotionControllerBase.LinerProfile profile)
        {
            InitializeComponent();

            _Motion = motion;
            _Profile = profile;

            if (_Motion != null)
            {
                // Sizes both the encoder item and the copy loop; DAEncoderEnabled needs at least
                // this many entries or indexing it throws IndexOutOfRangeException.
                int axisnum = _Motion.AxisFeature.AxisNum;

                _EncoderData = new PropertyEncoderData(axisnum);
                for (int i = 0; i < axisnum; i++)
                {
                    // Starts each axis column from the profile's current flag rather than the
                    // false default the item was created with.
                    _EncoderData.Enable.SetValue(i, _Profile.DAEncoderEnabled[i]);
                }

                // Lowers the designer's minimum of 100 to 50 for the per-axis encoder columns.
                this.motionControllerPropertySetPanel1.ColumnMinWidth = 50;
                this.motionControllerPropertySetPanel1.Motion = _Motion;
                this.motionControllerPropertySetPanel1.EditObject = _EncoderData;


                // DA channel count is independent of the axis count; for example, 4 axes and 2 DA
                // channels give 4 encoder columns and 2 DA columns.
                int danum = _Motion.DAFeature.Num;
                _DAData = new PropertyDAData(danum);
                for (int i = 0; i < danum; i++)
                {
                    // Each of the six profile arrays must have at least danum entries.
                    _DAData.MaxVel.SetValue(i, _Profile.DAMaxVel[i]);
                    _DAData.MaxValue.SetValue(i, _Profile.DAMaxValue[i]);
                    _DAData.AccOfffset.SetValue(i, _Profile.DAAccOffset[i]);
                    _DAData.DecOffset.SetValue(i, _Profile.DADecOffset[i]);
                    _DAData.AccDist.SetValue(i, _Profile.DAAccDist[i]);
                    _DAData.DecDist.SetValue(i, _Profile.DADecDist[i]);
                }

                this.motionControllerPropertySetPanel2.Motion = _Motion;
                this.motionControllerPropertySetPanel2.EditObject = _DAData;

            }
        }

        /// <summary>属性数据
        /// </summary>
        class PropertyEncoderData : Controls.PropertyDataBase
        {
            /// <summary>
            /// Sets the length of both ColumnNames and the Enable value array.
            /// </summary>
            private int _AxisNum = 0;

            private Controls.PropertyItem _Enable = new Controls.PropertyItem();

            /// <summary>
            /// Builds one column name per axis from MotionContext.GetAxisName and a single bool
            /// item whose array has one slot per axis, all false until the form copies profile
            /// values in.
            /// </summary>
            public PropertyEncoderData(int axisnum)
            {
                _AxisNum = axisnum;

                this.ColumnNames = new string[_AxisNum];
                for (int i = 0; i < _AxisNum; i++)
                {
                    this.ColumnNames[i] = MotionContext.GetAxisName(i);
                }

                _Enable.CategoryName = "";
                _Enable.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousDAEditForm_1", "跟随编码器");
                _Enable.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Bool;
                _Enable.Value = new bool[_AxisNum];
            }

            public Controls.PropertyItem Enable
            {
                get { return _Enable; }
            }
        }

        /// <summary>属性数据
        /// </summary>
        class PropertyDAData : Controls.PropertyDataBase
        {
            /// <summary>
            /// Sets the length of ColumnNames and of all six value arrays.
            /// </summary>
            private int _DANum = 0;

            private Controls.PropertyItem _MaxVel = new Controls.PropertyItem();
            private Controls.PropertyItem _MaxValue = new Controls.PropertyItem();
            private Controls.PropertyItem _AccOffset = new Controls.PropertyItem();
            private Controls.PropertyItem _DecOffset = new Controls.PropertyItem();
            private Controls.PropertyItem _AccDist = new Controls.PropertyItem();
            private Controls.PropertyItem _DecDist = new Controls.PropertyItem();

            /// <summary>
            /// Column names are "DA" plus the index, so danum 3 gives DA0, DA1 and DA2; each of the
            /// six items gets a zeroed double array of length danum.
            /// </summary>
            public PropertyDAData(int danum)
            {
                _DANum = danum;

                this.ColumnNames = new string[_DANum];
                for (int i = 0; i < _DANum; i++)
                {
                    this.ColumnNames[i] = string.Format("DA{0}", i);
                }

                _MaxVel.CategoryName = "";
                _MaxVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousDAEditForm_2", "最大速度(unit/s)");
                _MaxVel.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Double;
                _MaxVel.Value = new double[_DANum];

                _MaxValue.CategoryName = "";
                _MaxValue.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousDAEditForm_3", "最大值");
                _MaxValue.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Double;
                _MaxValue.Value = new double[_DANum];

                _AccOffset.CategoryName = "";
                _AccOffset.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousDAEditForm_4", "起点偏移值(unit)");
                _AccOffset.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Double;
                _AccOffset.Value = new double[_DANum];

                _DecOffset.CategoryName = "";
                _DecOffset.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousDAEditForm_5", "终点偏移值(unit)");
                _DecOffset.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Double;
                _DecOffset.Value = new double[_DANum];

                _AccDist.CategoryName = "";
                _AccDist.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousDAEditForm_6", "加速距离(unit)");
                _AccDist.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Double;
                _AccDist.Value = new double[_DANum];

                _DecDist.CategoryName = "";
                _DecDist.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousDAEditForm_7", "减速距离(unit)");
                _DecDist.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Double;
                _DecDist.Value = new double[_DANum];
            }

            /// <summary>
            /// The getters hand out the item objects themselves, so the form reads and writes
            /// values by index through them.
            /// </summary>
            public Controls.PropertyItem MaxVel
            {
                get { return _MaxVel; }
            }

            public Controls.PropertyItem MaxValue
            {
                get { return _MaxValue; }
            }

            public Controls.PropertyItem AccOfffset
            {
                get { return _AccOffset; }
            }

            public Controls.PropertyItem DecOffset
            {
                get { return _DecOffset; }
            }

            public Controls.PropertyItem AccDist
            {
                get { return _AccDist; }
            }

            public Controls.PropertyItem DecDist
            {
                get { return _DecDist; }
            }

        }

        private void MotionTestContinuousDAEditForm_Load(object sender, EventArgs e)
        {

        }
        /// <summary>修改确认
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_ok_Click(object sender, EventArgs e)
        {
            // With no controller there is nothing to write back, but the dialog still closes with
            // OK.
            if (_Motion != null)
            {
                int axisnum = _Motion.AxisFeature.AxisNum;
                int danum = _Motion.DAFeature.Num;

                // Guards the write-back only; when it is skipped the dialog still reports OK.
                if (_Profile != null)
                {
                    for (int i = 0; i < axisnum; i++)
                    {
                        // The cast requires the stored value to be a bool; a value of any other
                        // type throws InvalidCastException.
                        _Profile.DAEncoderEnabled[i] = (bool)_EncoderData.Enable.GetValue(i);
                    }

                    for (int i = 0; i < danum; i++)
                    {
                        // The loop copies the values in the same order the constructor loaded
                        // them.
                        _Profile.DAMaxVel[i] = (double)_DAData.MaxVel.GetValue(i);
                        _Profile.DAMaxValue[i] = (double)_DAData.MaxValue.GetValue(i);
                        _Profile.DAAccOffset[i] = (double)_DAData.AccOfffset.GetValue(i);
                        _Profile.DADecOffset[i] = (double)_DAData.DecOffset.GetValue(i);
                        _Profile.DAAccDist[i] = (double)_DAData.AccDist.GetValue(i);
                        _Profile.DADecDist[i] = (double)_DAData.DecDist.GetValue(i);
                    }
                }
            }

            // Setting DialogResult before Close lets a caller that used ShowDialog tell OK apart
            // from Cancel.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
        /// <summary>取消修改
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_cancel_Click(object sender, EventArgs e)
        {
            // The profile is left exactly as it was, because edits only ever lived in the property
            // objects.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
