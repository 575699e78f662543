/*
 * Plots one curve per axis against a shared scale inside a user control. AxisNum allocates an
 * empty point list per axis, and AppendData adds points that OnPaint later reads. Each change
 * normally triggers a repaint, but between BeginAppend and EndAppend the _IsAppending flag holds
 * repaints back until EndAppend's single Invalidate. OnPaint computes one range over all axes,
 * draws a frame, title and min/max labels, then draws each axis's polyline in the configured
 * colour for its index.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// PVT曲线预览控件，按轴绘制数据随时间的曲线
    /// </summary>
    public class PVTCurveViewControl : UserControl
    {
        private string _Title = "";
        private string _XUnit = "";
        private string _YUnit = "";
        /// <summary>
        /// The array starts empty, so AxisNum is 0 and AppendData ignores every axis until AxisNum
        /// is set.
        /// </summary>
        private List<PointF>[] _Datas = new List<PointF>[0];
        private bool _IsAppending = false;

        /// <summary>
        /// 初始化
        /// </summary>
        public PVTCurveViewControl()
        {
            // With ResizeRedraw, the whole plot is repainted on every resize, and double buffering
            // keeps that from flickering.
            this.DoubleBuffered = true;
            this.BackColor = Color.White;
            this.ResizeRedraw = true;
        }

        /// <summary>
        /// 标题
        /// </summary>
        public string Title
        {
            get { return _Title; }
            set { _Title = value; Invalidate(); }
        }

        /// <summary>
        /// X轴单位
        /// </summary>
        public string XUnit
        {
            get { return _XUnit; }
            set { _XUnit = value; Invalidate(); }
        }

        /// <summary>
        /// Y轴单位
        /// </summary>
        public string YUnit
        {
            get { return _YUnit; }
            set { _YUnit = value; Invalidate(); }
        }

        /// <summary>
        /// 轴数，每轴一条曲线；重设时清除数据
        /// </summary>
        public int AxisNum
        {
            get { return _Datas.Length; }
            set
            {
                // Negative values become 0. Every set replaces all lists, discarding existing
                // points even when the count is unchanged.
                _Datas = new List<PointF>[Math.Max(0, value)];
                for (int i = 0; i < _Datas.Length; i++)
                {
                    _Datas[i] = new List<PointF>();
                }
                Invalidate();
            }
        }

        /// <summary>
        /// 获取某轴的曲线数据
        /// </summary>
        public IList<PointF> GetData(int axis)
        {
            // Returns a read-only wrapper over the live list. An axis outside 0..AxisNum−1 throws
            // from the array index.
            return _Datas[axis].AsReadOnly();
        }

        /// <summary>
        /// 清除所有曲线数据
        /// </summary>
        public void ClearData()
        {
            foreach (List<PointF> data in _Datas)
            {
                data.Clear();
            }
            // During a batch, the repaint is left to EndAppend.
            if (!_IsAppending) Invalidate();
        }

        /// <summary>
        /// 开始批量添加数据，期间不重绘
        /// </summary>
        public void BeginAppend()
        {
            _IsAppending = true;
        }

        /// <summary>
        /// 添加一个数据点
        /// </summary>
        public void AppendData(int axis, double x, double y)
        {
            // An axis with no matching list is ignored silently.
            if (axis < 0 || axis >= _Datas.Length) return;
            _Datas[axis].Add(new PointF((float)x, (float)y));
            if (!_IsAppending) Invalidate();
        }

        /// <summary>
        /// 结束批量添加数据并重绘
        /// </summary>
        public void EndAppend()
        {
            // The flag is a plain bool, so calls do not nest: one EndAppend ends any number of
            // BeginAppend calls.
            _IsAppending = false;
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;

            // Bounds are taken over every axis together, so all curves share one scale.
            float xmin = float.MaxValue, xmax = float.MinValue, ymin = float.MaxValue, ymax = float.MinValue;
            foreach (List<PointF> data in _Datas)
            {
                foreach (PointF p in data)
                {
                    xmin = Math.Min(xmin, p.X); xmax = Math.Max(xmax, p.X);
                    ymin = Math.Min(ymin, p.Y); ymax = Math.Max(ymax, p.Y);
                }
            }
            // With no points at all, both axes default to 0..1.
            if (xmin > xmax) { xmin = 0; xmax = 1; ymin = 0; ymax = 1; }
            if (xmax - xmin < 1e-9) xmax = xmin + 1;
            // A flat Y range is widened by 1 on each side. For example, all y=5 gives 4..6.
            if (ymax - ymin < 1e-9) { ymax += 1; ymin -= 1; }

            // Plot area: left margin for the Y labels, top margin for the title.
            Rectangle area = new Rectangle(60, 20, Math.Max(10, Width - 70), Math.Max(10, Height - 40));
            using (Pen axisPen = new Pen(Color.Gray))
            {
                g.DrawRectangle(axisPen, area);
            }
            using (Brush brush = new SolidBrush(ForeColor))
            {
                // The title is drawn with the Y unit in brackets, for example "Pos (mm)".
                g.DrawString(string.Format("{0} ({1})", _Title, _YUnit), Font, brush, 60, 3);
                g.DrawString(ymax.ToString("0.###"), Font, brush, 2, area.Top);
                g.DrawString(ymin.ToString("0.###"), Font, brush, 2, area.Bottom - Font.Height);
                g.DrawString(xmin.ToString("0.###"), Font, brush, area.Left, area.Bottom + 2);
                string right = xmax.ToString("0.###") + " " + _XUnit;
                // The X maximum and its unit are measured so the label ends flush with the plot's
                // right edge.
                g.DrawString(right, Font, brush, area.Right - g.MeasureString(right, Font).Width, area.Bottom + 2);
            }

            for (int i = 0; i < _Datas.Length; i++)
            {
                List<PointF> data = _Datas[i];
                // Axes with fewer than two points draw nothing, because DrawLines needs at least
                // two points.
                if (data.Count < 2) continue;
                PointF[] pts = new PointF[data.Count];
                for (int k = 0; k < data.Count; k++)
                {
                    pts[k] = new PointF(area.Left + (data[k].X - xmin) / (xmax - xmin) * area.Width,
                        area.Bottom - (data[k].Y - ymin) / (ymax - ymin) * area.Height);
                }
                // Colours follow the axis index from the configuration. Blue is used when no
                // configuration is loaded.
                using (Pen pen = new Pen(MotionContext.Config != null ? MotionContext.Config.GetCurveColor(i) : Color.Blue))
                {
                    g.DrawLines(pen, pts);
                }
            }
        }
    }
}
