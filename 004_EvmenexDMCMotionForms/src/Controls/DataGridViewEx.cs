using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 绑定DataTable、可由用户增删行的表格
    /// </summary>
    /// <remarks>
    /// Under Mono, a move into the new row first adds a real row to the table, and
    /// DataBindingComplete follows each change of the table as under .NET. Mono's own new row
    /// drops the typed values, and its DataBindingComplete comes only on binding.
    /// </remarks>
    public class DataGridViewEx : DataGridView
    {
        private static readonly bool IsMono = Type.GetType("Mono.Runtime") != null;

        private DataView _View = null;

        protected override bool SetCurrentCellAddressCore(int columnIndex, int rowIndex, bool setAnchorCellAddress, bool validateCurrentCell, bool throughMouseClick)
        {
            DataTable table = this.DataSource as DataTable;

            if (!IsMono || table == null || rowIndex < 0 || rowIndex != this.NewRowIndex)
            {
                return base.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick);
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

            table.Rows.Add(table.NewRow());

            // The new table row stands where the new row was.
            return base.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick);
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
