/*
 * Draws a bus topology: the master cell at the top left and its slave nodes in one row below. They
 * are joined by a vertical drop from the master, a horizontal bus line and a drop to each slave.
 * RefreshUI works out each node's Bounds in unscrolled content coordinates and sets the scroll
 * size. OnPaint shifts the drawing by AutoScrollPosition and HitTest shifts points back, so
 * layout, painting and hit tests share the same rectangles. Nodes added to NodeRoot.Nodes are
 * placed only when RefreshUI runs. A mouse down remembers the node for the next Click, and mouse
 * movement tracks the hover node, which gets a highlighted frame and its tooltip.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.RTEX.Controls
{
    /// <summary>
    /// 拓扑图:上方为主站(NodeRoot),下方总线上依次排列从站(NodeRoot.Nodes).
    /// 单击时Click事件的参数为ClickEventArgs,Obj为点中的TopRoot或TopNodeItem,点在空白处为null.
    /// </summary>
    public class TopFigureControl : UserControl
    {
        /// <summary>
        /// 从站节点
        /// </summary>
        public class TopNodeItem
        {
            public object Tag { get; set; }
            public Image Image { get; set; }
            public string Text { get; set; }
            public string ToolTips { get; set; }
            /// <summary>
            /// 最近一次布局的位置(不含滚动偏移)
            /// </summary>
            internal Rectangle Bounds { get; set; }
        }
        /// <summary>
        /// 主站节点
        /// </summary>
        public class TopRoot : TopNodeItem
        {
            public List<TopNodeItem> Nodes
            {
                get { return _Nodes; }
            }
            private List<TopNodeItem> _Nodes = new List<TopNodeItem>();
        }
        /// <summary>
        /// 单击参数
        /// </summary>
        public class ClickEventArgs : EventArgs
        {
            public object Obj
            {
                get { return _Obj; }
            }
            private object _Obj = null;
            public ClickEventArgs(object obj)
            {
                _Obj = obj;
            }
        }

        public TopRoot NodeRoot
        {
            get { return _NodeRoot; }
        }
        private TopRoot _NodeRoot = new TopRoot();
        private TopNodeItem _MouseDownItem = null;
        private TopNodeItem _HoverItem = null;
        private ToolTip _ToolTip = new ToolTip();

        private const int ImageSize = 48;
        private const int CellWidth = 110;
        private const int CellHeight = 90;
        private const int BusGap = 30;
        private const int Border = 10;

        public TopFigureControl()
        {
            // Double-buffered user painting avoids flicker, and ResizeRedraw repaints the whole
            // control on every size change.
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
            AutoScroll = true;
        }

        /// <summary>
        /// 按当前节点重新布局并重绘
        /// </summary>
        public void RefreshUI()
        {
            // Layout example: the master takes (10, 10, 110, 90). Slaves start at y = 10 + 90 + 30
            // = 130, and slave i sits at x = 10 + 110 * i, so three slaves sit at x 10, 120 and
            // 230.
            _NodeRoot.Bounds = new Rectangle(Border, Border, CellWidth, CellHeight);
            int y = Border + CellHeight + BusGap;
            for (int i = 0; i < _NodeRoot.Nodes.Count; i++)
            {
                _NodeRoot.Nodes[i].Bounds = new Rectangle(Border + i * CellWidth, y, CellWidth, CellHeight);
            }
            // At least one cell width is reserved, so an empty bus still has room for the master.
            // With three slaves the minimum size is 20 + 330 = 350 wide by 130 + 90 + 10 = 230
            // high.
            int count = Math.Max(1, _NodeRoot.Nodes.Count);
            AutoScrollMinSize = new Size(Border * 2 + count * CellWidth, y + CellHeight + Border);
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            // Bounds hold unscrolled positions, so the drawing is moved by AutoScrollPosition,
            // which is zero or negative once the control is scrolled.
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y);
            Rectangle rb = _NodeRoot.Bounds;
            if (_NodeRoot.Nodes.Count > 0)
            {
                // 主站向下的连线,总线横线,再到每个从站的竖线
                int busY = rb.Bottom + BusGap / 2;
                // With the RefreshUI layout, the bus runs at y = 100 + 15 = 115 and the master's
                // centre is at x 65. The first slave shares the master's left edge, so the bus
                // runs from that centre to the last slave's centre. The lines are drawn before the
                // nodes, so the images paint over their lower ends.
                int rootX = rb.Left + CellWidth / 2;
                int lastX = _NodeRoot.Nodes[_NodeRoot.Nodes.Count - 1].Bounds.Left + CellWidth / 2;
                g.DrawLine(Pens.SteelBlue, rootX, rb.Bottom, rootX, busY);
                g.DrawLine(Pens.SteelBlue, rootX, busY, lastX, busY);
                foreach (TopNodeItem node in _NodeRoot.Nodes)
                {
                    int x = node.Bounds.Left + CellWidth / 2;
                    g.DrawLine(Pens.SteelBlue, x, busY, x, node.Bounds.Top);
                }
            }
            DrawNode(g, _NodeRoot);
            foreach (TopNodeItem node in _NodeRoot.Nodes)
            {
                DrawNode(g, node);
            }
        }

        private void DrawNode(Graphics g, TopNodeItem node)
        {
            Rectangle b = node.Bounds;
            // The image square is centred in the cell, (110 - 48) / 2 = 31 pixels from the left
            // edge and flush with the cell top. The text fills the 90 - 48 - 2 = 40 pixel band
            // beneath it.
            Rectangle ri = new Rectangle(b.Left + (CellWidth - ImageSize) / 2, b.Top, ImageSize, ImageSize);
            if (node.Image != null)
            {
                g.DrawImage(node.Image, ri);
            }
            // The frame is drawn even without an image: orange-red for the hover node, gray
            // otherwise.
            g.DrawRectangle(node == _HoverItem ? Pens.OrangeRed : Pens.Gray, ri);
            Rectangle rt = new Rectangle(b.Left, ri.Bottom + 2, CellWidth, b.Height - ImageSize - 2);
            using (StringFormat sf = new StringFormat())
            {
                sf.Alignment = StringAlignment.Center;
                g.DrawString(node.Text ?? "", Font, Brushes.Black, rt, sf);
            }
        }

        /// <summary>
        /// 查找控件坐标处的节点
        /// </summary>
        private TopNodeItem HitTest(Point pt)
        {
            // Undoes the scroll shift used in OnPaint. When scrolled 100 pixels right,
            // AutoScrollPosition.X is -100, so a click at x 20 tests x 120 and hits the second
            // slave. The master is tested first, and a point outside all Bounds gives null.
            pt.Offset(-AutoScrollPosition.X, -AutoScrollPosition.Y);
            if (_NodeRoot.Bounds.Contains(pt))
                return _NodeRoot;
            foreach (TopNodeItem node in _NodeRoot.Nodes)
            {
                if (node.Bounds.Contains(pt))
                    return node;
            }
            return null;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            _MouseDownItem = HitTest(e.Location);
            base.OnMouseDown(e);
        }

        protected override void OnClick(EventArgs e)
        {
            // The plain EventArgs is replaced with a ClickEventArgs for the node remembered at the
            // last mouse down, so Click handlers cast their argument to read Obj.
            base.OnClick(new ClickEventArgs(_MouseDownItem));
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            TopNodeItem item = HitTest(e.Location);
            // Work is done only when the hover node changes, so moving within one node neither
            // resets the tooltip nor repaints. Leaving every node sets the tooltip text to null.
            if (item != _HoverItem)
            {
                _HoverItem = item;
                _ToolTip.SetToolTip(this, item != null ? item.ToolTips : null);
                Invalidate();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // This control creates the tooltip, so it releases it here.
                _ToolTip.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
