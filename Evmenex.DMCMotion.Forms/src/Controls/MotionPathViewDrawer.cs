/*
 * Keeps three point lists for a 3D motion view (a commanded path, a feedback path and a theory
 * path) and draws them over a background coloured from MotionContext.Config. Callers push points
 * one at a time through the Append methods. The commanded and feedback appends drop near-duplicate
 * points and widen running min/max bounds, while theory appends are stored as given. Each list is
 * capped and drops its oldest point when full. The base drawer asks GetGraphicSize for the drawing
 * extents, which come from the commanded path's bounds only, and calls DrawBackground and
 * DrawGraphic to paint; ClearPath resets everything and redraws.
 */
using System;
using System.Collections.Generic;
using DY.Drawing;
using DY.Drawing.Graphic3DEntities;
using System.Drawing;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 运动路径绘制器
    /// </summary>
    public class MotionPathViewDrawer
        : Graphic3DDrawer
    {
        /// <summary>
        /// 运动路径是否可见
        /// </summary>
        public bool PathVisible
        {
            // Only DrawGraphic reads this flag, so a change shows on the next draw; setting it
            // does not redraw by itself. It also controls the yellow current-position marker.
            get { return _PathVisible; }
            set { _PathVisible = value; }
        }

        /// <summary>
        /// 反馈运动路径是否可见
        /// </summary>
        public bool FeedbackPathVisible
        {
            // Defaults to false, so feedback points are stored but not drawn until this is set.
            get { return _FeedbackPathVisible; }
            set { _FeedbackPathVisible = value; }
        }

        /// <summary>
        /// 理论运动路径是否可见
        /// </summary>
        public bool TheoryPathVisible
        {
            // Defaults to false like the feedback flag; theory points are still collected while
            // hidden.
            get { return _TheoryPathVisible; }
            set { _TheoryPathVisible = value; }
        }

        /// <summary>
        /// 记录绘图 X 最小值
        /// </summary>
        private double _XMin = 0;

        /// <summary>
        /// 记录绘图 X 最大值
        /// </summary>
        private double _XMax = 0;

        /// <summary>
        /// 记录绘图 Y 最小值
        /// </summary>
        private double _YMin = 0;

        /// <summary>
        /// 记录绘图 Y 最大值
        /// </summary>
        private double _YMax = 0;

        /// <summary>
        /// 记录绘图 Z 最小值
        /// </summary>
        private double _ZMin = 0;

        /// <summary>
        /// 记录绘图 Z 最大值
        /// </summary>
        private double _ZMax = 0;

        /// <summary>
        /// 记录反馈的 X 最小值
        /// </summary>
        private double _FeedbackXMin = 0;

        /// <summary>
        /// 记录反馈的 X 最大值
        /// </summary>
        private double _FeedbackXMax = 0;

        /// <summary>
        /// 反馈的 Y 最小值
        /// </summary>
        private double _FeedbackYMin = 0;

        /// <summary>
        /// 反馈的 Y 最大值
        /// </summary>
        private double _FeedbackYMax = 0;

        /// <summary>
        /// 反馈的 Z 最小值
        /// </summary>
        private double _FeedbackZMin = 0;

        /// <summary>
        /// 反馈的 Z 最大值
        /// </summary>
        private double _FeedbackZMax = 0;

        /// <summary>
        /// 路径点
        /// </summary>
        private List<Point3D> _Path = new List<Point3D>();

        /// <summary>
        /// 反馈路径点
        /// </summary>
        private List<Point3D> _FeedbackPath = new List<Point3D>();

        /// <summary>
        /// 理论路径点
        /// </summary>
        private List<Point3D> _TheoryPath = new List<Point3D>();

        /// <summary>
        /// 最大保存点数
        /// </summary>
        private int _PathMaxNum = 1024 * 1024;

        /// <summary>
        /// 是否绘制轨迹
        /// </summary>
        private bool _PathVisible = true;

        /// <summary>
        /// 是否绘制反馈的轨迹
        /// </summary>
        private bool _FeedbackPathVisible = false;

        /// <summary>
        /// 是否绘制理论计算的轨迹
        /// </summary>
        private bool _TheoryPathVisible = false;
        /// <summary>
        /// 构造
        /// </summary>
        public MotionPathViewDrawer()
            : base()
        {
            // The axis colour is copied once here, so later changes to the config's CurveAxisColor
            // do not reach this drawer. The background and path colours are different:
            // DrawBackground and DrawGraphic read them from the config on every draw.
            MotionConfig config = MotionContext.Config;
            this.AxisColor = config.CurveAxisColor;
        }

        /// <summary>
        /// 绘制背景
        /// </summary>
        /// <param name="g"></param>
        protected override void DrawBackground(Graphics g)
        {
            // Nothing is painted until the base drawer has a back canvas.
            if (this.BackCanvas == null)
                return;

            int width = 0;
            int height = 0;
            this.GetCanvasSize(ref width, ref height);

            MotionConfig config = MotionContext.Config;

            //清除背景
            g.Clear(config.CurveBackColor);  
        }

        /// <summary>
        /// 增加一个路径点
        /// </summary>
        /// <param name="pt">坐标点</param>
        /// <returns>如果增加成功则返回 true,否则返回 false </returns>
        public bool AppendPath(Point3D pt)
        {
            // The first point is always accepted without a distance check and seeds all six bounds
            // with its own coordinates. This is also how the bounds restart after ClearPath, so
            // the zeros it set are never mixed into the new bounds.
            if (_Path.Count <= 0)
            {
                _Path.Add(pt);

                //初始化最大最小值
                this._XMin = pt.X;
                this._XMax = pt.X;
                this._YMin = pt.Y;
                this._YMax = pt.Y;
                this._ZMin = pt.Z;
                this._ZMax = pt.Z;
                return true;
            }

            // Later points are compared only with the most recent stored one; a point within
            // 0.0001 of it is rejected, and false is returned with the bounds unchanged. For
            // example, after (0,0,0), adding (0.00005,0,0) gives a distance of 0.00005 and is
            // dropped, while (0.001,0,0) is kept.
            Point3D last = _Path[_Path.Count - 1];
            double distance = last.DistanceTo(pt);
            if (distance > 0.0001)
            {
                // The list holds at most _PathMaxNum points (1024 * 1024 = 1,048,576). When it is
                // full, the oldest point is removed before the new one is added, and RemoveAt(0)
                // shifts every remaining element.
                if (_Path.Count >= _PathMaxNum)
                {
                    _Path.RemoveAt(0);
                }
                _Path.Add(pt);
            }
            else
            {
                return false;
            }

            // Bounds only ever widen. They are not recomputed when the oldest point is dropped, so
            // they can still span points that are no longer in the list.
            if (pt.X < _XMin)
            {
                _XMin = pt.X;
            }
            if (pt.X > _XMax)
            {
                _XMax = pt.X;
            }


            //Y 轴
            if (pt.Y < _YMin)
            {
                _YMin = pt.Y;
            }
            if (pt.Y > _YMax)
            {
                _YMax = pt.Y;
            }


            //Z 轴
            if (pt.Z < _ZMin)
            {
                _ZMin = pt.Z;
            }
            if (pt.Z > _ZMax)
            {
                _ZMax = pt.Z;
            }

            return true;
        }

        /// <summary>
        /// 增加一个反馈路径点
        /// </summary>
        /// <param name="pt">坐标点</param>
        /// <returns>如果增加成功则返回 true,否则返回 false </returns>
        public bool AppendFeedbackPath(Point3D pt)
        {
            // Same rules as AppendPath, applied to the feedback list and its own six bounds; the
            // first feedback point seeds those bounds whatever the commanded path's bounds are.
            if (_FeedbackPath.Count <= 0)
            {
                _FeedbackPath.Add(pt);

                //初始化最大最小值
                this._FeedbackXMin = pt.X;
                this._FeedbackXMax = pt.X;
                this._FeedbackYMin = pt.Y;
                this._FeedbackYMax = pt.Y;
                this._FeedbackZMin = pt.Z;
                this._FeedbackZMax = pt.Z;
                return true;
            }

            Point3D last = _FeedbackPath[_FeedbackPath.Count - 1];
            double distance = last.DistanceTo(pt);
            if (distance > 0.0001)
            {
                if (_FeedbackPath.Count >= _PathMaxNum)
                {
                    _FeedbackPath.RemoveAt(0);
                }
                _FeedbackPath.Add(pt);
            }
            else
            {
                return false;
            }

            // These feedback bounds are kept apart from the commanded ones, and GetGraphicSize
            // does not report them.
            if (pt.X < _FeedbackXMin)
            {
                _FeedbackXMin = pt.X;
            }
            if (pt.X > _FeedbackXMax)
            {
                _FeedbackXMax = pt.X;
            }

            //Y 轴
            if (pt.Y < _FeedbackYMin)
            {
                _FeedbackYMin = pt.Y;
            }
            if (pt.Y > _FeedbackYMax)
            {
                _FeedbackYMax = pt.Y;
            }

            //Z 轴
            if (pt.Z < _FeedbackZMin)
            {
                _FeedbackZMin = pt.Z;
            }
            if (pt.Z > _FeedbackZMax)
            {
                _FeedbackZMax = pt.Z;
            }

            return true;
        }

        /// <summary>
        /// 增加一个理论计算的路径点
        /// </summary>
        /// <param name="pt">坐标点</param>
        /// <returns>如果增加成功则返回 true,否则返回 false </returns>
        public bool AppendTheoryPath(Point3D pt)
        {
            //新增节点
            if (_TheoryPath.Count >= _PathMaxNum)
            {
                // Theory points get no duplicate check and no bounds tracking, so this method
                // always returns true. Only the _PathMaxNum cap applies, dropping the oldest point
                // when the list is full.
                _TheoryPath.RemoveAt(0);
            }
            _TheoryPath.Add(pt);
            return true;
        }

        /// <summary>
        /// 清除理论轨迹
        /// </summary>
        public void ClearTheoryPath()
        {
            // Only the theory list is cleared; the other paths and all bounds stay, and unlike
            // ClearPath no redraw is triggered.
            _TheoryPath.Clear();
        }

        /// <summary>
        /// 检测坐标点中三个点是否在一
        /// 条直线上
        /// </summary>
        /// <param name="pt1"></param>
        /// <param name="pt2"></param>
        /// <param name="pt3"></param>
        /// <returns></returns>
        private bool PointOnLine(Point3D pt1, Point3D pt2, Point3D pt3)
        {
            double dist1 = DY.Drawing.Graphic2DEntities.Line2D.GetLength(pt2.X, pt2.Y, pt1.X, pt1.Y);
            double dist2 = DY.Drawing.Graphic2DEntities.Line2D.GetLength(pt3.X, pt3.Y, pt2.X, pt2.Y);

            if (dist1 == 0 || dist2 == 0)
            {
                if (dist1 == 0 && dist2 == 0)
                    return true;

                if (dist1 == 0)
                    return false;

                if (dist2 == 0)
                    return false;
            }

            //先计算 XY 平面的角度
            double plancAngle1 = GraphicUtil.Asin((pt2.Y - pt1.Y) / dist1);
            double plancAngle2 = GraphicUtil.Asin((pt3.Y - pt2.Y) / dist2);
            //(1)判断 XY 平面的角度是否与 AB 相等 
            double plancAngleDelta = plancAngle1 - plancAngle2;
            if (Math.Abs(plancAngleDelta) > 0.001)
            {
                return false;
            }

            double dist01 = Math.Sqrt(Math.Pow(dist1, 2) + Math.Pow(pt2.Z - pt1.Z, 2));
            double dist02 = Math.Sqrt(Math.Pow(dist2, 2) + Math.Pow(pt3.Z - pt2.Z, 2));
            double lineAngle1 = GraphicUtil.Asin((pt2.Z - pt1.Z) / dist01);
            double lineAngle2 = GraphicUtil.Asin((pt3.Z - pt2.Z) / dist02);
            double lineAngleDelta = lineAngle2 - lineAngle1;
            if (Math.Abs(lineAngleDelta) > 0.001)
            {
                return false;
            }


            return true;
        }

        /// <summary>
        /// 清除绘图
        /// </summary>
        public void ClearPath()
        {
            // All three lists are emptied and both sets of bounds go back to zero, so
            // GetGraphicSize reports a 0..0 extent on every axis until the next AppendPath seeds
            // it again.
            this._Path.Clear();
            this._FeedbackPath.Clear();
            this._TheoryPath.Clear();

            //初始化最大最小值
            this._XMin = 0;
            this._XMax = 0;
            this._YMin = 0;
            this._YMax = 0;
            this._ZMin = 0;
            this._ZMax = 0;

            this._FeedbackXMin = 0;
            this._FeedbackXMax = 0;
            this._FeedbackYMin = 0;
            this._FeedbackYMax = 0;
            this._FeedbackZMin = 0;
            this._FeedbackZMax = 0;
            // Redraws at once so the emptied view is shown without the caller having to trigger a
            // draw.
            this.Draw();
        }

        /// <summary>
        /// 绘制变换
        /// </summary>
        /// <param name="g"></param>
        protected override void DrawGraphic(Graphics g)
        {
            MotionConfig config = MotionContext.Config;

            ///绘制路径1
            Color p1Color = config.CurvePathColor;
            // Lists are drawn in a fixed order (commanded, feedback, theory), so later ones paint
            // over earlier ones where they overlap; an empty list is skipped even when its flag is
            // set.
            if (this._PathVisible && _Path.Count > 0)
            {
                this.DrawPoint3DList(g, new Pen(p1Color), _Path);
            }

            if (this._FeedbackPathVisible && _FeedbackPath.Count > 0)
            {
                //绘制路径2
                Color p2Color = config.CurveFeedbackPathColor;
                this.DrawPoint3DList(g, new Pen(p2Color), _FeedbackPath);
            }
            if (this._TheoryPathVisible && _TheoryPath.Count > 0)
            {
                //绘制路径3
                Color p2Color = config.CurveTheoryPathColor;
                this.DrawPoint3DList(g, new Pen(p2Color), _TheoryPath);
            }

            //绘制当前位置
            if (this._PathVisible && _Path.Count > 0)
            {
                // The latest commanded point is drawn last, in yellow, so the current-position
                // marker sits above all paths. It follows PathVisible and is absent while the
                // commanded list is empty.
                this.DrawPoint3D(g, Color.Yellow, _Path[_Path.Count - 1]);
            }

        }

        /// <summary>
        /// 获取范围
        /// </summary>
        /// <param name="xmin"></param>
        /// <param name="xmax"></param>
        /// <param name="ymin"></param>
        /// <param name="ymax"></param>
        /// <param name="zmin"></param>
        /// <param name="zmax"></param>
        protected override void GetGraphicSize(ref double xmin, ref double xmax, ref double ymin, ref double ymax, ref double zmin, ref double zmax)
        {
            // Only the commanded path's bounds are reported, so feedback and theory points outside
            // them fall outside this extent. Before any point is appended, or after ClearPath,
            // every value is 0.
            xmin = this._XMin;
            xmax = this._XMax;
            ymin = this._YMin;
            ymax = this._YMax;
            zmin = this._ZMin;
            zmax = this._ZMax;
        }
    }
}
