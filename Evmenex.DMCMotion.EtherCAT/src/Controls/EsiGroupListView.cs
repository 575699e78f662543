/*
 * Builds a three-level grouped list of ESI data for a grid: vendors, under each vendor the ESI
 * files from that vendor, and under each file its devices. ListDevice is the entry point. It has
 * InitTable fill a DataTable from the EsiManager of AppInstance, hands the table to the base grid
 * through SetData, and then collapses or expands the groups depending on the row count.
 * AppInstance must be set before ListDevice is called. Selecting a row raises SelectChanged, and
 * GetSelectedFile reads back the ESI file kept in the selected row's Object column.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using EcEniEngine;

using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.Controls
{
    /// <summary>
    /// Defines a control to render data in group form
    /// </summary>
    public class EsiGroupListView : GroupListView
    {
        /// <summary>
        /// Source of the ESI manager that InitTable reads; while it is null, InitTable builds no
        /// table.
        /// </summary>
        private EcAppInstance _AppInstance = null;
        /// <summary>
        /// ESI加载器
        /// </summary>
        [System.ComponentModel.DefaultValue(null)]
        public EcAppInstance AppInstance
        {
            get { return _AppInstance; }
            set { _AppInstance = value; }
        }

        /// <summary>
        /// Number of ESI file rows (level 1) from the last InitTable run; it is reset to zero at
        /// the start of each run, even when AppInstance is null.
        /// </summary>
        private int _EsiNum = 0;
        public int EsiNum
        {
            get { return _EsiNum; }
        }

        /// <summary>
        /// Number of device rows (level 2) from the last InitTable run, reset together with
        /// _EsiNum.
        /// </summary>
        private int _DevNum = 0;
        public int DevNum
        {
            get { return _DevNum; }
        }

        /// <summary>
        /// Defines the constructor
        /// </summary>
        public EsiGroupListView()
            : base()
        {
            // Skipped when DesignMode reports true; otherwise the grid becomes a read-only,
            // headerless list with single, full-row selection.
            if (!this.DesignMode)
            {
                this.ReadOnly = true;
                this.BackgroundColor = Color.White;
                this.AllowUserToAddRows = false;
                this.AllowUserToDeleteRows = false;
                this.AllowUserToOrderColumns = false;
                this.AllowUserToResizeRows = false;
                this.ColumnHeadersVisible = false;
                this.AutoGenerateColumns = false;
                this.MultiSelect = false;
                this.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                this.RowHeadersVisible = false;
            }

        }

        public event EventHandler SelectChanged;

        protected void OnSelectChanged()
        {
            if (SelectChanged != null)
            {
                // Handlers receive null as the EventArgs argument.
                SelectChanged(this, null);
            }
        }

        // 记录ESI目录和设备目录，并确定相对关系
        private bool _IsInit = false;
        /// <summary>
        /// Rows from the latest InitTable run; GroupLevel marks 0 for a vendor, 1 for an ESI file
        /// and 2 for a device, and Object keeps the source item for later lookup.
        /// </summary>
        private DataTable _DataTable = null;

        private void InitTable()
        {
            _EsiNum = 0;
            _DevNum = 0;

            if (_AppInstance == null)
                return;
            // _IsInit stays true only while the rows below are built; OnRowStateChanged raises no
            // SelectChanged while it is set.
            _IsInit = true;

            // Each run builds a new table and appends rows depth-first: vendor A with file F1
            // (devices D1, D2) and file F2 (no devices) gives rows A, F1, D1, D2, F2, with EsiNum
            // 2 and DevNum 2.
            _DataTable = new DataTable();
            _DataTable.Columns.Add("GroupLevel", typeof(int));
            _DataTable.Columns.Add("Collapsed", typeof(bool));
            _DataTable.Columns.Add("Image", typeof(Image));
            _DataTable.Columns.Add("Name");
            _DataTable.Columns.Add("Description");
            _DataTable.Columns.Add("Version");
            _DataTable.Columns.Add("Object", typeof(object));

            EcEsiManager esiMgnr = _AppInstance.EsiManager;
            EcEsiManager.Vendor[] vendors = esiMgnr.GetAllVendors();
            for (int i = 0; i < vendors.Length; i++)
            {
                EcEsiManager.Vendor vendor = vendors[i];
                DataRow dr = _DataTable.NewRow();
                dr["GroupLevel"] = 0;
                dr["Collapsed"] = false;
                dr["Image"] = Utility.ArrayToImage(vendor.ImageData);
                dr["Name"] = vendor.Name;
                dr["Object"] = vendor;
                _DataTable.Rows.Add(dr);

                EcEsiManager.EsiFile[] efs = esiMgnr.GetEsiFilesByVendorId(vendor.Id);
                for (int j = 0; j < efs.Length; j++)
                {
                    _EsiNum++;
                    EcEsiManager.EsiFile ef = efs[j];
                    dr = _DataTable.NewRow();
                    dr["GroupLevel"] = 1;
                    dr["Collapsed"] = false;
                    dr["Name"] = ef.FileName;
                    // File rows carry no image, and like vendor rows they have no Description.
                    dr["Image"] = null;
                    dr["Object"] = ef;
                    _DataTable.Rows.Add(dr);

                    EcEsiManager.Device[] devs = esiMgnr.GetDevicesByEsiFile(ef.Id);
                    for (int k = 0; k < devs.Length; k++)
                    {
                        _DevNum++;
                        EcEsiManager.Device dev = devs[k];
                        dr = _DataTable.NewRow();
                        dr["GroupLevel"] = 2;
                        dr["Collapsed"] = false;
                        dr["Image"] = Utility.ArrayToImage(dev.ImageData);
                        dr["Name"] = dev.Name;
                        dr["Description"] = dev.Description;
                        dr["Object"] = dev;
                        _DataTable.Rows.Add(dr);
                    }
                }
            }

            _IsInit = false;
        }

        public void ListDevice()
        {
            InitTable();
            SetData(_DataTable);
            // The count includes vendor and file rows: one vendor with one file and 9 devices
            // gives 11 rows and starts collapsed, while 10 rows or fewer start expanded.
            if (_DataTable.Rows.Count > 10)
            {
                this.CollapseAll();
            }
            else
            {
                this.ExpandAll();
            }
        }

        /// <summary>
        /// Returns a file only when the selected row is a level-1 row; a vendor row, a device row
        /// or no selection gives null.
        /// </summary>
        public EcEsiManager.EsiFile GetSelectedFile()
        {
            DataRow dr = GetSelectedRow();
            if (dr == null)
            {
                return null;
            }
            object o = dr["Object"];
            if (o is EcEsiManager.EsiFile)
            {
                EcEsiManager.EsiFile ef = o as EcEsiManager.EsiFile;
                return ef;
            }
            return null;
        }

        protected override void OnRowStateChanged(int rowIndex, DataGridViewRowStateChangedEventArgs e)
        {
            base.OnRowStateChanged(rowIndex, e);
            // Reacts only when a row becomes selected, not when it is deselected, and ignores
            // negative row indexes.
            if (e.Row.Index >= 0 && e.Row.Selected)
            {
                if (_IsInit)
                    return;
                OnSelectChanged();
            }
        }
    }
}
