/*
 * A 3D view control that installs a MotionPathViewDrawer in its constructor and exposes it through
 * a typed Drawer property, which yields null if the base drawer is later replaced by another type.
 */
using DY.Drawing;
using DY.Drawing.Controls;
using Evmenex.DMCMotion.Core;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 运动路径显示面板
    /// </summary>
    public class MotionPathPanel 
        : Graphic3DViewControl
    {
        /// <summary>
        /// 图形绘制器
        /// </summary>
        public new MotionPathViewDrawer Drawer
        {
            get
            {
                return base.Drawer as MotionPathViewDrawer;
            } 
        }

        public MotionPathPanel()
            : base()
        {
            base.Drawer = new MotionPathViewDrawer();
        }
    }
}
