// Stand-in for the DY drawing library (DY.Drawing): the 2-D drawer base that Graphic2DViewControl
// shows. A frame is the background, then the graphic; subclasses override both.
using System.Drawing;

namespace DY.Drawing
{
    /// <summary>
    /// 二维绘制器
    /// </summary>
    public class Graphic2DDrawer : GraphicDrawer
    {
        protected override void Render(Graphics g)
        {
            DrawBackground(g);
            DrawGraphic(g);
        }
    }
}
