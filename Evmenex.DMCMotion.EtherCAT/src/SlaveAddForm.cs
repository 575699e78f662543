/*
 * Runs a dialog for picking a device from the ESI catalogue, or an MDP module, and attaching it to
 * an existing slave. On load it fills the vendor list, then the parent slave's output ports, then
 * the device list, in that order. Changing the vendor, the show/hide box, the port or (after a 500
 * ms pause) the search text reloads the device list, filtered by the chosen port's physics. OK
 * collects the picks, checks them and hands the tree edit to a worker thread, which returns to the
 * UI thread through Invoke. In slave modes the dialog stays open and re-anchors on the new slave;
 * in module mode it closes with OK.
 */
using Evmenex.DMCMotion.EtherCAT.Controls;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using EcCore;
using DY.Core.Forms;
using EcEniEngine;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;

namespace Evmenex.DMCMotion.EtherCAT
{
    public partial class SlaveAddForm : Form
    {
        /// <summary>
        /// Supplies the ESI manager used for vendors and is passed to the list view on load, so it
        /// must be set before the form is shown.
        /// </summary>
        private EcAppInstance _AppInstance = null;
        private SlaveAddForm.EMode _Mode = EMode.ESlaveSelectAppend;
        /// <summary>
        /// Anchor slave whose ports are offered and to which devices are appended or inserted;
        /// after each successful append it is moved to the newly added last slave.
        /// </summary>
        private EcSlave _Slave = null;
        /// <summary>
        /// MDP slot that a chosen module is applied to; a non-null slot also forces the combined
        /// mode in the constructor and lets backplane ports appear in the port list.
        /// </summary>
        private EcSlaveCfgMdp.Slot _Slot = null;

        /// <summary>
        /// Vendor entry for the owner-drawn vendor combo box, pairing a display text and icon with
        /// the catalogue vendor.
        /// </summary>
        class ComboBoxItemVendor
        {
            public Image Img { get { return _Img; } }
            public string Text { get { return _Text; } }
            public EcEniEngine.EcEsiManager.Vendor Vendor { get { return _Vendor; } }

            private Image _Img = null;
            private string _Text = "";
            private EcEniEngine.EcEsiManager.Vendor _Vendor = null;

            /// <summary>
            /// A null vendor stands for the "all vendors" entry, which ReloadDevices turns into
            /// UInt32.MaxValue; it gets localized text and the globe icon.
            /// </summary>
            public ComboBoxItemVendor(EcEniEngine.EcEsiManager.Vendor vendor)
            {
                _Vendor = vendor;
                if (_Vendor == null)
                {
                    _Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveAddForm_1", "全部厂商");
                    _Img = Properties.Resources.globe;
                }
                else
                {
                    _Text = _Vendor.Name;
                    // Vendors whose image data cannot be turned into an image fall back to the
                    // globe icon, so Img is never null and DrawItem can read its size.
                    _Img = Utility.ArrayToImage(_Vendor.ImageData);
                    if (_Img == null)
                    {
                        _Img = Properties.Resources.globe;
                    }
                }
            }

            public override string ToString()
            {
                return _Text;
            }
        }

        /// <summary>
        /// Port entry for the output-port combo box; ToString returns Name so the combo box shows
        /// the text built by GetPortName.
        /// </summary>
        public class OutputPort
        {
            public string Name { get; set; }
            public EcSlave.SlavePort Port { get; set; }

            public override string ToString()
            {
                return Name;
            }
        }

        /// <summary>
        /// Selects what OK does: append or insert ESI slaves, apply an MDP module, or (combined
        /// mode) either one depending on what is picked.
        /// </summary>
        public enum EMode
        {
            ESlaveSelectAppend = 0,
            ESlaveSelectInsert,
            EMdpSelectAppend,
            EMdpSelectInsert,
            EMdpOrSlaveSelectAppend,
            EEepromSelect
        };

        public SlaveAddForm.EMode Mode
        {
            get
            {
                return _Mode;
            }
        }

        public EcSlave Slave
        {
            get
            {
                return _Slave;
            }
        }

        public EcSlaveCfgMdp.Slot Slot
        {
            get
            {
                return _Slot;
            }
        }

        public SlaveAddForm(EcAppInstance app, EMode mode, EcSlave slave, EcSlaveCfgMdp.Slot slot)
        {
            InitializeComponent();
            this._AppInstance = app;
            // A given slot overrides the requested mode, so this dialog always opens in combined
            // mode when a slot is passed.
            this._Mode = (slot != null) ? EMode.EMdpOrSlaveSelectAppend : mode;
            this._Slave = slave;
            this._Slot = slot;
        }

