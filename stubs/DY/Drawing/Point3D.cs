// Stand-in for the DY drawing library (DY.Drawing.Graphic3DEntities): a point in space.
using System;

namespace DY.Drawing.Graphic3DEntities
{
    /// <summary>
    /// 三维坐标点
    /// </summary>
    public class Point3D
    {
        private double _X = 0;
        private double _Y = 0;
        private double _Z = 0;

        public double X
        {
            get { return _X; }
        }

        public double Y
        {
            get { return _Y; }
        }

        public double Z
        {
            get { return _Z; }
        }

        public Point3D(double x, double y, double z)
        {
            _X = x;
            _Y = y;
            _Z = z;
        }

        /// <summary>
        /// 到另一点的距离
        /// </summary>
        public double DistanceTo(Point3D pt)
        {
            double dx = pt.X - _X;
            double dy = pt.Y - _Y;
            double dz = pt.Z - _Z;
            return Math.Sqrt(dx * dx + dy * dy + dz * dz);
        }
    }
}
