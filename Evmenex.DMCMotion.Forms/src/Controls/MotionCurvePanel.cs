/*
 * A plot view control that installs a MotionCurveDrawer as its drawer and exposes it through a
 * typed property.
 */
using DY.Drawing.Controls;
using DY.Drawing;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 图形控件
    /// </summary>
    public class MotionCurvePanel : Graphic2DViewControl
    {
        public new MotionCurveDrawer Drawer
        {
            // The as cast yields null if base.Drawer has been replaced with another drawer type.
            get { return base.Drawer as MotionCurveDrawer; }
        }

        public MotionCurvePanel()
        {
            base.Drawer = new MotionCurveDrawer();
        }
    }
}
