// Stand-in for the DY drawing library (DY.Drawing): the back canvas a drawer paints into, shared by
// the 2-D and 3-D drawers. Draw() renders into the canvas and asks the view control to show it.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DY.Drawing
{
    /// <summary>
    /// 绘制器基类
    /// </summary>
    public abstract class GraphicDrawer
    {
        /// <summary>
        /// 绘制锁，画布的绘制与显示互斥
        /// </summary>
        private readonly object _Sync = new object();

        /// <summary>
        /// 后台画布
        /// </summary>
        private Bitmap _BackCanvas = null;

        /// <summary>
        /// 显示画布的控件
        /// </summary>
        private Control _View = null;

        /// <summary>
        /// 后台画布，视图尚无大小时为 null
        /// </summary>
        public Image BackCanvas
        {
            get { return _BackCanvas; }
        }

        /// <summary>
        /// 获取画布大小
        /// </summary>
        public void GetCanvasSize(ref int width, ref int height)
        {
            Bitmap canvas = _BackCanvas;
            width = canvas == null ? 0 : canvas.Width;
            height = canvas == null ? 0 : canvas.Height;
        }

        /// <summary>
        /// 绘制到画布并刷新视图，可在任意线程调用
        /// </summary>
        public void Draw()
        {
            lock (_Sync)
            {
                if (_BackCanvas == null)
                    return;
                using (Graphics g = Graphics.FromImage(_BackCanvas))
                {
                    Render(g);
                }
            }

            Control view = _View;
            if (view == null || view.IsDisposed || !view.IsHandleCreated)
                return;
            try
            {
                if (view.InvokeRequired)
                    view.BeginInvoke(new MethodInvoker(view.Invalidate));
                else
                    view.Invalidate();
            }
            catch (InvalidOperationException)
            {
                // The view closed between the check and the call.
            }
        }

        /// <summary>
        /// 绘制背景
        /// </summary>
        protected virtual void DrawBackground(Graphics g)
        {
            g.Clear(Color.Black);
        }

        /// <summary>
        /// 绘制图形
        /// </summary>
        protected virtual void DrawGraphic(Graphics g)
        {
        }

        /// <summary>
        /// 绘制一帧
        /// </summary>
        protected abstract void Render(Graphics g);

        /// <summary>
        /// 关联显示控件
        /// </summary>
        internal void SetView(Control view)
        {
            _View = view;
        }

        /// <summary>
        /// 按视图大小重建画布
        /// </summary>
        internal void SetCanvasSize(int width, int height)
        {
            lock (_Sync)
            {
                if (_BackCanvas != null)
                {
                    _BackCanvas.Dispose();
                    _BackCanvas = null;
                }
                if (width > 0 && height > 0)
                {
                    _BackCanvas = new Bitmap(width, height);
                }
            }
        }

        /// <summary>
        /// 把画布显示到控件上
        /// </summary>
        internal bool Paint(Graphics g)
        {
            lock (_Sync)
            {
                if (_BackCanvas == null)
                    return false;
                g.DrawImageUnscaled(_BackCanvas, 0, 0);
                return true;
            }
        }
    }
}
