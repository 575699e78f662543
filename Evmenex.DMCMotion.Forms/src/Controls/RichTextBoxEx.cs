/*
 * A RichTextBox that keeps its own list of inserted link ranges, draws them blue and underlined,
 * and raises LinkClicked itself when a left click lands on one. InsertLink records each link's
 * start offset. OnTextChanged moves those offsets back when the text gets shorter. GetLinkAt
 * treats a point as a link only if the recorded text is still found at its offset, so an entry
 * that no longer lines up simply stops matching. The mouse handlers use GetLinkAt both to choose
 * the hand cursor and to build the "text#hyperlink" string.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 支持自定义链接的RichTextBox
    /// </summary>
    public class RichTextBoxEx : RichTextBox
    {
        /// <summary>
        /// 链接项
        /// </summary>
        private class LinkItem
        {
            public int Start;
            public string Text;
            public string Hyperlink;
        }

        /// <summary>
        /// 已插入的链接, 按文本位置记录
        /// </summary>
        private List<LinkItem> _Links = new List<LinkItem>();

        /// <summary>
        /// 上次的文本长度
        /// </summary>
        private int _LastLength = 0;

        /// <summary>
        /// 在当前位置插入链接, 点击时LinkClicked的LinkText为"text#hyperlink"
        /// </summary>
        /// <param name="text">显示文本</param>
        /// <param name="hyperlink">链接</param>
        public void InsertLink(string text, string hyperlink)
        {
            // The offset is read before SelectedText replaces any current selection, so the
            // inserted text begins exactly here.
            int position = this.SelectionStart;
            this.SelectedText = text;
            // Re-selects just the inserted range so that the colour and the underline apply to the
            // link only.
            this.Select(position, text.Length);
            this.SelectionColor = Color.Blue;
            this.SelectionFont = new Font(this.Font, FontStyle.Underline);
            // An empty text is still recorded, but it can never match in GetLinkAt, because index
            // < Start + 0 is never true.
            _Links.Add(new LinkItem() { Start = position, Text = text, Hyperlink = hyperlink });
            // Leaves the caret right after the link with nothing selected.
            this.Select(position + text.Length, 0);
        }

        /// <summary>
        /// Text removed in front of the links (the output window trims its oldest line) moves them back.
        /// </summary>
        protected override void OnTextChanged(EventArgs e)
        {
            // Example: 500 characters trimmed to 460 gives a delta of -40. A link at 100 moves to
            // 60, and a link at 20 becomes -20 and is dropped. When the text grows, no offset
            // moves.
            int delta = this.TextLength - _LastLength;
            _LastLength = this.TextLength;
            if (this.TextLength == 0)
            {
                // An emptied box, as after Clear(), drops every link.
                _Links.Clear();
            }
            else if (delta < 0)
            {
                foreach (LinkItem item in _Links)
                {
                    item.Start += delta;
                }
                _Links.RemoveAll((item) => item.Start < 0);
            }
            base.OnTextChanged(e);
        }

        /// <summary>
        /// 取得指定位置的链接
        /// </summary>
        private LinkItem GetLinkAt(Point pt)
        {
            if (this.TextLength == 0) return null;
            // A point past the end still maps to the nearest character, so the range checks below
            // decide whether it is really a link.
            int index = this.GetCharIndexFromPosition(pt);
            string txt = this.Text;
            foreach (LinkItem item in _Links)
            {
                // The substring check rejects entries whose offsets went stale because text was
                // removed somewhere other than in front of them.
                if (index >= item.Start && index < item.Start + item.Text.Length
                    && item.Start + item.Text.Length <= txt.Length
                    && txt.Substring(item.Start, item.Text.Length) == item.Text)
                {
                    return item;
                }
            }
            return null;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            this.Cursor = GetLinkAt(e.Location) != null ? Cursors.Hand : Cursors.IBeam;
            base.OnMouseMove(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            // Base runs first, so ordinary MouseClick subscribers are called before LinkClicked.
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left) return;
            LinkItem item = GetLinkAt(e.Location);
            if (item != null)
            {
                // Example: text "Axis 1" with hyperlink "a1" raises LinkClicked with "Axis 1#a1".
                OnLinkClicked(new LinkClickedEventArgs(item.Text + "#" + item.Hyperlink));
            }
        }
    }
}
