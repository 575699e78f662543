/*
 * Records a trace file on the controller and plots it as curves. InitCurves picks the axes and
 * creates curves per axis in the order P, V and, when feedback is enabled, E and EV, so a curve's
 * index is its axis position times 2 or 4 plus an offset. Start ends any running trace, then
 * begins recording with either the command source or both sources, and clears and redraws. Stop
 * uploads one data collection per recorded axis and appends its points by that index layout. Start
 * does nothing until InitCurves has filled _Axises.
 */
using System.Collections.Generic;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 轨迹记录分析：Start 让控制卡开始记录轨迹文件，Stop 停止记录并上传，
    /// 画出每轴的指令位置(P)、指令速度(V)以及反馈位置(E)、反馈速度(EV)
    /// </summary>
    public class MotionTraceFileForm : MotionCurve2DFormBase
    {
        /// <summary>
        /// 正在记录的轴
        /// </summary>
        private List<int> _Axises = new List<int>();

        /// <summary>
        /// 是否正在记录
        /// </summary>
        private bool _IsTracing = false;

        public MotionTraceFileForm()
        {
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTraceFileForm_1", "轨迹记录分析");
        }

        /// <summary>
        /// 记录的轴：固定三轴的卡为设置中的 X/Y/Z 轴，其余为全部轴
        /// </summary>
        protected override void InitCurves()
        {
            // Clears the curves and the axis list together so a rebuild never keeps stale axes.
            this.CurvePanel.Drawer.ClearDatas();
            _Axises.Clear();

            MotionControllerBase motion = this.Motion;
            if (motion != null && motion.TraceFeature.Enabled)
            {
                // For this trace type the axes are the configured path X, Y and Z axes, in that
                // order.
                if (motion.TraceFeature.TraceFileType == MotionControllerBase.FeatureTrace.TraceFileTypes.AxisXYZ)
                {
                    MotionConfig config = MotionContext.Config;
                    _Axises.Add(config.PathAxisX);
                    _Axises.Add(config.PathAxisY);
                    _Axises.Add(config.PathAxisZ);
                }
                else
                {
                    // Otherwise every axis from 0 up to AxisNum-1 is recorded.
                    for (int i = 0; i < motion.AxisFeature.AxisNum; i++)
                    {
                        _Axises.Add(i);
                    }
                }

                bool feedback = motion.TraceFeature.TraceFileFeedbackDataEnabled;
                foreach (int axis in _Axises)
                {
                    // For axis 3 this creates "P3" and "V3", plus "E3" and "EV3" when feedback is
                    // enabled.
                    this.CurvePanel.Drawer.AddData("P" + axis, true);
                    this.CurvePanel.Drawer.AddData("V" + axis, false);
                    if (feedback)
                    {
                        this.CurvePanel.Drawer.AddData("E" + axis, false);
                        this.CurvePanel.Drawer.AddData("EV" + axis, false);
                    }
                }
            }
            this.CurvePanel.Drawer.Draw();
        }

        /// <summary>
        /// 开始记录
        /// </summary>
        public override void Start()
        {
            // A running trace is first stopped and uploaded; when idle this returns at once.
            Stop();

            MotionControllerBase motion = this.Motion;
            if (motion == null || !motion.IsConnected || _Axises.Count <= 0)
                return;

            TraceFileSources source = motion.TraceFeature.TraceFileFeedbackDataEnabled ? TraceFileSources.Both : TraceFileSources.Cmd;
            if (motion.TraceFileStart(_Axises, source) == MotionControllerResult.Success)
            {
                // Tracing is marked only on success, so Stop uploads only after a trace that
                // actually started.
                _IsTracing = true;
                ClearCurves();
                DrawCurves();
            }
        }

        /// <summary>
        /// 停止记录，上传并绘制
        /// </summary>
        public override void Stop()
        {
            if (!_IsTracing)
                return;
            // The flag is cleared before the controller calls, so a failed upload still leaves the
            // form idle.
            _IsTracing = false;

            MotionControllerBase motion = this.Motion;
            motion.TraceFileStop();

            List<MotionControllerBase.TraceFileDataCollection> datas = new List<MotionControllerBase.TraceFileDataCollection>();
            if (motion.TraceFileUpload(_Axises.Count, datas) != MotionControllerResult.Success)
                return;

            int perAxis = motion.TraceFeature.TraceFileFeedbackDataEnabled ? 4 : 2;
            // The loop stops at the shorter of the uploaded and recorded axis counts.
            for (int j = 0; j < datas.Count && j < _Axises.Count; j++)
            {
                // j is the axis's position in _Axises, not its number; with XYZ axes 4, 5 and 6
                // and feedback on, axis 5 is j=1 and fills curves 4 to 7.
                int index = j * perAxis;
                foreach (MotionControllerBase.TraceFileDataItem item in datas[j])
                {
                    this.CurvePanel.Drawer.AppendData(index, item.Time, item.Pos);
                    this.CurvePanel.Drawer.AppendData(index + 1, item.Time, item.Speed);
                    if (perAxis == 4)
                    {
                        this.CurvePanel.Drawer.AppendData(index + 2, item.Time, item.FeedbackPos);
                        this.CurvePanel.Drawer.AppendData(index + 3, item.Time, item.FeedbackSpeed);
                    }
                }
            }
            DrawCurves();
        }
    }
}
