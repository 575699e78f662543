using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 绑定DataTable、可由用户增删行的表格
    /// </summary>
    /// <remarks>
    /// Under Mono, a move into the new row first adds a real row to the table, which goes again
    /// when the user leaves it untouched (another row, Escape, focus or window leaving), and
    /// DataBindingComplete follows each change of the table as under .NET. Mono's own new row
    /// drops the typed values, and its DataBindingComplete comes only on binding.
    /// </remarks>
    public class DataGridViewEx : DataGridView
    {
        private static readonly bool IsMono = Type.GetType("Mono.Runtime") != null;

        private DataView _View = null;

        // 移入新行时加入的表行, 用户输入后为空
        private DataRow _AddedRow = null;

        protected override bool SetCurrentCellAddressCore(int columnIndex, int rowIndex, bool setAnchorCellAddress, bool validateCurrentCell, bool throughMouseClick)
        {
            DataTable table = this.DataSource as DataTable;

            if (!IsMono || table == null || rowIndex < 0 || rowIndex != this.NewRowIndex)
            {
                bool moved = base.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick);

                // A row left untouched is dropped, as .NET drops its new row.
                if (moved && _AddedRow != null && rowIndex >= 0 && BoundRow(rowIndex) != _AddedRow) DropAddedRow();

                return moved;
            }

            // While the grid follows a change of the table, Mono moves the current cell on its
            // own. A row being added is not in the grid yet: that move is skipped. A delete of the
            // last row moves to the row above it instead of the new row.
            int count = table.DefaultView.Count;

            if (rowIndex < count) return false;

            if (rowIndex > count)
            {
                rowIndex = rowIndex - 2;

                base.SetCurrentCellAddressCore(rowIndex < 0 ? -1 : columnIndex, Math.Max(rowIndex, -1), setAnchorCellAddress, validateCurrentCell, throughMouseClick);

                // False leaves no selection on the new row.
                return false;
            }

            // Enter or Down after typing in the last row only commits, as no row is wanted there.
            bool keyedafteredit = this.IsCurrentCellInEditMode && Control.MouseButtons == MouseButtons.None;

            if (!EndEdit() || keyedafteredit) return false;

            // The row added before is still untouched: the new row stays where it is.
            if (_AddedRow != null) return false;

            _AddedRow = table.NewRow();
            table.Rows.Add(_AddedRow);

            // The new table row stands where the new row was.
            return base.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick);
        }

        protected override void OnCellValueChanged(DataGridViewCellEventArgs e)
        {
            // A value typed into the added row keeps it.
            if (_AddedRow != null && e.RowIndex >= 0 && BoundRow(e.RowIndex) == _AddedRow) _AddedRow = null;

            base.OnCellValueChanged(e);
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            base.OnValidating(e);

            // Focus leaving the grid, or its window closing, validates it.
            DropAddedRow();
        }

        protected override bool ProcessDataGridViewKey(KeyEventArgs e)
        {
            if (IsMono && e.KeyCode == Keys.Escape && !this.IsCurrentCellInEditMode && DropAddedRow()) return true;

            // Mono's own delete reads its selection again after each row, and the selection
            // shrinks when the current row goes: the rows are deleted from a copy of it.
            if (IsMono && e.KeyCode == Keys.Delete && this.AllowUserToDeleteRows && this.DataSource is DataTable && this.SelectedRows.Count > 0 && !this.IsCurrentCellInEditMode)
            {
                List<DataRow> rows = new List<DataRow>();

                foreach (DataGridViewRow row in this.SelectedRows)
                {
                    if (!row.IsNewRow) rows.Add(BoundRow(row.Index));
                }

                // The added row deleted here is gone: the new row adds one again.
                if (rows.Contains(_AddedRow)) _AddedRow = null;

                foreach (DataRow row in rows) row.Delete();

                return true;
            }

            return base.ProcessDataGridViewKey(e);
        }

        private DataRow BoundRow(int rowIndex)
        {
            DataRowView view = rowIndex < this.Rows.Count ? this.Rows[rowIndex].DataBoundItem as DataRowView : null;

            return view == null ? null : view.Row;
        }

        /// <summary>
        /// 移除移入新行时加入、用户未输入的表行
        /// </summary>
        private bool DropAddedRow()
        {
            DataRow row = _AddedRow;

            // A value being typed is committed first, and keeps the row.
            if (row == null || this.IsCurrentCellDirty && (!EndEdit() || _AddedRow == null)) return false;

            _AddedRow = null;

            if (row.RowState == DataRowState.Detached) return false;

            row.Table.Rows.Remove(row);

            return true;
        }

        protected override void OnDataBindingComplete(DataGridViewBindingCompleteEventArgs e)
        {
            DataTable table = this.DataSource as DataTable;

            if (IsMono && table != null && _View != table.DefaultView)
            {
                if (_View != null) _View.ListChanged -= View_ListChanged;

                _View = table.DefaultView;
                _View.ListChanged += View_ListChanged;
            }

            base.OnDataBindingComplete(e);
        }

        private void View_ListChanged(object sender, ListChangedEventArgs e)
        {
            OnDataBindingComplete(new DataGridViewBindingCompleteEventArgs(e.ListChangedType));
        }
    }
}
