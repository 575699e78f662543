// Stand-in for the DY drawing library (DY.Drawing): the 3-D drawer base that Graphic3DViewControl
// shows. A plain parallel projection (an isometric 3-D view or one of the XY/YZ/ZX planes) fits the
// range given by GetGraphicSize into the canvas; a small axis cross marks the directions.
using System;
using System.Collections.Generic;
using System.Drawing;
using DY.Drawing.Graphic3DEntities;

namespace DY.Drawing
{
    /// <summary>
    /// 三维视图方向
    /// </summary>
    public enum Graphic3DViews
    {
        View3D,
        XY,
        YZ,
        ZX,
    }

    /// <summary>
    /// 三维绘制器
    /// </summary>
    public class Graphic3DDrawer : GraphicDrawer
    {
        private const int Margin = 20;

        private static readonly double Cos30 = Math.Cos(Math.PI / 6);

        private Color _AxisColor = Color.White;

        private Graphic3DViews _View = Graphic3DViews.View3D;

        /// <summary>
        /// 当前投影：屏幕 X = _OffsetX + (u - _UMin) * _Scale，屏幕 Y = _OffsetY - (v - _VMin) * _Scale
        /// </summary>
        private double _Scale = 1;
        private double _UMin = 0;
        private double _VMin = 0;
        private double _OffsetX = 0;
        private double _OffsetY = 0;

        /// <summary>
        /// 坐标轴颜色
        /// </summary>
        public Color AxisColor
        {
            get { return _AxisColor; }
            set { _AxisColor = value; }
        }

        /// <summary>
        /// 视图方向
        /// </summary>
        public Graphic3DViews View
        {
            get { return _View; }
            set { _View = value; }
        }

        protected override void Render(Graphics g)
        {
            DrawBackground(g);

            int width = 0;
            int height = 0;
            GetCanvasSize(ref width, ref height);

            double xmin = 0, xmax = 0, ymin = 0, ymax = 0, zmin = 0, zmax = 0;
            GetGraphicSize(ref xmin, ref xmax, ref ymin, ref ymax, ref zmin, ref zmax);
            Fit(width, height, xmin, xmax, ymin, ymax, zmin, zmax);

            DrawAxis(g, height);
            DrawGraphic(g);
        }

        /// <summary>
        /// 获取图形范围
        /// </summary>
        protected virtual void GetGraphicSize(ref double xmin, ref double xmax, ref double ymin, ref double ymax, ref double zmin, ref double zmax)
        {
        }

        /// <summary>
        /// 绘制折线。A sampling thread may append to the list (or drop its first point when it is
        /// full) while this draws: the points it holds when drawing begins are drawn, as far as
        /// they can still be read.
        /// </summary>
        protected void DrawPoint3DList(Graphics g, Pen pen, List<Point3D> points)
        {
            List<PointF> ps = new List<PointF>();
            try
            {
                for (int i = 0, count = points.Count; i < count; i++)
                {
                    // A point just being appended may not be stored yet.
                    Point3D p = points[i];
                    if (p != null)
                        ps.Add(ToScreen(p.X, p.Y, p.Z));
                }
            }
            catch (ArgumentOutOfRangeException)
            {
                // The list dropped its first point while it was read.
            }
            if (ps.Count == 1)
            {
                DrawPoint(g, pen.Color, ps[0]);
                return;
            }
            if (ps.Count > 1)
                g.DrawLines(pen, ps.ToArray());
        }

        /// <summary>
        /// 绘制一个点
        /// </summary>
        protected void DrawPoint3D(Graphics g, Color color, Point3D pt)
        {
            DrawPoint(g, color, ToScreen(pt.X, pt.Y, pt.Z));
        }

        private static void DrawPoint(Graphics g, Color color, PointF p)
        {
            using (Brush brush = new SolidBrush(color))
            {
                g.FillEllipse(brush, p.X - 3, p.Y - 3, 6, 6);
            }
        }

        private void Project(double x, double y, double z, out double u, out double v)
        {
            switch (_View)
            {
                case Graphic3DViews.XY:
                    u = x;
                    v = y;
                    break;
                case Graphic3DViews.YZ:
                    u = y;
                    v = z;
                    break;
                case Graphic3DViews.ZX:
                    u = z;
                    v = x;
                    break;
                default:
                    u = (x - y) * Cos30;
                    v = z + (x + y) * 0.5;
                    break;
            }
        }

        private PointF ToScreen(double x, double y, double z)
        {
            double u, v;
            Project(x, y, z, out u, out v);
            return new PointF((float)(_OffsetX + (u - _UMin) * _Scale), (float)(_OffsetY - (v - _VMin) * _Scale));
        }

        /// <summary>
        /// 使范围的投影居中并充满画布
        /// </summary>
        private void Fit(int width, int height, double xmin, double xmax, double ymin, double ymax, double zmin, double zmax)
        {
            double umin = double.MaxValue, umax = double.MinValue;
            double vmin = double.MaxValue, vmax = double.MinValue;
            for (int i = 0; i < 8; i++)
            {
                double u, v;
                Project((i & 1) == 0 ? xmin : xmax, (i & 2) == 0 ? ymin : ymax, (i & 4) == 0 ? zmin : zmax, out u, out v);
                umin = Math.Min(umin, u);
                umax = Math.Max(umax, u);
                vmin = Math.Min(vmin, v);
                vmax = Math.Max(vmax, v);
            }

            double du = umax - umin;
            double dv = vmax - vmin;
            double w = Math.Max(width - 2 * Margin, 1);
            double h = Math.Max(height - 2 * Margin, 1);
            double scale = double.MaxValue;
            if (du > 0)
                scale = Math.Min(scale, w / du);
            if (dv > 0)
                scale = Math.Min(scale, h / dv);
            if (scale == double.MaxValue)
                scale = 1;

            _Scale = scale;
            _UMin = umin;
            _VMin = vmin;
            _OffsetX = (width - du * scale) / 2;
            _OffsetY = height - (height - dv * scale) / 2;
        }

        /// <summary>
        /// 在左下角绘制坐标轴方向
        /// </summary>
        private void DrawAxis(Graphics g, int height)
        {
            string[] names = { "X", "Y", "Z" };
            PointF origin = new PointF(Margin + 10, height - Margin - 10);
            using (Pen pen = new Pen(_AxisColor))
            using (Brush brush = new SolidBrush(_AxisColor))
            using (Font font = new Font(FontFamily.GenericSansSerif, 8))
            {
                for (int i = 0; i < 3; i++)
                {
                    double u, v;
                    Project(i == 0 ? 1 : 0, i == 1 ? 1 : 0, i == 2 ? 1 : 0, out u, out v);
                    double len = Math.Sqrt(u * u + v * v);
                    if (len < 1e-9)
                        continue;
                    PointF end = new PointF(origin.X + (float)(u / len * 25), origin.Y - (float)(v / len * 25));
                    g.DrawLine(pen, origin, end);
                    g.DrawString(names[i], font, brush, end);
                }
            }
        }
    }
}
