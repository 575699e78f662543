/*
 * Draws and drives a tree-style cell for a DataGridView bound to a DataTable. Each row's
 * "GroupLevel" column gives its depth and its "Collapsed" column gives its fold state. No tree
 * structure is stored: parent and children are found by scanning neighbouring rows, so the grid's
 * row order must match the DataTable's, and a child must follow its parent with a level exactly
 * one higher. Paint indents the cell by level and draws the expander box, an optional image from
 * an "Image" column and the bound text. OnMouseDown tests the same box geometry and calls Expand
 * or Collapse, which write Collapsed and show or hide descendant rows through ShowChild.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Design;
using System.Data;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;


namespace Evmenex.DMCMotion.EtherCAT.Controls
{
    public class GroupListViewCell : DataGridViewTextBoxCell
    {
        /// <summary>
        /// Horizontal indent per group level in pixels, also used as the width of the slot that
        /// holds the expander box.
        /// </summary>
        private const int PLUS_WIDTH = 24;
        /// <summary>
        /// Horizontal space reserved for a row image; whenever an image exists, the text is shifted
        /// by this amount whatever the image's real width.
        /// </summary>
        private const int IMG_WIDTH	 = 16;

        /// <summary>
        /// Last computed expander box in grid coordinates. Both PaintGroupPlus (only for rows with
        /// children) and every OnMouseDown rewrite it, so it may hold the value from a different
        /// paint or click.
        /// </summary>
        private Rectangle groupPlusRect = new Rectangle();
        /// <summary>
        /// When false, Paint uses plain text box painting with no indent, box or image.
        /// </summary>
        private bool bPaint = true;
		
        public GroupListViewCell()
            : base()
        {
        }

        /// <summary>
        /// Nearest earlier row that is one level up, or null when GetParent finds none.
        /// </summary>
        public GroupListViewCell ParentCell
        {
            get
            {
                return this.GetParent();
            }
        }

        /// <summary>
        /// Returns a new array on each read, rebuilt by scanning the rows below this one.
        /// </summary>
        public GroupListViewCell[] ChildCells
        {
            get
            {
                List<GroupListViewCell> list = this.GetChildren();
                return list.ToArray();
            }
        }

        public Rectangle GroupPlusRect
        {
            get
            {
                return this.groupPlusRect;
            }
        }

        public bool BPaint
        {
            get
            {
                return bPaint;
            }
            set
            {
                bPaint = value;
            }
        }

        protected override void Paint(System.Drawing.Graphics graphics, System.Drawing.Rectangle clipBounds, System.Drawing.Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            if (!bPaint)
            {
                base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
                return;
            }

            // The indent is level * 24 plus a slot for the box, and at EndGroupLevel that slot
            // shrinks from 24 to 12. Example: level 2 gives left = 72, or 60 when 2 is the end
            // level.
            int level = this.GroupLevel;
            int plusWidth = PLUS_WIDTH;
            if (level == this.EndGroupLevel)
            {
                plusWidth = PLUS_WIDTH - 12;
            }

            Pen gridPen = new Pen(this.DataGridView.GridColor);
            Brush backBrush = new SolidBrush(cellStyle.BackColor);

            // The whole cell is filled with the style background first, because the base painting
            // is skipped on this path.
            graphics.FillRectangle(backBrush, cellBounds);

            int left = level * PLUS_WIDTH + plusWidth;
            // rectLeft spans the indent and box slot and starts one pixel above the cell;
            // cellBounds is then narrowed to the part right of it, and right of the image when
            // there is one.
            Rectangle rectLeft = new Rectangle(cellBounds.Left, cellBounds.Top - 1, left, cellBounds.Height);
            Image img = this.Image;
            if (img != null)
            {
                cellBounds.X += left + IMG_WIDTH;
                cellBounds.Width -= left + IMG_WIDTH;
            }
            else
            {
                cellBounds.X += left;
                cellBounds.Width -= left;
            }

            // Pen and brush are disposed right after this call because nothing later in Paint uses
            // them.
            PaintGroupPlus(graphics, gridPen, backBrush, cellStyle, rectLeft, this.IsCollapsed);

            gridPen.Dispose();
            gridPen = null;
            backBrush.Dispose();
            backBrush = null;

            int imgLeft, imgTop;
            if (img != null)
            {
                // The image sits at the end of the indent area, vertically centred in rectLeft;
                // for example, a 16-pixel image in a 22-pixel rectLeft gets a 3-pixel top offset.
                imgLeft = rectLeft.Left + rectLeft.Width;
                imgTop = rectLeft.Top;
                imgTop += (rectLeft.Height - img.Height) / 2;
                graphics.DrawImage(img, new Point(imgLeft, imgTop));
            }

            //TEXT
            Color color = Color.Black;
            // Selected rows get a SkyBlue band that starts at the text and runs across the full
            // grid width, and their text is drawn in white instead of black.
            if ((cellState & DataGridViewElementStates.Selected) == DataGridViewElementStates.Selected)
            {
                SolidBrush brush = new SolidBrush(Color.SkyBlue);
                Rectangle rectText = new Rectangle(cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height);
                rectText.Width = this.DataGridView.Width;
                graphics.FillRectangle(brush, rectText);

                color = Color.White;
            }
            // Text starts at the same left edge as the image, plus IMG_WIDTH when an image exists,
            // and is centred vertically using its measured height.
            string text = this.Text;
            if (!string.IsNullOrEmpty(text))
            {
                SizeF sz = graphics.MeasureString(text, this.DataGridView.Font);
                imgLeft = rectLeft.Left + rectLeft.Width;
                if (img != null)
                {
                    imgLeft += IMG_WIDTH;
                }
                imgTop = rectLeft.Top;
                imgTop += (rectLeft.Height - (int)sz.Height) / 2;
                graphics.DrawString(text, this.DataGridView.Font, new SolidBrush(color), new PointF(imgLeft, imgTop));
            }

            // The tooltip mirrors the current text and is refreshed on every paint.
            this.ToolTipText = text;
        }

        /// <summary>
        /// Draws the expander only for rows with at least one child; rows without children get only
        /// the background fill.
        /// </summary>
        private void PaintGroupPlus(Graphics graphics, Pen gridPen, Brush bruBK, DataGridViewCellStyle cellStyle, Rectangle rectLeft, bool collapsed)
        {
            graphics.FillRectangle(bruBK, rectLeft);

            int level = this.GroupLevel + 1;

            int pointLeft = rectLeft.Left + (level - 1) * PLUS_WIDTH;

            List<GroupListViewCell> children = this.GetChildren();
            if (children != null && children.Count > 0)
            {
                // The box is 12x12, placed GroupLevel * 24 + 6 pixels from the cell's left edge
                // and centred vertically. Example: GroupLevel 1 in a 22-pixel row gives x = left +
                // 30 and y = top + 4, since rectLeft starts one pixel above the cell.
                groupPlusRect = new Rectangle((level - 1) * PLUS_WIDTH + rectLeft.Left + 6, rectLeft.Top + (rectLeft.Height - 12) / 2, 12, 12);
                graphics.DrawRectangle(gridPen, groupPlusRect);
                //横线
                graphics.DrawLine(Pens.Black,
                                groupPlusRect.Left + 3, groupPlusRect.Top + groupPlusRect.Height / 2,
                                groupPlusRect.Right - 3, groupPlusRect.Top + groupPlusRect.Height / 2);

                // A collapsed node shows a plus (both strokes); an expanded node shows only the
                // horizontal stroke, a minus.
                if (collapsed)
                {//竖线
                    graphics.DrawLine(Pens.Black,
                                    groupPlusRect.Left + groupPlusRect.Width / 2, groupPlusRect.Top + 3,
                                    groupPlusRect.Left + groupPlusRect.Width / 2, groupPlusRect.Bottom - 3);
                }
            }
        }

        private bool IsLastCell(int level)
        {
            int next = this.DataGridView.Rows.GetNextRow(this.RowIndex, DataGridViewElementStates.None);
            if (next == -1) return true;

            GroupListViewCell cell = this.DataGridView.Rows[next].Cells[0] as GroupListViewCell;
            return (cell.GroupLevel == level);
        }

        /// <summary>
        /// Walks upward from the row above and returns the first row exactly one level shallower;
        /// meeting a row shallower than that first ends the search with null. Also returns null
        /// when the grid is not bound to a DataTable or this row has no table row.
        /// </summary>
        private GroupListViewCell GetParent()
        {
            DataTable dataSource = this.DataGridView.DataSource as DataTable;
            if (dataSource == null) return null;

            DataGridViewRow row = this.OwningRow;
            DataRow drow = this.DataRow;
            if (drow == null) return null;

            int baseLevel = (int)drow["GroupLevel"];
            for (int index = row.Index - 1; index >= 0; index--)
            {
                DataGridViewRow r = this.DataGridView.Rows[index];
                GroupListViewCell cell = r.Cells[0] as GroupListViewCell;
                if (cell.GroupLevel == baseLevel - 1)
                {
                    return cell;
                }
                else if (cell.GroupLevel < (baseLevel - 1))
                {
                    return null;
                }
            }

            return null;
        }

        /// <summary>
        /// Scans the DataTable forward from the next row, stops at the first row whose level is not
        /// deeper than this one, and collects only rows exactly one level deeper. Example: levels
        /// 0,1,2,1,0 give row 0 the children rows 1 and 3; row 2 is a grandchild and row 4 ends the
        /// scan. Hidden rows are included, which ShowChild relies on.
        /// </summary>
        private List<GroupListViewCell> GetChildren()
        {
            List<GroupListViewCell> list = new List<GroupListViewCell>();

            DataTable dt = this.DataGridView.DataSource as DataTable;
            if (dt == null) return list;

            DataGridViewRow row = this.OwningRow;
            DataRow row2 = this.DataRow;
            if (row2 == null) return list;

            int level = (int)row2["GroupLevel"];
            for (int index = row.Index + 1; index < dt.Rows.Count; index++)
            {
                DataRow r = dt.Rows[index];
                int l = (int)r["GroupLevel"];
                if (l <= level)
                {
                    break;
                }
                else if (l == level + 1)
                {
                    // Grid rows are read at the same index as DataTable rows, so both must be in
                    // the same order.
                    DataGridViewRow row3 = this.DataGridView.Rows[index];
                    GroupListViewCell cell = row3.Cells[0] as GroupListViewCell;
                    list.Add(cell);
                }
            }

            return list;
        }

        /// <summary>
        /// Maps the cell to its table row by RowIndex alone, so it relies on the grid showing the
        /// table rows in table order. Returns null when the index is outside the table.
        /// </summary>
        protected DataRow DataRow
        {
            get
            {
                DataTable dataSource = this.DataGridView.DataSource as DataTable;
                if (this.RowIndex >= 0 && this.RowIndex < dataSource.Rows.Count)
                {
                    return dataSource.Rows[this.RowIndex];
                }
                else
                {
                    return null;
                }
            }
        }

        protected int EndGroupLevel
        {
            get
            {
                // Returns 0 when the grid is not a GroupListView, so level-0 rows then get the
                // narrow box slot in Paint.
                GroupListView dgv = this.DataGridView as GroupListView;
                if (dgv == null) return 0;

                return dgv.EndGroupLevel;
            }
        }

        protected int GroupLevel
        {
            get
            {
                DataRow dr = this.DataRow;
                // A cell without a table row is treated as level 0.
                if (dr == null) return 0;

                int value = (int)dr["GroupLevel"];
                return value;
            }
        }

        protected bool IsCollapsed
        {
            get
            {
                DataRow dr = this.DataRow;
                if (dr == null) return false;

                // The getter reads the Collapsed column as a bool. The setter writes only when a
                // row exists and does not change row visibility by itself.
                bool value = (bool)dr["Collapsed"];
                return value;
            }

            set
            {
                DataRow dr = this.DataRow;
                if (dr != null)
                {
                    dr["Collapsed"] = value;
                }
            }
        }

        protected Image Image
        {
            get
            {
                DataRow dr = this.DataRow;
                if (dr == null) return null;

                // The Image column is optional; a missing column or a non-Image value yields null,
                // and Paint then reserves no image space.
                if (dr.Table.Columns.Contains("Image"))
                {
                    Image value = dr["Image"] as Image;
                    return value;
                }
                return null;
            }
        }

        protected string Text
        {
            get
            {
                DataRow dr = this.DataRow;
                if (dr == null) return null;

                // Text comes from the column named by this grid column's DataPropertyName. An
                // unbound column gives an empty string, and a non-string value gives null.
                DataGridViewColumn col = this.DataGridView.Columns[this.ColumnIndex];
                string column = col.DataPropertyName;
                if (!string.IsNullOrEmpty(column))
                {
                    string value = dr[column] as string;
                    return value;
                }
                else
                {
                    return "";
                }
            }
        }

        protected override void OnMouseDown(DataGridViewCellMouseEventArgs e)
        {
            // e.Location is relative to the cell, so it is shifted by the cell's display rectangle
            // before being compared with a box built by the same formula as in PaintGroupPlus.
            Rectangle rect = this.DataGridView.GetCellDisplayRectangle(this.ColumnIndex, this.RowIndex, false);
            Point point = new Point(rect.Left + e.Location.X, rect.Top + e.Location.Y);

            int level = this.GroupLevel + 1;
            groupPlusRect = new Rectangle((level - 1) * PLUS_WIDTH + rect.Left + 6, rect.Top + (rect.Height - 12) / 2, 12, 12);
            // A click inside the box toggles the fold state; the base handler runs afterwards in
            // either case.
            if (groupPlusRect.Contains(point))
            {
                if (this.IsCollapsed)
                {
                    this.Expand();
                }
                else
                {
                    this.Collapse();
                }
            }

            base.OnMouseDown(e);
        }

        /// <summary>
        /// Marks this row expanded, shows its descendants, and repaints only this cell so its box
        /// turns into a minus.
        /// </summary>
        public void Expand()
        {
            this.IsCollapsed = false;
            this.ShowChild(true);
            this.DataGridView.InvalidateCell(this);
        }

        private void ShowChild(bool show)
        {
            // Binding on the grid's CurrencyManager is suspended while row visibility changes,
            // because a DataGridView refuses to hide the row at the currency manager's position
            // while binding is active.
            CurrencyManager cm = (CurrencyManager)this.DataGridView.BindingContext[this.DataGridView.DataSource];
            // Only the outermost call suspends and resumes binding; recursive calls find it
            // already suspended and leave it alone. The finally block resumes binding even if
            // hiding a row throws.
            bool alreadySuspended = cm.IsBindingSuspended;
            if (!alreadySuspended)
            {
                cm.SuspendBinding();
            }

            try
            {
                List<GroupListViewCell> children = this.GetChildren();
                for (int ix = 0; ix < children.Count; ix++)
                {
                    GroupListViewCell child = children[ix];
                    child.OwningRow.Visible = show;
                    // Recursion enters only expanded children. On expand, a collapsed child's
                    // subtree therefore stays hidden; on collapse, that subtree is already hidden.
                    if (!child.IsCollapsed)
                    {
                        child.ShowChild(show);
                    }
                }
            }
            finally
            {
                if (!alreadySuspended)
                {
                    cm.ResumeBinding();
                }
            }
        }

        /// <summary>
        /// Mirror of Expand: stores Collapsed = true, hides all descendants, and repaints this cell
        /// so it shows a plus.
        /// </summary>
        public void Collapse()
        {
            this.IsCollapsed = true;
            this.ShowChild(false);
            this.DataGridView.InvalidateCell(this);
        }

        /// <summary>
        /// Expands every descendant depth-first but not this cell itself; if this cell is
        /// collapsed, its children stay hidden even though their own subtrees are expanded.
        /// </summary>
        public void ExpandAll()
        {
            List<GroupListViewCell> children = this.GetChildren();
            foreach (GroupListViewCell child in children)
            {
                child.Expand();
                child.ExpandAll();
            }
        }

        /// <summary>
        /// Collapses every descendant but not this cell, so this row's direct children stay visible
        /// if it is expanded.
        /// </summary>
        public void CollapseAll()
        {
            List<GroupListViewCell> children = this.GetChildren();
            foreach (GroupListViewCell child in children)
            {
                child.Collapse();
                child.CollapseAll();
            }
        }
    }
}
