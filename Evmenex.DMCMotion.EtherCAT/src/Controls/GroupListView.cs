using System;
using System.Data;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.EtherCAT.Controls
{
    /// <summary>
    /// Grid that shows a DataTable as groups: each row's "GroupLevel" gives its depth and
    /// "Collapsed" its open state; the first column draws the tree (GroupListViewCell).
    /// </summary>
    public class GroupListView : DataGridView
    {
        private int _EndGroupLevel = 0;

        /// <summary>
        /// 最深的分组层级
        /// </summary>
        public int EndGroupLevel
        {
            get { return _EndGroupLevel; }
        }

        public GroupListView()
        {
        }

        /// <summary>
        /// Binds the table; every row starts visible.
        /// </summary>
        public void SetData(DataTable table)
        {
            _EndGroupLevel = 0;
            if (table != null)
            {
                foreach (DataRow dr in table.Rows)
                {
                    int level = (int)dr["GroupLevel"];
                    if (level > _EndGroupLevel)
                    {
                        _EndGroupLevel = level;
                    }
                }
            }

            this.DataSource = table;
        }

        private GroupListViewCell GetGroupCell(int rowIndex)
        {
            if (rowIndex < 0 || rowIndex >= this.Rows.Count || this.Columns.Count <= 0)
            {
                return null;
            }
            return this.Rows[rowIndex].Cells[0] as GroupListViewCell;
        }

        private bool IsTopRow(int rowIndex)
        {
            DataTable dt = this.DataSource as DataTable;
            if (dt == null || rowIndex >= dt.Rows.Count)
            {
                return false;
            }
            return (int)dt.Rows[rowIndex]["GroupLevel"] == 0;
        }

        public void CollapseAll()
        {
            for (int i = 0; i < this.Rows.Count; i++)
            {
                GroupListViewCell cell = GetGroupCell(i);
                if (cell != null && IsTopRow(i))
                {
                    cell.CollapseAll();
                    cell.Collapse();
                }
            }
        }

        public void ExpandAll()
        {
            for (int i = 0; i < this.Rows.Count; i++)
            {
                GroupListViewCell cell = GetGroupCell(i);
                if (cell != null && IsTopRow(i))
                {
                    cell.Expand();
                    cell.ExpandAll();
                }
            }
        }

        /// <summary>
        /// The table row of the selected grid row, or null.
        /// </summary>
        public DataRow GetSelectedRow()
        {
            DataTable dt = this.DataSource as DataTable;
            if (dt == null)
            {
                return null;
            }

            // The row state is read directly: while a row becomes selected, SelectedRows may not
            // list it yet (Mono fills it after RowStateChanged).
            int index = this.Rows.GetFirstRow(DataGridViewElementStates.Selected);
            if (index < 0 || index >= dt.Rows.Count)
            {
                return null;
            }
            return dt.Rows[index];
        }

        /// <summary>
        /// Selects one row; a hidden row's group is expanded first.
        /// </summary>
        public void Select(int rowIndex)
        {
            if (rowIndex < 0 || rowIndex >= this.Rows.Count)
            {
                return;
            }

            if (!this.Rows[rowIndex].Visible)
            {
                ExpandAll();
            }

            this.ClearSelection();
            this.Rows[rowIndex].Selected = true;
            this.CurrentCell = this.Rows[rowIndex].Cells[0];
        }
    }

    /// <summary>
    /// Tree column drawn by GroupListViewCell.
    /// </summary>
    public class GroupListViewColumn : DataGridViewColumn
    {
        public GroupListViewColumn()
            : base(new GroupListViewCell())
        {
        }
    }

    /// <summary>
    /// Plain text column of a group grid.
    /// </summary>
    public class GroupListViewTextColumn : DataGridViewTextBoxColumn
    {
    }
}
