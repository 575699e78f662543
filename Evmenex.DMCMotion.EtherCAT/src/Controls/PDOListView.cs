/*
 * Shows the input or output PDOs of an EcSlave in a read-only grid: one row per PDO, followed by
 * one row for each of its entries. SetPdos stores the slave and the direction, builds a fresh
 * DataTable and fills it through RefreshPdoView before binding it to the grid. RefreshPdoView
 * resizes the table to the needed row count and rewrites every row in place. CellPainting draws
 * all PDO and entry rows itself from the table, and a click in the first column of an enabled PDO
 * row asks the slave's PDO data to change that PDO's assignment, then refreshes the view. The
 * _IsRefresh flag stops SelectedPdoChanged from firing while rows are rewritten or the selection
 * is cleared. SetPdos must run before RefreshPdoView, GetCurrentPdo or a click can do anything,
 * since they read _Slave and _DataTable.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.Controls
{
    public partial class PDOListView : UserControl
    {
        #region Fields (4) 
        /// <summary>
        /// Slave whose PdosData supplies the rows and takes assignment changes; null until SetPdos.
        /// </summary>
        private EcSlave _Slave = null;
        /// <summary>
        /// True lists PdosData.InputPdos, false lists PdosData.OutputPdos.
        /// </summary>
        private bool _IsInput = true;
        /// <summary>
        /// Table behind the grid, in the same order as the flattened PDO list (each PDO, then its
        /// entries); null until SetPdos, which CellPainting checks before painting.
        /// </summary>
        DataTable _DataTable = null;
        /// <summary>
        /// True while RefreshPdoView or UnselectAllPdos change rows or selection, so those changes
        /// are not reported as a user selection.
        /// </summary>
        bool _IsRefresh = false;

        #endregion Fields 

        public PDOListView()
        {
            InitializeComponent();

            dataGridView1.AutoGenerateColumns = false;
            dataGridView1.AllowUserToOrderColumns = false;

            dataGridView1.RowStateChanged += new DataGridViewRowStateChangedEventHandler(dataGridView1_RowStateChanged);
        }

        #region Events (1)
        /// <summary>
        /// Raised with this control as sender and null event args, so handlers must not read e.
        /// </summary>
        public event EventHandler SelectedPdoChanged;

        protected void OnSelectedPdoChanged()
        {
            if ( SelectedPdoChanged != null )
            {
                SelectedPdoChanged( this, null );
            }
        }
        #endregion Events 

        #region Public

        void dataGridView1_RowStateChanged(object sender, DataGridViewRowStateChangedEventArgs e)
        {
            // Selection changes caused by the control itself are not reported.
            if (_IsRefresh) return;

            // Tested as a flag: Mono passes the row's whole state here, not only the changed one.
            if ((e.StateChanged & DataGridViewElementStates.Selected) == DataGridViewElementStates.Selected)
            {
                OnSelectedPdoChanged();
            }
        }

        /// <summary>
        /// Each call replaces the table, so the first refresh adds every row from zero. Name, Type,
        /// Index and BitLen are string columns; Selected and Enabled are read by painting and click
        /// handling; Object holds the Pdo or PdoEntry a row stands for.
        /// </summary>
        public void SetPdos(EcSlave slave, bool input)
        {
            _Slave = slave;
            _IsInput = input;

            _DataTable = new DataTable();
            _DataTable.Columns.Add("Name");
            _DataTable.Columns.Add("Type");
            _DataTable.Columns.Add("Index");
            _DataTable.Columns.Add("Selected", typeof(System.Boolean));
            _DataTable.Columns.Add("Enabled", typeof(System.Boolean) );
            _DataTable.Columns.Add("BitLen");
            _DataTable.Columns.Add("Object", typeof(object) );

            // The table is filled before it becomes the DataSource, so the grid is bound to a
            // complete table.
            RefreshPdoView();

            this.dataGridView1.DataSource = _DataTable;
        }

        /// <summary>
        /// Two passes. The first counts one row per PDO plus one per entry: 2 PDOs with 3 and 1
        /// entries need 2 + 3 + 1 = 6 rows. The table then grows or shrinks at its end to that
        /// count, and the second pass overwrites every row in order, so rows are reused rather than
        /// rebuilt.
        /// </summary>
        void RefreshPdoView()
        {
            _IsRefresh = true;

            var pdos = _IsInput ? _Slave.PdosData.InputPdos : _Slave.PdosData.OutputPdos;

            int rowCount = 0;
            for (int i = 0; i < pdos.Count; i++ )
            {
                EcSlaveCfgPdo.Pdo pdo = pdos[i];
                rowCount++;

                for ( int j = 0; j < pdo.PdoEntries.Count; j++ )
                {
                    rowCount++;
                }
            }

            // Example: the table holds 8 rows and 6 are needed, so the delta is -2 and the last
            // two rows are removed.
            int deltaRowCount = rowCount - _DataTable.Rows.Count;
            if (deltaRowCount < 0)
            {
                deltaRowCount = -deltaRowCount;

                for (int i = 0; i < deltaRowCount; i++)
                {
                    _DataTable.Rows.RemoveAt(_DataTable.Rows.Count - 1);
                }
            }
            else if (deltaRowCount > 0)
            {
                for (int i = 0; i < deltaRowCount; i++)
                {
                    DataRow newRow = _DataTable.NewRow();
                    _DataTable.Rows.Add(newRow);
                }
            }

            int row = 0;
            for (int i = 0; i < pdos.Count; i++ )
            {
                EcSlaveCfgPdo.Pdo pdo = pdos[i];

                // PDO rows leave Type as it was; CellPainting draws only the background in column
                // 2 for them. Selected and Enabled are written and read only for PDO rows.
                DataRow dataRow = _DataTable.Rows[row];
                dataRow["Name"] = pdo.Name;
                // Four upper-case hex digits: index 6656 gives "0x1A00".
                dataRow["Index"] = string.Format("0x{0:X4}", pdo.Index);
                // A PDO counts as checked when it has a sync manager.
                dataRow["Selected"] = pdo.Sm.HasValue;
                // Enabled decides whether a click may toggle the PDO and whether its name is drawn
                // black or gray.
                dataRow["Enabled"] = GetPdoEnabled(pdos, pdo);
                dataRow["BitLen"] = "";
                dataRow["Object"] = pdo;
                row++;

                for (int j = 0; j < pdo.PdoEntries.Count; j++)
                {
                    EcSlaveCfgPdo.PdoEntry entry = pdo.PdoEntries[j];

                    DataRow subdataRow = _DataTable.Rows[row];
                    subdataRow["Name"] = entry.Datatype == null ? "---" : entry.Name;
                    subdataRow["Type"] = entry.Datatype == null ? "---" : entry.Datatype;
                    // Index 0x6041 with subindex 5 gives "0x6041:05". An entry without a Datatype
                    // shows "---" in name, type and index, though its BitLen is still stored.
                    subdataRow["Index"] = entry.Datatype == null ? "---" : string.Format("0x{0:X4}:{1:00}", entry.Index, entry.Subindex);
                    subdataRow["BitLen"] = entry.BitLen.ToString();
                    subdataRow["Object"] = entry;
                    row++;
                }
            }

            // CellPainting reads the table directly, so new Selected and Enabled values appear
            // only after this repaint.
            dataGridView1.Invalidate();

            _IsRefresh = false;
        }

        /// <summary>
        /// A PDO can be toggled only if it is assigned to fewer than two sync managers, no other
        /// assigned PDO excludes it, and it is not mandatory; a null Mandatory counts as not
        /// mandatory.
        /// </summary>
        bool GetPdoEnabled(ReadOnlyCollection<EcSlaveCfgPdo.Pdo> pdos, EcSlaveCfgPdo.Pdo pdo)
        {
            bool isMultipleUsedPdo = _Slave.PdosData.GetSyncManagersOfPdo(pdo).Count >= 2;
            uint? excludedPdoIndex = GetExcludedByPdo(pdos, pdo.Index);
            bool isMandatory = pdo.Mandatory == null ? false : pdo.Mandatory.Value;

            return !isMultipleUsedPdo && !excludedPdoIndex.HasValue && !isMandatory;
        }

        /// <summary>
        /// Returns the index of the first other PDO that has a sync manager and lists this index in
        /// Excluded, or null. The PDO itself is skipped, and unassigned PDOs exclude nothing: if
        /// 0x1A01 is assigned and excludes 0x1A00, a query for 0x1A00 returns 0x1A01.
        /// </summary>
        uint? GetExcludedByPdo(IEnumerable<EcSlaveCfgPdo.Pdo> pdos, uint index)
        {
            foreach ( EcSlaveCfgPdo.Pdo slavePdo in pdos )
            {
                if ( slavePdo.Index == index )
                {
                    continue;
                }

                if ( !slavePdo.Sm.HasValue )
                { 
                    continue;
                }

                if ( slavePdo.Excluded.Any(excluded => excluded == index) )
                {
                    return slavePdo.Index;
                }
            }

            return null;
        }

        /// <summary>
        /// A grid row index is used directly as a table row index; this holds because rows cannot
        /// be sorted, added or deleted in the grid. Returns null when nothing is selected.
        /// </summary>
        DataRow GetSelectedRow()
        {
            // The row state is read directly: Mono lists a row in SelectedRows only after its
            // RowStateChanged event, from which this is called.
            int selectedIndex = dataGridView1.Rows.GetFirstRow(DataGridViewElementStates.Selected);
            if ( selectedIndex >= 0 )
            {
                // Range check, so a grid row with no matching table row gives null instead of an
                // exception.
                if ( selectedIndex >= 0 && selectedIndex < _DataTable.Rows.Count )
                {
                    return _DataTable.Rows[selectedIndex];
                }
            }

            return null;
        }

        /// <summary>
        /// Entry rows give null, since their Object is not a Pdo.
        /// </summary>
        EcSlaveCfgPdo.Pdo GetSelectedPdo()
        {
            DataRow selectedRow = GetSelectedRow();
            if (selectedRow == null) return null;

            return selectedRow["Object"] as EcSlaveCfgPdo.Pdo;
        }

        /// <summary>
        /// Clears the grid selection without raising SelectedPdoChanged.
        /// </summary>
        public void UnselectAllPdos()
        {
            _IsRefresh = true;

            dataGridView1.ClearSelection();

            _IsRefresh = false;
        }

        /// <summary>
        /// A PDO row returns its PDO. An entry row is traced to its owner by searching all of
        /// PdosData.Pdos, in both directions, for the first PDO holding an entry equal (==) to it.
        /// Returns null with no selection or no owner found.
        /// </summary>
        public EcSlaveCfgPdo.Pdo GetCurrentPdo()
        {
            DataRow selectedRow = GetSelectedRow();
            if (selectedRow == null) return null;

            object obj = selectedRow["Object"];
            if ( obj is EcSlaveCfgPdo.PdoEntry )
            {
                EcSlaveCfgPdo.PdoEntry selectedEntry = obj as EcSlaveCfgPdo.PdoEntry;
                if (selectedEntry != null)
                {
                    for (int p = 0; p < _Slave.PdosData.Pdos.Count; p++)
                    {
                        EcSlaveCfgPdo.Pdo pdo = _Slave.PdosData.Pdos[p];
                        for (int e = 0; e < pdo.PdoEntries.Count; e++)
                        {
                            if (pdo.PdoEntries[e] == selectedEntry)
                            {
                                return pdo;
                            }
                        }
                    }
                }

                return null;
            }
            else
            {
                return obj as EcSlaveCfgPdo.Pdo;
            }
        }
        #endregion

        /// <summary>
        /// Paints every cell of PDO and entry rows and sets Handled, so the grid's default
        /// painting, selection colors included, is skipped. The background is SkyBlue for the
        /// selected row, otherwise the grid background. PDO rows show the check image, a bold name
        /// and the index. Entry rows show name, type and index in the normal font and leave column
        /// 0 blank. Other rows keep default painting.
        /// </summary>
        private void dataGridView1_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            // The grid can paint before SetPdos has bound a table.
            if (_DataTable == null) return;

            if (e.RowIndex >= 0 && e.RowIndex < _DataTable.Rows.Count)
            {
                Color rowColor = dataGridView1.BackgroundColor;
                if (dataGridView1.Rows[e.RowIndex].Selected)
                {
                    rowColor = Color.SkyBlue;
                }

                DataRow dataRow = _DataTable.Rows[e.RowIndex];
                string name = (string)dataRow["Name"];
                var obj = dataRow["Object"];
                if (obj is EcSlaveCfgPdo.Pdo)
                {
                    bool enabled = (bool)dataRow["Enabled"];
                    bool selected = (bool)dataRow["Selected"];

                    EcSlaveCfgPdo.Pdo pdo = obj as EcSlaveCfgPdo.Pdo;

                    Graphics g = e.Graphics;
                    g.FillRectangle(new SolidBrush(rowColor), e.CellBounds);

                    if (e.ColumnIndex == 0)
                    {
                        Image image = Properties.Resources.uncheck;
                        if (selected)
                        {
                            image = Properties.Resources.check;
                        }

                        // Centers the image: a cell 40 wide with a 16-wide image gives x = left +
                        // 12.
                        int x = e.CellBounds.Left + (e.CellBounds.Width - image.Width) / 2;
                        int y = e.CellBounds.Top + (e.CellBounds.Height - image.Height) / 2;
                        g.DrawImage(image, new Rectangle(x, y, image.Width, image.Height));
                    }
                    else if (e.ColumnIndex == 1)
                    {
                        SolidBrush brush = new SolidBrush(Color.Black);
                        if (!enabled)
                        {
                            brush = new SolidBrush(Color.Gray);
                        }

                        Font font = new Font(this.Font, FontStyle.Bold);
                        // "X" is measured only to get the line height for vertical centering: cell
                        // height 23 and text height 15 give y = top + 4.
                        SizeF textSize = g.MeasureString("X", font);
                        int x = e.CellBounds.Left;
                        int y = (int)(e.CellBounds.Top + (e.CellBounds.Height - textSize.Height) / 2.0f);
                        g.DrawString(name, font, brush, new PointF(x, y));
                    }
                    else if (e.ColumnIndex == 3)
                    {
                        string index = dataRow["Index"] as string;
                        SizeF textSize = g.MeasureString("X", this.Font);

                        int x = e.CellBounds.Left;
                        int y = (int)(e.CellBounds.Top + (e.CellBounds.Height - textSize.Height) / 2.0f);
                        g.DrawString(index, this.Font, new SolidBrush(Color.Black), new PointF(x, y));
                    }
                    e.Handled = true;

                }
                else if (obj is EcSlaveCfgPdo.PdoEntry)
                {
                    Graphics g = e.Graphics;
                    g.FillRectangle(new SolidBrush(rowColor), e.CellBounds);

                    if (e.ColumnIndex == 1)
                    {
                        SizeF textSize = g.MeasureString("X", this.Font);
                        int x = e.CellBounds.Left;
                        int y = (int)(e.CellBounds.Top + (e.CellBounds.Height - textSize.Height) / 2.0f);
                        g.DrawString(name, this.Font, new SolidBrush(Color.Black), new PointF(x, y));
                    }
                    else if (e.ColumnIndex == 2)
                    {
                        string type = dataRow["Type"] as string;
                        SizeF textSize = g.MeasureString("X", this.Font);

                        int x = e.CellBounds.Left;
                        int y = (int)(e.CellBounds.Top + (e.CellBounds.Height - textSize.Height) / 2.0f);
                        g.DrawString(type, this.Font, new SolidBrush(Color.Black), new PointF(x, y));
                    }
                    else if (e.ColumnIndex == 3)
                    {
                        string entryIndex = dataRow["Index"] as string;
                        SizeF textSize = g.MeasureString("X", this.Font);

                        int x = e.CellBounds.Left;
                        int y = (int)(e.CellBounds.Top + (e.CellBounds.Height - textSize.Height) / 2.0f);
                        g.DrawString(entryIndex, this.Font, new SolidBrush(Color.Black), new PointF(x, y));
                    }
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Acts only on column 0 of a data row. The row is taken from the grid selection, not from
        /// e.RowIndex. Entry rows and disabled PDOs are ignored.
        /// </summary>
        private void dataGridView1_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex != 0 || e.RowIndex < 0) return;

            DataRow dataRow = GetSelectedRow();
            if (dataRow == null) return;

            var pdo = dataRow["Object"] as EcSlaveCfgPdo.Pdo;
            if (pdo == null) return;

            bool selected = (bool)dataRow["Selected"];
            bool enabled = (bool)dataRow["Enabled"];

            if (!enabled)
            {
                return;
            }

            // Selected is updated only if the change succeeds. The full refresh then recomputes
            // Selected from Sm, and Enabled for every PDO, since one assignment can change another
            // PDO's exclusion.
            bool success = Select(pdo, !selected);
            if (success)
            {
                dataRow["Selected"] = !selected;
                RefreshPdoView();
            }
        }

        /// <summary>
        /// Passes the new state to ChangeAssignment with false as its third argument and returns
        /// its result.
        /// </summary>
        bool Select(EcSlaveCfgPdo.Pdo pdo, bool selected)
        {
            bool success = this._Slave.PdosData.ChangeAssignment(pdo, selected, false);
            return success;
        }

        private void dataGridView1_SizeChanged(object sender, EventArgs e)
        {
            // Column2 takes the width the other columns leave, minus a margin of 20 pixels, but no
            // less than its minimum width (a narrow grid during layout would otherwise throw).
            Column2.Width = Math.Max(Column2.MinimumWidth, dataGridView1.Width - Column1.Width - Column3.Width - Column4.Width - 20);
        }
    }
}
