/*
 * Builds a two-level DataTable of ESI library entries, with each vendor row followed by the device
 * rows that pass Fits, and hands it to the base grid through SetData. AppInstance must be set
 * before ListDevice; without it the table stays empty. Each row keeps its vendor or device object
 * in the "Object" column, and the selection getters read it back by the selected grid row's index,
 * so grid rows and table rows must stay in the same order.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EcCore;
using EcEniEngine;

namespace Evmenex.DMCMotion.EtherCAT.Controls
{
    /// <summary>
    /// ESI设备选择列表: vendors (level 0) with their devices (level 1), filtered by vendor,
    /// hidden state, port physics and a search text.
    /// </summary>
    public class SlaveGroupListView : GroupListView
    {
        private EcAppInstance _AppInstance = null;

        [System.ComponentModel.DefaultValue(null)]
        public EcAppInstance AppInstance
        {
            get { return _AppInstance; }
            set { _AppInstance = value; }
        }

        /// <summary>
        /// Rebuilt on every ListDevice call; the previous table is replaced, not updated.
        /// </summary>
        private DataTable _DataTable = null;

        public SlaveGroupListView()
            : base()
        {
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

        /// <summary>
        /// Lists the library devices. vendorId UInt32.MaxValue means every vendor. A device fits
        /// a parent port when its port A has one of physForParent, and fits before a connected
        /// child when one of its output ports has one of physForChild (null: no filter).
        /// </summary>
        public void ListDevice(uint vendorId, bool showHidden, EcEniSlave.SlavePort.PortType[] physForParent, EcEniSlave.SlavePort.PortType[] physForChild, string search)
        {
            _DataTable = new DataTable();
            // GroupLevel is read by the base grid's SetData and IsTopRow; Object carries the
            // vendor or device for the selection getters.
            _DataTable.Columns.Add("GroupLevel", typeof(int));
            _DataTable.Columns.Add("Collapsed", typeof(bool));
            _DataTable.Columns.Add("Image", typeof(Image));
            _DataTable.Columns.Add("Name");
            _DataTable.Columns.Add("Description");
            _DataTable.Columns.Add("Object", typeof(object));

            if (_AppInstance != null)
            {
                EcEsiManager esiMgnr = _AppInstance.EsiManager;
                // UInt32.MaxValue becomes a null filter, asking the manager for every vendor.
                EcEsiManager.Vendor[] vendors = esiMgnr.GetAllVendors(vendorId == UInt32.MaxValue ? (uint?)null : vendorId);
                foreach (EcEsiManager.Vendor vendor in vendors)
                {
                    DataRow vr = _DataTable.NewRow();
                    vr["GroupLevel"] = 0;
                    vr["Collapsed"] = false;
                    vr["Image"] = Utility.ArrayToImage(vendor.ImageData);
                    vr["Name"] = vendor.Name;
                    vr["Object"] = vendor;

                    int count = 0;
                    foreach (EcEsiManager.EsiFile ef in esiMgnr.GetEsiFilesByVendorId(vendor.Id))
                    {
                        foreach (EcEsiManager.Device dev in esiMgnr.GetDevicesByEsiFile(ef.Id))
                        {
                            if (!Fits(dev, showHidden, physForParent, physForChild, search))
                            {
                                continue;
                            }

                            // The vendor row is added only when its first device passes, so
                            // vendors with no fitting device never appear and each vendor row sits
                            // directly above its own devices.
                            if (count == 0)
                            {
                                _DataTable.Rows.Add(vr);
                            }
                            count++;

                            DataRow dr = _DataTable.NewRow();
                            dr["GroupLevel"] = 1;
                            dr["Collapsed"] = false;
                            dr["Image"] = Utility.ArrayToImage(dev.ImageData);
                            dr["Name"] = dev.Name;
                            dr["Description"] = dev.Description;
                            dr["Object"] = dev;
                            _DataTable.Rows.Add(dr);
                        }
                    }
                }
            }

            // SetData sets EndGroupLevel to 1 when any device was listed and to 0 for an empty
            // table; ExpandAll then opens every vendor group.
            SetData(_DataTable);
            ExpandAll();
        }

        /// <summary>
        /// Any failing check rejects the device: hidden state first, then search text, then port
        /// physics. An empty filter array counts the same as null.
        /// </summary>
        private static bool Fits(EcEsiManager.Device dev, bool showHidden, EcEniSlave.SlavePort.PortType[] physForParent, EcEniSlave.SlavePort.PortType[] physForChild, string search)
        {
            if (dev.Hidden && !showHidden)
            {
                return false;
            }

            // The search matches a substring of the name or, when present, of the description,
            // ignoring case; a null or empty search lets everything through.
            if (!string.IsNullOrEmpty(search)
                && dev.Name.IndexOf(search, StringComparison.OrdinalIgnoreCase) < 0
                && (dev.Description == null || dev.Description.IndexOf(search, StringComparison.OrdinalIgnoreCase) < 0))
            {
                return false;
            }

            // Index 0 is port A, the side towards the parent; later entries are the output ports.
            // Example with ports {P, Q}: physForParent {P} passes and {Q} fails; physForChild {Q}
            // passes and {P} fails, because index 0 is skipped.
            EcEniSlave.SlavePort.PortType[] phys = dev.PortPhysics;
            if (physForParent != null && physForParent.Length > 0)
            {
                // A device with no port entries fails any parent filter.
                if (phys.Length <= 0 || !physForParent.Contains(phys[0]))
                {
                    return false;
                }
            }

            if (physForChild != null && physForChild.Length > 0)
            {
                if (!phys.Skip(1).Any(p => physForChild.Contains(p)))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Selected device row, or null for a vendor row or no selection.
        /// </summary>
        public EcEsiManager.Device GetSelectedDevice()
        {
            DataRow dr = GetSelectedRow();
            if (dr == null)
            {
                return null;
            }
            // A vendor row holds a Vendor, so the cast yields null for it.
            return dr["Object"] as EcEsiManager.Device;
        }

        /// <summary>
        /// Selected MDP module row, or null.
        /// </summary>
        public EcSlaveCfgMdp.ModuleEntry GetSelectedModule()
        {
            DataRow dr = GetSelectedRow();
            if (dr == null)
            {
                return null;
            }
            return dr["Object"] as EcSlaveCfgMdp.ModuleEntry;
        }
    }
}