        /// <summary>
        /// Order matters: setting the vendor index inside ReloadVendors already triggers a reload
        /// before any port exists (null filters), so the final ReloadDevices repeats it with the
        /// selected port's filter.
        /// </summary>
        private void SlaveAddForm_Load(object sender, EventArgs e)
        {
            slaveGroupListView1.AppInstance = _AppInstance;
            ReloadVendors();
            InitComboBoxOutputPort();
            ReloadDevices();
        }

        /// <summary>
        /// Debounce state for the search box: the flag marks a running wait worker and the time is
        /// the last keystroke that worker measures from.
        /// </summary>
        bool _IsSearch = false;
        DateTime _SearchTime = DateTime.Now;

        /// <summary>
        /// The "all vendors" entry is always added first and selected, so SelectedItem is non-null
        /// when ReloadDevices casts it.
        /// </summary>
        private void ReloadVendors(uint? vendorId = null)
        {
            comboBox_vendors.Items.Clear();
            comboBox_vendors.Items.Add(new ComboBoxItemVendor(null));
            EcEsiManager.Vendor[] vendors = _AppInstance.EsiManager.GetAllVendors(vendorId);
            for (int i = 0; i < vendors.Length; i++)
            {
                comboBox_vendors.Items.Add(new ComboBoxItemVendor(vendors[i]));
            }
            comboBox_vendors.SelectedIndex = 0;
        }

        private void comboBox_vendors_DrawItem(object sender, DrawItemEventArgs e)
        {
            ComboBoxItemVendor item = comboBox_vendors.Items[e.Index] as ComboBoxItemVendor;
            Graphics g = e.Graphics;
            int x = e.Bounds.X + 5;
            // Centres the icon vertically in the row, e.g. a 20 px row with a 16 px icon gives y =
            // Bounds.Y + 2; the text starts 5 px to the right of the icon.
            int y = e.Bounds.Y + (e.Bounds.Height - item.Img.Height) / 2;
            e.DrawBackground();
            e.DrawFocusRectangle();
            g.DrawImage(item.Img, x, y, item.Img.Width, item.Img.Height);
            g.DrawString(item.Text, comboBox_vendors.Font, new SolidBrush(Color.Black), new PointF(x + item.Img.Width + 5, y));
        }

