/*
 * Plots each axis's speed over time, optionally followed by the output of every DA channel.
 * InitCurves caches the axis and DA counts and adds the V curves first, then the DA curves. Sample
 * reads using those cached counts, so its indexes stay aligned with the curves. Changing DAEnabled
 * rebuilds the list.
 */
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 速度曲线：每轴的速度(V)随时间的曲线，DAEnabled 时加上每个 DA 通道的输出(DA)
    /// </summary>
    public class MotionCurveSpeedForm : MotionCurve2DFormBase
    {
        private bool _DAEnabled = false;

        /// <summary>
        /// 曲线对应的轴数
        /// </summary>
        private int _AxisNum = 0;

        /// <summary>
        /// 曲线对应的 DA 通道数
        /// </summary>
        private int _DANum = 0;

        /// <summary>
        /// 是否显示 DA 输出曲线
        /// </summary>
        public bool DAEnabled
        {
            get { return _DAEnabled; }
            set
            {
                // Setting the same value does nothing. Otherwise Stop is called before the flag
                // changes, and InitCurves rebuilds the list so the DA curves appear or vanish.
                if (_DAEnabled != value)
                {
                    Stop();
                    _DAEnabled = value;
                    InitCurves();
                }
            }
        }

        public MotionCurveSpeedForm()
        {
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionCurveSpeedForm_1", "速度曲线");
        }

        protected override void InitCurves()
        {
            this.CurvePanel.Drawer.ClearDatas();
            _AxisNum = this.Motion == null ? 0 : this.Motion.AxisFeature.AxisNum;
            // The DA count is 0 when there is no controller or DAEnabled is false, which leaves
            // Sample's DA loop empty.
            _DANum = (this.Motion == null || !_DAEnabled) ? 0 : this.Motion.DAFeature.Num;
            for (int i = 0; i < _AxisNum; i++)
            {
                this.CurvePanel.Drawer.AddData("V" + i, true);
            }
            for (int i = 0; i < _DANum; i++)
            {
                this.CurvePanel.Drawer.AddData("DA" + i, true);
            }
            this.CurvePanel.Drawer.Draw();
        }

        protected override void Sample(MotionControllerBase motion, double time)
        {
            for (int i = 0; i < _AxisNum; i++)
            {
                double speed = 0;
                if (motion.GetSpeed(i, ref speed) == MotionControllerResult.Success)
                {
                    this.CurvePanel.Drawer.AppendData(i, time, speed);
                }
            }
            for (int i = 0; i < _DANum; i++)
            {
                double vout = 0;
                if (motion.DAGetOutput(i, ref vout) == MotionControllerResult.Success)
                {
                    // DA curves follow the V curves. With 4 axes, channel 1 goes to index 4 + 1 =
                    // 5. A failed read skips only that point.
                    this.CurvePanel.Drawer.AppendData(_AxisNum + i, time, vout);
                }
            }
        }
    }
}
