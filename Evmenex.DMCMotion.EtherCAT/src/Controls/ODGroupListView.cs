/*
 * Shows the CoE object dictionary of one EtherCAT slave as a grouped, read-only grid. Assigning
 * Slave rebuilds a DataTable from the slave's OD entries, hands it to the base grouped view and
 * collapses it. Each OD entry becomes a level-0 row for its first subentry, followed by level-1
 * rows for the rest. The Filter value is read only while that table is built, so it must be set
 * before Slave to take effect. Callers read the selection back as the subentry object stored in
 * each row, or select rows by index and subindex.
 */
using System;
using System.Data;
using System.Drawing;
using System.ComponentModel;
using EcCore;
using EcEniEngine;

namespace Evmenex.DMCMotion.EtherCAT.Controls
{
	public class ODGroupListView : GroupListView
	{
		public enum OdFilter
		{
			None,
			Master,
			Tx,
			Rx,
			TxRx,
			ReadOnly,
			WriteOnly
		}

		/// <summary>
		/// Setting it, even to the same slave, rebuilds the table; null clears the data source and
		/// the table.
		/// </summary>
		private EcSlave _Slave = null;
		[DefaultValue(null)]
		public EcSlave Slave
		{
			get
			{
				return _Slave;
			}
			set
			{
				_Slave = value;
				InitDataTable();
				SetData(_DataTable);
				CollapseAll();
			}
		}

		/// <summary>
		/// Changing this alone does not rebuild the rows; the next Slave assignment applies it.
		/// </summary>
		private OdFilter _Filter = OdFilter.None;
		[DefaultValue(typeof(OdFilter), "None")]
		public OdFilter Filter
		{
			get
			{
				return _Filter;
			}
			set
			{
				_Filter = value;
			}
		}

		private DataTable _DataTable = null;

		public ODGroupListView()
		{
			// Grid settings are skipped while the control is hosted in the designer.
			if (!this.DesignMode)
			{
				this.ReadOnly = true;
				this.BackgroundColor = Color.White;
				this.AllowUserToAddRows = false;
				this.AllowUserToDeleteRows = false;
				this.AllowUserToOrderColumns = false;
				this.AllowUserToResizeRows = false;
				this.ColumnHeadersVisible = true;
				this.ColumnHeadersHeight = 25;
				this.RowHeadersVisible = false;
				this.AutoGenerateColumns = false;
				this.MultiSelect = false;
				this.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			}
		}

		private void InitDataTable()
		{
			if (_Slave == null)
			{
				this.DataSource = null;
				_DataTable = null;
				return;
			}

			_DataTable = new DataTable();
			_DataTable.Columns.Add("GroupLevel", typeof(int));
			_DataTable.Columns.Add("Collapsed", typeof(bool));
			_DataTable.Columns.Add("Index");
			_DataTable.Columns.Add("Name");
			_DataTable.Columns.Add("Flags");
			_DataTable.Columns.Add("Type");
			_DataTable.Columns.Add("Value");
			// The Object column keeps the subentry itself, so a selected row can be mapped back to
			// it without parsing the text columns.
			_DataTable.Columns.Add("Object", typeof(object));

			var entries = _Slave.CoeData.OdEntries;

			foreach(EcSlaveCfgCoe.OdEntry entry in entries)
			{
				if (FilterObject(entry))
					continue;

				for (int i = 0; i < entry.SubEntries.Count; i++)
				{
					EcSlaveCfgCoe.OdSubEntry subentry = entry.SubEntries[i];

					DataRow row = _DataTable.NewRow();
                    // The first subentry stands for the whole entry: it gets level 0 and the
                    // entry's name, while later subentries are level 1 under it.
                    if (i == 0)
                    {
                        row["GroupLevel"] = 0;
                    }
                    else
                    {
                        row["GroupLevel"] = 1;
                    }
					row["Collapsed"] = false;
					// For example, entry index 0x1A00 with subindex 3 gives "0x1A00/0x03".
					row["Index"] = string.Format("{0}/{1}", string.Format("0x{0:X4}", entry.Index), string.Format("0x{0:X2}", subentry.SubIndex));
					if (i == 0)
					{
						row["Name"] = entry.Name;
					}
					else
					{
						row["Name"] = subentry.Name;
					}
					row["Flags"] = subentry.FlagsAsString;
					row["Type"] = subentry.TypeAsString;
					row["Value"] = subentry.ValueAsString;
					row["Object"] = subentry;

					_DataTable.Rows.Add(row);
				}
			}
		}

		/// <summary>
		/// Returns true to skip the whole entry when no subentry passes FilterEntry. If any one
		/// passes, every subentry of the entry is listed, including those that fail. An entry with
		/// no subentries is skipped under any filter other than None.
		/// </summary>
		private bool FilterObject(EcSlaveCfgCoe.OdEntry coe)
		{
			if (_Filter != OdFilter.None)
			{
				bool _match = false;
				foreach (EcSlaveCfgCoe.OdSubEntry entry in coe.SubEntries)
				{
					if (!FilterEntry(entry))
					{
						_match = true;
						break;
					}
				}
				if (!_match)
					return true;
			}
			return false;
		}

		/// <summary>
		/// Returns true when the subentry fails the filter. TxRx keeps subentries mappable in
		/// either direction. ReadOnly and WriteOnly keep those readable or writable in at least one
		/// of PreOp, SafeOp or Op. Master matches no branch, so it fails nothing.
		/// </summary>
		private bool FilterEntry(EcSlaveCfgCoe.OdSubEntry entry)
		{
			if (_Filter != OdFilter.None)
			{
				if (_Filter == OdFilter.TxRx)
				{
					if (!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.RxMappable) &&
						!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.TxMappable))
						return true;
				}
				else if (_Filter == OdFilter.Rx)
				{
					if (!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.RxMappable))
						return true;
				}
				else if (_Filter == OdFilter.Tx)
				{
					if (!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.TxMappable))
						return true;
				}
				else if (_Filter == OdFilter.ReadOnly)
				{
					if (!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.ReadPreOp) &&
						!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.ReadSafeOp) &&
						!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.ReadOp))
						return true;
				}
				else if (_Filter == OdFilter.WriteOnly)
				{
					if (!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.WritePreOp) &&
						!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.WriteSafeOp) &&
						!entry.Flags.Contains(EcEniEngine.EcEniSlaveCoe.ECoeOdFlags.WriteOp))
						return true;
				}
			}
			return false;
		}

		public EcSlaveCfgCoe.OdSubEntry GetSelectedOdSubEntity()
		{
			DataRow row = this.GetSelectedRow();
			if (row == null)
				return null;

			if (!(row["Object"] is EcSlaveCfgCoe.OdSubEntry))
				return null;

			return row["Object"] as EcSlaveCfgCoe.OdSubEntry;
		}

		/// <summary>
		/// Scans every row and calls the base Select for each row whose subentry's parent index and
		/// subindex match; with no table it does nothing.
		/// </summary>
		public void Select(uint index, uint subindex)
		{
			if (_DataTable == null)
				return;

			for (int i = 0; i < _DataTable.Rows.Count; i++)
			{
				DataRow row = _DataTable.Rows[i];
				EcSlaveCfgCoe.OdSubEntry entry = row["Object"] as EcSlaveCfgCoe.OdSubEntry;
				if (entry.Parent.Index == index && entry.SubIndex == subindex)
				{
					this.Select(i);
				}
			}
		}
	}
}