        /// <summary>
        /// Builds the port-physics filter for the device list from the chosen output port; null
        /// means no filter.
        /// </summary>
        private EcEniEngine.EcEniSlave.SlavePort.PortType[] GetPhysicsFilter(bool forInput)
        {
            OutputPort outputport = comboBox_outputport.SelectedItem as OutputPort;
            if (outputport == null || _Slave == null)
                return null;
            // MDP ports never yield a filter. For the parent filter the chosen port's physics is
            // always returned; for the child filter only when that port already has a connected
            // slave, e.g. a free port B gives a parent filter only.
            if (outputport.Port.Name != EcSlave.SlavePort.PortName.ePN_MDP)
            {
                if (forInput)
                {
                    return new EcEniEngine.EcEniSlave.SlavePort.PortType[]{
                        Slave.GetPortPhysics( outputport.Port.Name )};
                }
                else if (Slave.Ports.FirstOrDefault(p => p.Name == outputport.Port.Name && p.ConnectedSlave != null) != null)
                {
                    return new EcEniEngine.EcEniSlave.SlavePort.PortType[]{
                        Slave.GetPortPhysics( outputport.Port.Name )};
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the catalogue entry of the selected device once per count-box value, so a count
        /// of 3 asks FindEsiSlave three times.
        /// </summary>
        private List<EcEniSlave> GetSelectedEsiSlaves()
        {
            List<EcEniSlave> eniSlaves = new List<EcEniSlave>();
            EcEsiManager.Device device = this.slaveGroupListView1.GetSelectedDevice();
            if (device == null)
                return eniSlaves;
            int num = Decimal.ToInt32(this.numericUpDown_num.Value);
            // The count box minimum is 1, but the value is still clamped so at least one lookup is
            // made.
            if (num <= 0)
            {
                num = 1;
            }
            EcEniFile emiFile = this._Slave.Device.EniFile;
            for (int i = 0; i < num; i++)
            {
                EcEniSlave esiSlave = emiFile.FindEsiSlave(device.VendorId, device.ProductCode, device.RevisionNo, true);
                // Lookups that find nothing are dropped, so the list can be shorter than the count
                // or empty, which DoOK reports as nothing selected.
                if (esiSlave != null)
                {
                    eniSlaves.Add(esiSlave);
                }
            }
            return eniSlaves;
        }

        /// <summary>
        /// Wraps the selected module in a list, returning an empty list when none is picked so DoOK
        /// can branch on Count.
        /// </summary>
        private List<EcSlaveCfgMdp.ModuleEntry> GetSelectedModules()
        {
            List<EcSlaveCfgMdp.ModuleEntry> moduleNames = new List<EcSlaveCfgMdp.ModuleEntry>();
            EcSlaveCfgMdp.ModuleEntry moduleEntry = this.slaveGroupListView1.GetSelectedModule();
            if (moduleEntry == null)
                return moduleNames;
            moduleNames.Add(moduleEntry);
            return moduleNames;
        }

        /// <summary>
        /// Both buttons are disabled while the worker runs; every early return re-enables them.
        /// </summary>
        private void DoOK()
        {
            button_ok.Enabled = false;
            button_cancel.Enabled = false;
            List<EcEniSlave> slaves = GetSelectedEsiSlaves();
            List<EcSlaveCfgMdp.ModuleEntry> modules = GetSelectedModules();
            // The combined mode becomes plain slave append unless a module is chosen, so DoOK
            // takes the append path for slaves and the module path stays reachable.
            if (_Mode == EMode.EMdpOrSlaveSelectAppend && (slaves.Count > 0 || modules.Count == 0)) _Mode = EMode.ESlaveSelectAppend;
            if (_Mode == EMode.ESlaveSelectAppend || _Mode == EMode.ESlaveSelectInsert)
            {
                if (!(slaves.Count > 0))
                {
                    MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveAddForm_2","请选择从设备!"));
                    button_ok.Enabled = true;
                    button_cancel.Enabled = true;
                    return;
                }
                // Checks the whole batch against the project's slave limit before anything is
                // changed.
                if (!CheckMaxSlaveCount(slaves.Count))
                {
                    MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveAddForm_3","从设备数量超过最大值!"));
                    button_ok.Enabled = true;
                    button_cancel.Enabled = true;
                    return;
                }
                EcEmi emi = _Slave.Device.Emi;
                // The test does not depend on the loop variable: when the master lacks the SoE
                // feature and the anchor slave supports OutputIsHoldToLast, the list is emptied
                // and the next check reports the device as unsupported.
                foreach (EcEniSlave slave in slaves)
                {
                    if (!emi.FeaturesGrp["SoE"].GetAsBoolean(EcEmiProperty.EObject.Master))  //Soe不存在
                    {
                        if (_Slave.IsSupportedByEniSlave( EcEniSlave.EFeature.OutputIsHoldToLast ))
                        {
                            slaves.Clear();
                            break;
                        }
                    }
                }
                if (!(slaves.Count > 0))
                {
                    MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveAddForm_4", "从设备不支持!"));
                    button_ok.Enabled = true;
                    button_cancel.Enabled = true;
                    return;
                }
            }
            // Slaves take priority over a module; the module path runs only when no slave was
            // collected.
            if (slaves.Count > 0)
            {
                OutputPort port = this.comboBox_outputport.SelectedItem as OutputPort;
                if (port == null)
                {
                    MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveAddForm_5", "请选择连接输出端口!"));
                    button_ok.Enabled = true;
                    button_cancel.Enabled = true;
                    return;
                }
                // The tree edit runs on a pool thread; slaves and port are captured, and only the
                // UI work goes back through Invoke.
                ThreadPool.QueueUserWorkItem(o =>
                {
                    if (this._Mode == EMode.ESlaveSelectAppend)
                    {
                        this._Slave.AppendSlaves(slaves, port.Port.Name, false);
                    }
                    else
                    {
                        this._Slave.InsertAfterSlaves(slaves, port.Port.Name);
                    }
                    // Addresses and defaults are refreshed after the structural change and before
                    // listeners are told through OnSlaveChanged.
                    EtherCATContext.UpdateAddress();
                    EtherCATContext.UpdateDefault();
                    if (this._Mode == EMode.ESlaveSelectAppend)
                    {
                        // Moves the anchor to the device's last slave so the next OK appends after
                        // the one just added; insert mode keeps the old anchor.
                        this._Slave = this._Slave.Device.Slaves[this._Slave.Device.Slaves.Count - 1];
                    }
                    EtherCATContext.OnSlaveChanged();
                    try
                    {
                        this.Invoke((MethodInvoker)delegate()
                        {
                            button_ok.Enabled = true;
                            button_cancel.Enabled = true;
                            // The port list follows the new parent, so the next OK hangs on its port;
                            // the device picked stays picked for that OK.
                            if (this._Mode == EMode.ESlaveSelectAppend)
                            {
                                this.comboBox_outputport.SelectedIndexChanged -= this.comboBox_outputport_SelectedIndexChanged;
                                InitComboBoxOutputPort();
                                this.comboBox_outputport.SelectedIndexChanged += this.comboBox_outputport_SelectedIndexChanged;
                            }
                        });
                    }
                    catch (Exception)
                    {
                    }
                });
            }
            else if (modules.Count > 0)
            {
                // Only the first selected module is used; it is looked up again by its ident in
                // the anchor slave's MDP data.
                ThreadPool.QueueUserWorkItem(o =>
                {
                    EcSlaveCfgMdp.ModuleEntry entry = this._Slave.MdpData.FindModuleEntry(modules[0].ModuleIdent);
                    // If the module is not found or there is no slot, nothing is applied but the
                    // dialog still closes with OK.
                    if (entry != null && this._Slot != null)
                    {
                        this._Slave.MdpData.ApplySlot(this._Slot, entry, false);
                    }
                    try
                    {
                        this.Invoke((MethodInvoker)delegate()
                        {
                            this.DialogResult = DialogResult.OK;
                            this.Close();
                        });
                    }
                    catch (Exception)
                    {
                        // As in the slave path, an Invoke failure here (form closed meanwhile) is
                        // swallowed.
                    }
                });
            }
        }
        /// <summary>
        /// Delegates to the project explorer's check; by default the slaves already present count
        /// toward the limit.
        /// </summary>
        private bool CheckMaxSlaveCount(int slavesToAdd, bool ignoreCurrentCount = false)
        {
            return ProjectExplorerControl.CheckMaxSlaveCount(_Slave, slavesToAdd, ignoreCurrentCount);
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            DoOK();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Reads all filter inputs from the controls and passes them to the list view; "all
        /// vendors" becomes UInt32.MaxValue and the search text is trimmed.
        /// </summary>
        private void ReloadDevices()
        {
            ComboBoxItemVendor selVendor = comboBox_vendors.SelectedItem as ComboBoxItemVendor;
            uint vendorId = 0;
            if (selVendor.Vendor == null)
            {
                vendorId = UInt32.MaxValue;
            }
            else
            {
                vendorId = selVendor.Vendor.Id;
            }
            bool isShow = checkBox_showhide.Checked;
            string search = textBox_search.Text.Trim();
            EcEniEngine.EcEniSlave.SlavePort.PortType[] phyForParent = GetPhysicsFilter(true);
            EcEniEngine.EcEniSlave.SlavePort.PortType[] phyForChild = GetPhysicsFilter(false);
            slaveGroupListView1.ListDevice(vendorId, isShow, phyForParent ,phyForChild , search);
        }

        private void ReloadDevicesFromMdp()
        {
            // Turns plain slave append into the combined mode so a module choice can be honoured
            // by DoOK.
            if (_Mode == EMode.ESlaveSelectAppend) _Mode = EMode.EMdpOrSlaveSelectAppend;
            ReadOnlyCollection<EcSlaveCfgMdp.Module> modules = _Slave.MdpData.Modules;
        }

        /// <summary>
        /// Rebuilds the port list and selects the first entry, which fires SelectedIndexChanged and
        /// so reloads the device list; an empty list leaves no selection.
        /// </summary>
        private void InitComboBoxOutputPort()
        {
            this.comboBox_outputport.Items.Clear();
            List<OutputPort> ports = this.FillOutputPorts();
            for (int i = 0; i < ports.Count; i++)
            {
                OutputPort item = ports[i];
                this.comboBox_outputport.Items.Add(item);
            }
            if (this.comboBox_outputport.Items.Count > 0)
            {
                this.comboBox_outputport.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Offers only the anchor slave's output ports, filtered by mode and slot.
        /// </summary>
        private List<OutputPort> FillOutputPorts()
        {
            List<OutputPort> ports = new List<OutputPort>();
            for (int i = 0; i < this.Slave.Ports.Count; i++)
            {
                EcSlave.SlavePort port = this.Slave.Ports[i];
                if (port.IsOutput)
                {
                    // Backplane ports are offered only when a slot was given.
                    if (_Slot == null && port.Type == EcSlave.SlavePort.PortType.ePT_Backplane) continue;
                    // In append modes a port that already has a slave is skipped, and once the
                    // device reaches MaxSlaveCount (when above 0) non-backplane ports are dropped,
                    // e.g. limit 16 with 16 slaves leaves only backplane ports.
                    if (this.Mode == EMode.ESlaveSelectAppend
                        || this.Mode == EMode.EMdpOrSlaveSelectAppend
                        || this.Mode == EMode.EMdpSelectAppend)
                    {
                        if (port.ConnectedSlave != null) continue;
                        if (port.Type != EcSlave.SlavePort.PortType.ePT_Backplane)
                        {
                            int maxCount = int.Parse(Slave.Device.Emi.MasterGrp["MaxSlaveCount"].Value);
                            if (maxCount > 0 && Slave.Device.Slaves.Count >= maxCount) continue;
                        }
                    }
                    // Pure MDP modes keep only the MDP port; insert mode keeps connected ports
                    // because inserting goes after them.
                    if ((this.Mode == EMode.EMdpSelectInsert || this.Mode == EMode.EMdpSelectAppend)
                        && port.Name != EcSlave.SlavePort.PortName.ePN_MDP)
                        continue;

                    ports.Add(new OutputPort
                        {
                            Name = this.GetPortName(port),
                            Port = port
                        });
                }
            }
            return ports;
        }

        /// <summary>
        /// Builds the label from port name and physics, e.g. "Port B, E-Bus"; a port with type
        /// ePT_None shows only "Port B", and unmatched values give "Unknown".
        /// </summary>
        private string GetPortName(EcSlave.SlavePort port)
        {
            string name = "Unknown";
            if (port.Name == EcSlave.SlavePort.PortName.ePN_A)
            {
                name = "Port A";
            }
            else if (port.Name == EcSlave.SlavePort.PortName.ePN_B)
            {
                name = "Port B";
            }
            else if (port.Name == EcSlave.SlavePort.PortName.ePN_C)
            {
                name = "Port C";
            }
            else if (port.Name == EcSlave.SlavePort.PortName.ePN_D)
            {
                name = "Port D";
            }
            else if (port.Name == EcSlave.SlavePort.PortName.ePN_MDP)
            {
                name = "Port MDP";
            }
            string type = "Unknown";
            if (port.Type == EcSlave.SlavePort.PortType.ePT_MII)
            {
                type = "MII";
            }
            else if (port.Type == EcSlave.SlavePort.PortType.ePT_EBus)
            {
                type = "E-Bus";
            }
            else if (port.Type == EcSlave.SlavePort.PortType.ePT_Backplane)
            {
                type = "Backplane";
            }
            if (port.Type == EcSlave.SlavePort.PortType.ePT_None)
            {
                return name;
            }
            return string.Format("{0}, {1}", name, type);
        }

        private void comboBox_vendors_SelectedIndexChanged(object sender, EventArgs e)
        {
            ReloadDevices();
        }

        private void checkBox_showhide_CheckedChanged(object sender, EventArgs e)
        {
            ReloadDevices();
        }

        private void comboBox_outputport_SelectedIndexChanged(object sender, EventArgs e)
        {
            ReloadDevices();
        }

        /// <summary>
        /// Debounce: the first keystroke starts one worker, and later keystrokes only push the
        /// timestamp forward.
        /// </summary>
        private void textBox_search_TextChanged(object sender, EventArgs e)
        {
            if (_IsSearch)
            {
                _SearchTime = DateTime.Now;
            }
            else
            {
                _IsSearch = true;
                _SearchTime = DateTime.Now;
                ThreadPool.QueueUserWorkItem(a =>
                {
                    // Polls every 100 ms until 500 ms pass without typing, e.g. keys at 0, 200 and
                    // 400 ms give a reload at about 900 to 1000 ms.
                    while (true)
                    {
                        var span = DateTime.Now - _SearchTime;
                        if (span.TotalMilliseconds >= 500)
                        {
                            break;
                        }
                        Thread.Sleep(100);
                    }
                    try
                    {
                        // The reload must run on the UI thread; an Invoke failure, such as when
                        // the form has closed, is ignored.
                        this.Invoke((MethodInvoker)delegate()
                        {
                            ReloadDevices();
                        });
                    }
                    catch (Exception)
                    {
                    }
                    // Cleared after the reload so the next keystroke starts a new worker.
                    _IsSearch = false;
                });
            }
        }
    }
}
