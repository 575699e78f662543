/*
 * Keeps a set of named, coloured curves and draws them as one auto-scaled time chart. AddData
 * registers a curve, AppendData feeds it samples up to a fixed cap, and the DrawBackground and
 * DrawGraphic overrides redraw everything from the stored points. DrawGraphic derives one shared
 * X/Y range from the enabled curves and draws a dotted grid with labels, a zero line, a
 * thinned-out polyline per curve and a legend row. AddData, ClearDatas, ClearPoints, AppendData
 * and DrawGraphic all lock the _Datas list, so a sample cannot be appended while a frame is being
 * computed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using DY.Drawing;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 运动曲线绘制器
    /// </summary>
    public class MotionCurveDrawer
        : Graphic2DDrawer
    {
        /// <summary>
        /// 曲线数据
        /// </summary>
        public class DataItem
        {
            private string _Name = "";
            private bool _Enabled = true;
            private Color _Color = Color.Red;
            /// <summary>
            /// The list instance never changes. Callers fill and empty it in place, and the drawer
            /// does so only under its _Datas lock.
            /// </summary>
            private List<PointF> _Points = new List<PointF>();

            /// <summary>
            /// 曲线名称
            /// </summary>
            public string Name
            {
                get { return _Name; }
                set { _Name = value; }
            }

            /// <summary>
            /// 是否显示
            /// </summary>
            public bool Enabled
            {
                get { return _Enabled; }
                set { _Enabled = value; }
            }

            /// <summary>
            /// 曲线颜色
            /// </summary>
            public Color Color
            {
                get { return _Color; }
                set { _Color = value; }
            }

            /// <summary>
            /// 采样点(X 为时间 s，Y 为数值)
            /// </summary>
            public List<PointF> Points
            {
                get { return _Points; }
            }
        }

        /// <summary>
        /// 每条曲线最大保存点数
        /// </summary>
        private int _DataMaxNum = 100000;

        /// <summary>
        /// 曲线集
        /// </summary>
        private List<DataItem> _Datas = new List<DataItem>();

        /// <summary>
        /// 曲线集
        /// </summary>
        public List<DataItem> Datas
        {
            // Returns the live list, not a copy. Code that uses this reference directly is outside
            // the locking done by the other members.
            get { return _Datas; }
        }

        /// <summary>
        /// 增加一条曲线，颜色按序号取自配置
        /// </summary>
        public DataItem AddData(string name, bool enabled)
        {
            DataItem data = new DataItem();
            data.Name = name;
            data.Enabled = enabled;
            lock (_Datas)
            {
                // The colour index is the curve count before the add, so curves get colours 0, 1,
                // 2… in order. Because the count is read and the curve added under the same lock,
                // two adds cannot get the same index.
                data.Color = MotionContext.Config.GetCurveColor(_Datas.Count);
                _Datas.Add(data);
            }
            return data;
        }

        /// <summary>
        /// 删除全部曲线
        /// </summary>
        public void ClearDatas()
        {
            lock (_Datas)
            {
                // After clearing, colour numbering restarts at 0. AppendData indices then refer
                // only to curves added afterwards.
                _Datas.Clear();
            }
        }

        /// <summary>
        /// 清除全部曲线的采样点
        /// </summary>
        public void ClearPoints()
        {
            lock (_Datas)
            {
                foreach (DataItem data in _Datas)
                {
                    data.Points.Clear();
                }
            }
        }

        /// <summary>
        /// 向指定曲线追加一个采样点，超过最大点数时丢弃最早的点
        /// </summary>
        public void AppendData(int index, double x, double y)
        {
            lock (_Datas)
            {
                // An index with no matching curve is ignored silently.
                if (index < 0 || index >= _Datas.Count)
                    return;
                List<PointF> points = _Datas[index].Points;
                // At the 100000-point cap the oldest point is removed before the new one is added.
                // The count therefore stays at 100000 and the chart scrolls forward in time.
                if (points.Count >= _DataMaxNum)
                {
                    points.RemoveAt(0);
                }
                points.Add(new PointF((float)x, (float)y));
            }
        }

        /// <summary>
        /// 绘制背景
        /// </summary>
        protected override void DrawBackground(Graphics g)
        {
            g.Clear(MotionContext.Config.CurveBackColor);
        }

        /// <summary>
        /// 绘制网格、刻度、曲线和图例
        /// </summary>
        protected override void DrawGraphic(Graphics g)
        {
            MotionConfig config = MotionContext.Config;

            int width = 0;
            int height = 0;
            // The base drawer fills width and height with the current canvas size.
            this.GetCanvasSize(ref width, ref height);

            //绘图区域
            RectangleF rc = new RectangleF(70, 20, width - 80, height - 40);
            // The margins leave 70 px on the left for Y labels, 20 px at the top for the legend
            // and 20 px at the bottom for X labels. For example, a 400×300 canvas gives a plot
            // area of 320×260 at (70,20). Smaller canvases are not drawn.
            if (rc.Width <= 10 || rc.Height <= 10)
                return;

            // The lock is held for the whole frame, so AppendData callers wait until drawing
            // finishes.
            lock (_Datas)
            {
                //显示曲线的范围
                double xmin = double.MaxValue, xmax = double.MinValue;
                double ymin = double.MaxValue, ymax = double.MinValue;
                foreach (DataItem data in _Datas)
                {
                    if (!data.Enabled)
                        continue;
                    foreach (PointF p in data.Points)
                    {
                        xmin = Math.Min(xmin, p.X);
                        xmax = Math.Max(xmax, p.X);
                        ymin = Math.Min(ymin, p.Y);
                        ymax = Math.Max(ymax, p.Y);
                    }
                }
                // When no enabled curve has points, the chart falls back to a range of 0..1 s by
                // -1..1.
                if (xmin > xmax)
                {
                    xmin = 0;
                    xmax = 1;
                    ymin = -1;
                    ymax = 1;
                }
                // A single time value would make the scale divide by zero, so the X span is
                // widened to 1.
                if (xmax - xmin < 1e-6)
                {
                    xmax = xmin + 1;
                }
                if (ymax - ymin < 1e-6)
                {
                    // A flat curve is padded by 10% of its value, but by at least 1. For example,
                    // all y=50 gives 45..55, and all y=0 gives -1..1.
                    double pad = Math.Max(Math.Abs(ymax) * 0.1, 1);
                    ymin -= pad;
                    ymax += pad;
                }
                else
                {
                    // Otherwise 5% is added on each side. For example, a 0..100 range becomes
                    // -5..105.
                    double pad = (ymax - ymin) * 0.05;
                    ymin -= pad;
                    ymax += pad;
                }

                // Pixels per unit. ToScreen and the zero line both use these scales.
                double sx = rc.Width / (xmax - xmin);
                double sy = rc.Height / (ymax - ymin);

                //网格和刻度
                using (Pen gridPen = new Pen(config.CurveGridColor))
                using (Brush textBrush = new SolidBrush(config.CurveForeColor))
                using (Font font = new Font(FontFamily.GenericSansSerif, 8))
                {
                    gridPen.DashStyle = DashStyle.Dot;
                    // There are ten vertical divisions, with a time label (suffix "s") on every
                    // second line, giving six labels in total.
                    for (int i = 0; i <= 10; i++)
                    {
                        float x = rc.Left + rc.Width * i / 10;
                        g.DrawLine(gridPen, x, rc.Top, x, rc.Bottom);
                        if (i % 2 == 0)
                        {
                            g.DrawString((xmin + (xmax - xmin) * i / 10).ToString("0.###") + "s", font, textBrush, x - 10, rc.Bottom + 2);
                        }
                    }
                    // There are eight horizontal divisions, each labelled in the left margin.
                    for (int i = 0; i <= 8; i++)
                    {
                        float y = rc.Bottom - rc.Height * i / 8;
                        g.DrawLine(gridPen, rc.Left, y, rc.Right, y);
                        g.DrawString((ymin + (ymax - ymin) * i / 8).ToString("0.###"), font, textBrush, 2, y - 6);
                    }

                    //零线
                    if (ymin < 0 && ymax > 0)
                    {
                        // This is ToScreen's Y formula for value 0: Bottom − (0 − ymin)·sy.
                        float y0 = (float)(rc.Bottom + ymin * sy);
                        using (Pen zeroPen = new Pen(config.CurveZeroColor))
                        {
                            g.DrawLine(zeroPen, rc.Left, y0, rc.Right, y0);
                        }
                    }

                    //曲线，点数多于区域宽度两倍时抽点
                    float legendX = rc.Left;
                    foreach (DataItem data in _Datas)
                    {
                        if (!data.Enabled)
                            continue;

                        int count = data.Points.Count;
                        if (count > 0)
                        {
                            // The stride keeps at most about two samples per pixel of plot width.
                            // For example, 100000 points in a 320 px area gives 100000/640 = 156,
                            // while fewer than 1280 points gives a step of 1. Because rc.Width is
                            // over 10 here, the divisor is never zero.
                            int step = Math.Max(1, count / ((int)rc.Width * 2));
                            List<PointF> ps = new List<PointF>();
                            for (int j = 0; j < count; j += step)
                            {
                                ps.Add(ToScreen(rc, data.Points[j], xmin, ymin, sx, sy));
                            }
                            // The last sample is added when the stride skipped it, so the line
                            // always reaches the newest point. For example, with count 1001 and
                            // step 3, index 1000 is not a multiple of 3 and is added.
                            if ((count - 1) % step != 0)
                            {
                                ps.Add(ToScreen(rc, data.Points[count - 1], xmin, ymin, sx, sy));
                            }
                            using (Pen pen = new Pen(data.Color))
                            {
                                // DrawLines needs at least two points, so a lone sample is shown
                                // as a 2×2 square.
                                if (ps.Count > 1)
                                    g.DrawLines(pen, ps.ToArray());
                                else
                                    g.DrawRectangle(pen, ps[0].X - 1, ps[0].Y - 1, 2, 2);
                            }
                        }

                        //图例
                        using (Brush brush = new SolidBrush(data.Color))
                        {
                            // Every enabled curve gets a legend entry, even one with no points.
                            // Entries are laid out left to right, 8 px apart.
                            g.DrawString(data.Name, font, brush, legendX, 2);
                            legendX += g.MeasureString(data.Name, font).Width + 8;
                        }
                    }
                }
            }
        }

        private static PointF ToScreen(RectangleF rc, PointF p, double xmin, double ymin, double sx, double sy)
        {
            // Screen Y is flipped because pixel rows grow downward. Value ymin lands on rc.Bottom.
            return new PointF((float)(rc.Left + (p.X - xmin) * sx), (float)(rc.Bottom - (p.Y - ymin) * sy));
        }
    }
}
