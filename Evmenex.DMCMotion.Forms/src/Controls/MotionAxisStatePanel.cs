/*
 * Shows per-axis command and feedback positions, speeds, run status, bus state machine and error
 * code in a grid, one row per axis. Setting AxisProperties while a controller is attached calls
 * LayoutUI, which filters kProperties into _Columns and clears the encoder history. Each
 * RefreshState call then queries the controller for every axis and cell, writing -- whenever a
 * query fails. Feedback speed comes from the change in encoder position between two RefreshState
 * calls. _LastEncPos and _LastTime therefore carry state across calls, and the first call after a
 * layout shows no feedback speed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 轴状态表：每轴一行，AxisProperties中的每项一列(位置、速度、运动状态、轴状态、错误码)，Start后定时刷新。
    /// </summary>
    public class MotionAxisStatePanel : MotionAxisGridPanel
    {
        /// <summary>
        /// Combined flag value; a property is shown only when all of its bits are set.
        /// </summary>
        private MotionControllerAxisProperty _AxisProperties = MotionControllerAxisProperty.None;
        /// <summary>
        /// 当前显示的列(按列顺序)
        /// </summary>
        private List<MotionControllerAxisProperty> _Columns = new List<MotionControllerAxisProperty>();
        /// <summary>
        /// 上次的反馈位置与时间，用来计算反馈速度
        /// </summary>
        private double[] _LastEncPos = null;
        /// <summary>
        /// Stays MinValue until the first refresh; the resulting huge dt is never used, because
        /// that refresh counts as first.
        /// </summary>
        private DateTime _LastTime = DateTime.MinValue;

        /// <summary>
        /// 能显示的项与列标题，按显示顺序
        /// </summary>
        private static readonly MotionControllerAxisProperty[] kProperties =
        {
            MotionControllerAxisProperty.CmdPosition,
            MotionControllerAxisProperty.Position,
            MotionControllerAxisProperty.PrfVelocity,
            MotionControllerAxisProperty.Velocity,
            MotionControllerAxisProperty.VSpeed,
            MotionControllerAxisProperty.EncVelocity,
            MotionControllerAxisProperty.CSpeed,
            MotionControllerAxisProperty.AxisMotionStatus,
            MotionControllerAxisProperty.AxisState,
            MotionControllerAxisProperty.AxisErrorCode,
        };

        public MotionAxisStatePanel()
            : base(100)
        {
        }

        /// <summary>
        /// 要显示的项(可组合)
        /// </summary>
        public MotionControllerAxisProperty AxisProperties
        {
            get { return _AxisProperties; }
            set
            {
                // Without a controller the value is only stored, and the columns are not rebuilt
                // here.
                _AxisProperties = value;
                if (_Motion != null)
                    LayoutUI();
            }
        }

        /// <summary>
        /// 表格
        /// </summary>
        public DataGridView DataGridView
        {
            get { return dataGridView1; }
        }

        /// <summary>
        /// 显示或隐藏一项
        /// </summary>
        public void SetPropertyVisible(MotionControllerAxisProperty property, bool visible)
        {
            // A shown column is hidden or shown when all of its bits are set in property, so a
            // combined value such as Position | CmdPosition toggles both columns at once.
            // Properties that are not currently shown are ignored. Column i+1 is used because
            // column 0 holds the axis.
            for (int i = 0; i < _Columns.Count; i++)
            {
                if ((property & _Columns[i]) == _Columns[i])
                {
                    dataGridView1.Columns[i + 1].Visible = visible;
                }
            }
        }

        protected override void LayoutUI()
        {
            _Columns.Clear();
            List<string> headers = new List<string>();
            foreach (MotionControllerAxisProperty property in kProperties)
            {
                // Column order comes from kProperties, not from the flag value.
                if ((_AxisProperties & property) != property)
                    continue;
                _Columns.Add(property);
                headers.Add(PropertyToString(property));
            }
            LayoutGrid(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_1", "轴"), 60, headers, 90);
            // Dropping the history makes the next refresh count as first, so no speed is computed
            // across a layout change.
            _LastEncPos = null;
        }

        private static string PropertyToString(MotionControllerAxisProperty property)
        {
            switch (property)
            {
                case MotionControllerAxisProperty.CmdPosition:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_2", "指令位置");
                case MotionControllerAxisProperty.Position:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_3", "反馈位置");
                case MotionControllerAxisProperty.PrfVelocity:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_4", "规划速度");
                case MotionControllerAxisProperty.Velocity:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_5", "速度");
                case MotionControllerAxisProperty.VSpeed:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_6", "指令速度");
                case MotionControllerAxisProperty.EncVelocity:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_7", "反馈速度");
                case MotionControllerAxisProperty.CSpeed:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_8", "实际速度");
                case MotionControllerAxisProperty.AxisMotionStatus:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_9", "运动状态");
                case MotionControllerAxisProperty.AxisState:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_10", "轴状态");
                case MotionControllerAxisProperty.AxisErrorCode:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_11", "错误码");
            }
            return property.ToString();
        }

        /// <summary>
        /// 读一次所有轴的状态并显示
        /// </summary>
        protected override void RefreshState()
        {
            if (_Motion == null || !_Motion.IsConnected)
                return;

            // Uses the smaller of the card's axis count and the grid's row count so Rows[axis]
            // stays in range.
            int axisnum = Math.Min(_Motion.AxisFeature.AxisNum, dataGridView1.Rows.Count);
            DateTime now = DateTime.Now;
            // Seconds since the previous refresh; this is the divisor for feedback speed.
            double dt = (now - _LastTime).TotalSeconds;
            // The refresh also counts as first when the axis count changed. The array is then
            // reallocated so its indexes match the rows being refreshed.
            bool first = _LastEncPos == null || _LastEncPos.Length != axisnum;
            if (first)
                _LastEncPos = new double[axisnum];

            for (int axis = 0; axis < axisnum; axis++)
            {
                double encpos = 0;
                // The encoder position is read once per axis and shared by the feedback position
                // column and the feedback speed columns.
                bool encok = _Motion.GetEncoderPosition(axis, ref encpos) == MotionControllerResult.Success;

                for (int i = 0; i < _Columns.Count; i++)
                {
                    string txt = "--";
                    switch (_Columns[i])
                    {
                        case MotionControllerAxisProperty.CmdPosition:
                            {
                                double pos = 0;
                                if (_Motion.GetPosition(axis, ref pos) == MotionControllerResult.Success)
                                    txt = MotionFormUtil.PositionToString(pos);
                            }
                            break;
                        case MotionControllerAxisProperty.Position:
                            if (encok)
                                txt = MotionFormUtil.PositionToString(encpos);
                            break;
                        case MotionControllerAxisProperty.PrfVelocity:
                        // All three of these speed columns show the same GetSpeed value.
                        case MotionControllerAxisProperty.Velocity:
                        case MotionControllerAxisProperty.VSpeed:
                            {
                                double speed = 0;
                                if (_Motion.GetSpeed(axis, ref speed) == MotionControllerResult.Success)
                                    txt = MotionFormUtil.ValueToString(speed);
                            }
                            break;
                        case MotionControllerAxisProperty.EncVelocity:
                        case MotionControllerAxisProperty.CSpeed:
                            // Shown only when the encoder read succeeded, a previous sample exists
                            // and dt is positive. For example, a previous position of 1000, a
                            // current one of 1500 and dt of 0.1 s give 5000 position units per
                            // second.
                            if (encok && !first && dt > 0)
                                txt = MotionFormUtil.ValueToString((encpos - _LastEncPos[axis]) / dt);
                            break;
                        case MotionControllerAxisProperty.AxisMotionStatus:
                            txt = GetMotionStatus(axis);
                            break;
                        case MotionControllerAxisProperty.AxisState:
                            {
                                MotionControllerAxisStateMachines state = MotionControllerAxisStateMachines.NOT_READY_SWITCH_ON;
                                // Read only when the controller's EtherCAT feature is enabled;
                                // otherwise the cell stays --.
                                if (_Motion.EtherCATFeature.Enabled && _Motion.EtherCATGetAxisStateMachine(axis, ref state) == MotionControllerResult.Success)
                                    txt = MotionControllerBase.StateMachineToString(state);
                            }
                            break;
                        case MotionControllerAxisProperty.AxisErrorCode:
                            {
                                int code = 0;
                                // The bus error code is shown as hex text through IntToHexString.
                                if (_Motion.BusGetAxisErrorCode(axis, ref code) == MotionControllerResult.Success)
                                    txt = MotionFormUtil.IntToHexString(code, 4);
                            }
                            break;
                    }

                    DataGridViewCell cell = dataGridView1.Rows[axis].Cells[i + 1];
                    // Only changed text is written to the cell.
                    if (!object.Equals(cell.Value, txt))
                        cell.Value = txt;
                }

                // Remembered for the next call's speed; _LastTime advances once per pass, after
                // all axes.
                _LastEncPos[axis] = encpos;
            }
            _LastTime = now;
        }

        /// <summary>
        /// Text for the motion status column. It is the run mode name when the mode can be read and
        /// has a non-empty name. Otherwise it comes from IsMoving as moving or stopped, and if that
        /// also fails it is --.
        /// </summary>
        private string GetMotionStatus(int axis)
        {
            AxisRunModes mode = AxisRunModes.Idle;
            if (_Motion.GetAxisRunMode(axis, ref mode) == MotionControllerResult.Success)
            {
                string txt = MotionControllerBase.RunModeToString(mode);
                // An empty name falls through to the IsMoving check instead of leaving a blank
                // cell.
                if (!string.IsNullOrEmpty(txt))
                    return txt;
            }

            bool moving = false;
            if (_Motion.IsMoving(axis, ref moving) == MotionControllerResult.Success)
            {
                return moving ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_12", "运动中")
                    : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel_13", "停止");
            }
            return "--";
        }
    }
}
