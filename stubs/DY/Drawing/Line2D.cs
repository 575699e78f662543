// Stand-in for the DY drawing library (DY.Drawing.Graphic2DEntities): a plane line segment.
using System;

namespace DY.Drawing.Graphic2DEntities
{
    /// <summary>
    /// 二维直线
    /// </summary>
    public class Line2D
    {
        /// <summary>
        /// 两点间长度
        /// </summary>
        public static double GetLength(double x1, double y1, double x2, double y2)
        {
            double dx = x2 - x1;
            double dy = y2 - y1;
            return Math.Sqrt(dx * dx + dy * dy);
        }
    }
}
