/*
 * Plots each axis's commanded position (P) and encoder position (E) over time. InitCurves rebuilds
 * the curve list from the controller's axis count and caches that count. Sample then appends one
 * point per curve, using the cached count so its indexes match the curves that exist.
 */
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 位置曲线：每轴的指令位置(P)和编码器位置(E)随时间的曲线
    /// </summary>
    public class MotionCurvePositionForm : MotionCurve2DFormBase
    {
        /// <summary>
        /// 曲线对应的轴数
        /// </summary>
        private int _AxisNum = 0;

        public MotionCurvePositionForm()
        {
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionCurvePositionForm_1", "位置曲线");
        }

        /// <summary>
        /// 每轴两条曲线，编码器曲线默认隐藏
        /// </summary>
        protected override void InitCurves()
        {
            this.CurvePanel.Drawer.ClearDatas();
            // With no controller the count is 0, so no curves are added and Sample's loop does
            // nothing.
            _AxisNum = this.Motion == null ? 0 : this.Motion.AxisFeature.AxisNum;
            for (int i = 0; i < _AxisNum; i++)
            {
                this.CurvePanel.Drawer.AddData("P" + i, true);
            }
            for (int i = 0; i < _AxisNum; i++)
            {
                this.CurvePanel.Drawer.AddData("E" + i, false);
            }
            this.CurvePanel.Drawer.Draw();
        }

        protected override void Sample(MotionControllerBase motion, double time)
        {
            for (int i = 0; i < _AxisNum; i++)
            {
                double pos = 0;
                if (motion.GetPosition(i, ref pos) == MotionControllerResult.Success)
                {
                    this.CurvePanel.Drawer.AppendData(i, time, pos);
                }
                double enc = 0;
                if (motion.GetEncoderPosition(i, ref enc) == MotionControllerResult.Success)
                {
                    // Encoder curves are added after all P curves. With 4 axes, axis 2's encoder
                    // point goes to index 4 + 2 = 6. A failed read skips only that one point.
                    this.CurvePanel.Drawer.AppendData(_AxisNum + i, time, enc);
                }
            }
        }
    }
}
