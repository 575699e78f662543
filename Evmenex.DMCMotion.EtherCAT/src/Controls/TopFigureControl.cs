/*
 * Draws a two-row topology: the root box at top left and its child nodes in one row below, joined
 * by a vertical drop and a horizontal bus line. RefreshUI must be called after changing NodeRoot
 * or its Nodes, because it alone assigns the Bounds that painting and hit testing both use; boxes
 * without bounds are neither drawn nor hit. A mouse press stores a point, and the following click
 * reports whatever HitTest finds there.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.EtherCAT.Controls
{
    /// <summary>
    /// 拓扑图控件: the master (root) on top and its slaves in a row below, linked by lines.
    /// A click raises Click with ClickEventArgs holding the clicked root, node or null.
    /// </summary>
    public class TopFigureControl : UserControl
    {
        /// <summary>
        /// 拓扑节点
        /// </summary>
        public class TopNodeItem
        {
            public Image Image { get; set; }
            public object Tag { get; set; }
            public string Text { get; set; }
            public string ToolTips { get; set; }
            internal Rectangle Bounds;
        }

        /// <summary>
        /// 拓扑根节点(主站)
        /// </summary>
        public class TopRoot : TopNodeItem
        {
            public List<TopNodeItem> Nodes { get; } = new List<TopNodeItem>();
        }

        /// <summary>
        /// 点击事件参数
        /// </summary>
        public class ClickEventArgs : EventArgs
        {
            /// <summary>
            /// A TopRoot, a TopNodeItem from Nodes, or null when the click missed every box.
            /// </summary>
            public object Obj { get; private set; }

            public ClickEventArgs(object obj)
            {
                Obj = obj;
            }
        }

        private const int NODE_WIDTH = 96;
        private const int NODE_HEIGHT = 56;
        private const int GAP = 16;

        private TopRoot _NodeRoot = new TopRoot();
        private ToolTip _ToolTip = new ToolTip();
        /// <summary>
        /// Where the last mouse press landed, in control coordinates; OnClick hit-tests this point.
        /// </summary>
        private Point _MouseDown = Point.Empty;
        /// <summary>
        /// Last hovered object, so the tooltip is reset only when the hovered box changes.
        /// </summary>
        private object _HoverObj = null;

        public TopRoot NodeRoot
        {
            get { return _NodeRoot; }
        }

        public TopFigureControl()
        {
            this.DoubleBuffered = true;
            this.BackColor = Color.White;
            this.AutoScroll = true;
        }

        /// <summary>
        /// 重新布局并重绘
        /// </summary>
        public void RefreshUI()
        {
            int y0 = GAP;
            // Worked numbers: the root sits at (16,16) and is 96x56; the node row starts at y1 =
            // 16+56+32 = 104, and node i sits at x = 16 + i*112, so three nodes are at x 16, 128
            // and 240.
            _NodeRoot.Bounds = new Rectangle(GAP, y0, NODE_WIDTH, NODE_HEIGHT);
            int y1 = y0 + NODE_HEIGHT + GAP * 2;
            for (int i = 0; i < _NodeRoot.Nodes.Count; i++)
            {
                _NodeRoot.Nodes[i].Bounds = new Rectangle(GAP + i * (NODE_WIDTH + GAP), y1, NODE_WIDTH, NODE_HEIGHT);
            }
            // Scroll area: the width is 16 + n*112, with at least one column even when there are
            // no nodes, and the height is 104+56+16 = 176; three nodes give 352 by 176.
            this.AutoScrollMinSize = new Size(GAP + Math.Max(1, _NodeRoot.Nodes.Count) * (NODE_WIDTH + GAP), y1 + NODE_HEIGHT + GAP);
            Invalidate();
        }

        /// <summary>
        /// The root or node under a point (control coordinates), or null.
        /// </summary>
        public object HitTest(Point pt)
        {
            // AutoScrollPosition is zero or negative when scrolled, so subtracting it turns the
            // control point into content coordinates that match Bounds. The root is tested before
            // the nodes.
            pt.Offset(-AutoScrollPosition.X, -AutoScrollPosition.Y);
            if (_NodeRoot.Bounds.Contains(pt))
            {
                return _NodeRoot;
            }
            foreach (TopNodeItem node in _NodeRoot.Nodes)
            {
                if (node.Bounds.Contains(pt))
                {
                    return node;
                }
            }
            return null;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            _MouseDown = e.Location;
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            object obj = HitTest(e.Location);
            if (obj != _HoverObj)
            {
                _HoverObj = obj;
                TopNodeItem node = obj as TopNodeItem;
                _ToolTip.SetToolTip(this, node == null ? null : node.ToolTips);
            }
            base.OnMouseMove(e);
        }

        protected override void OnClick(EventArgs e)
        {
            // Every click is reported with the object under the mouse.
            if (e is ClickEventArgs)
            {
                // An event that is already wrapped is passed on as is, so it is not wrapped twice.
                base.OnClick(e);
            }
            else
            {
                base.OnClick(new ClickEventArgs(HitTest(_MouseDown)));
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y);

            Rectangle rb = _NodeRoot.Bounds;
            // The bus runs at y 72+16 = 88, between the root's bottom and the node row at 104. It
            // spans from the root centre to the last node centre; with no nodes, no lines are
            // drawn.
            int busY = rb.Bottom + GAP;
            if (_NodeRoot.Nodes.Count > 0)
            {
                TopNodeItem last = _NodeRoot.Nodes[_NodeRoot.Nodes.Count - 1];
                g.DrawLine(Pens.Gray, rb.Left + rb.Width / 2, rb.Bottom, rb.Left + rb.Width / 2, busY);
                g.DrawLine(Pens.Gray, rb.Left + rb.Width / 2, busY, last.Bounds.Left + last.Bounds.Width / 2, busY);
            }

            DrawNode(g, _NodeRoot);
            foreach (TopNodeItem node in _NodeRoot.Nodes)
            {
                g.DrawLine(Pens.Gray, node.Bounds.Left + node.Bounds.Width / 2, busY, node.Bounds.Left + node.Bounds.Width / 2, node.Bounds.Top);
                DrawNode(g, node);
            }
        }

        private void DrawNode(Graphics g, TopNodeItem node)
        {
            Rectangle r = node.Bounds;
            // Boxes not yet laid out by RefreshUI have zero width and are skipped.
            if (r.Width <= 0)
            {
                return;
            }

            g.DrawRectangle(Pens.SteelBlue, r);
            if (node.Image != null)
            {
                // Draws a 16x16 icon centred 4 px below the top edge; the text gets the area from
                // 24 px down and is trimmed with an ellipsis.
                g.DrawImage(node.Image, r.Left + (r.Width - 16) / 2, r.Top + 4, 16, 16);
            }
            if (!string.IsNullOrEmpty(node.Text))
            {
                StringFormat sf = new StringFormat { Alignment = StringAlignment.Center, Trimming = StringTrimming.EllipsisCharacter };
                g.DrawString(node.Text, this.Font, Brushes.Black, new RectangleF(r.Left + 2, r.Top + 24, r.Width - 4, r.Height - 26), sf);
            }
        }
    }
}
