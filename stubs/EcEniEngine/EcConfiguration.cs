// Stand-in for the EtherCAT configuration engine: the application instance, the master
// description (EMI), the configuration with its devices, and project/ENI files as plain XML.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;
using EcEniEngine;

namespace EcCore
{
    /// <summary>
    /// One engine instance: ESI library, master descriptions and the current configuration.
    /// </summary>
    public class EcAppInstance
    {
        public EcAppInstance(string esiFolder)
        {
            EsiManager = new EcEsiManager(esiFolder);
            EmiManager = new EcEmiManager();
            Configuration = new EcConfiguration(this);
        }

        public EcConfiguration Configuration { get; private set; }
        public EcEmiManager EmiManager { get; private set; }
        public EcEsiManager EsiManager { get; private set; }
    }

    public class EcEmiManager
    {
        public List<EcEmi> Emis { get; } = new List<EcEmi>();

        public EcEmiManager()
        {
            Emis.Add(EcEmi.CreateDefault());
        }
    }

    /// <summary>
    /// Master description: named groups of properties.
    /// </summary>
    public class EcEmi
    {
        public class Group
        {
            private readonly Dictionary<string, EcEmiProperty> _Props = new Dictionary<string, EcEmiProperty>();

            public EcEmiProperty this[string name]
            {
                get { return _Props[name]; }
            }

            public IEnumerable<KeyValuePair<string, EcEmiProperty>> Properties
            {
                get { return _Props; }
            }

            internal void Add(string name, string value, string description, bool visible = true, bool isFixed = true)
            {
                _Props[name] = new EcEmiProperty { Value = value, Description = description, Visible = visible, Fixed = isFixed };
            }
        }

        public string Description { get; private set; }
        public byte[] ImageData16X14 { get; private set; }
        public Group MasterGrp { get; } = new Group();
        public Group FeaturesGrp { get; } = new Group();
        public Group DcGrp { get; } = new Group();
        public Group ParamsGrp { get; } = new Group();

        internal static EcEmi CreateDefault()
        {
            EcEmi emi = new EcEmi { Description = "EtherCAT Master" };
            emi.MasterGrp.Add("MaxSlaveCount", "0", "Max. slave count (0 = no limit)");
            emi.FeaturesGrp.Add("SoE", "1", "Servo profile over EtherCAT");
            emi.DcGrp.Add("ClockAdjustment", "1", "DC clock adjustment", true, false);
            emi.ParamsGrp.Add("MaxSlaveCount", "0", "Max. slave count (0 = no limit)");
            emi.ParamsGrp.Add("MinCycleTime", "125", "Min. cycle time (us)");
            emi.ParamsGrp.Add("MaxCycleTime", "4000", "Max. cycle time (us)");
            return emi;
        }
    }

    public class EcEmiProperty
    {
        public enum EObject
        {
            Master
        }

        public string Value { get; internal set; }
        public string Description { get; internal set; }
        public bool Visible { get; internal set; }
        public bool Fixed { get; internal set; }

        public bool GetAsBoolean(EObject obj)
        {
            return Value == "1" || string.Equals(Value, "true", StringComparison.OrdinalIgnoreCase);
        }
    }

    /// <summary>
    /// The configuration: a list of master devices.
    /// </summary>
    public class EcConfiguration
    {
        private readonly EcAppInstance _App;
        private readonly List<EcDevice> _Devices = new List<EcDevice>();

        internal EcConfiguration(EcAppInstance app)
        {
            _App = app;
        }

        public IList<EcDevice> Devices
        {
            get { return _Devices; }
        }

        public EcDevice CreateDevice(EcEmi emi)
        {
            return new EcDevice(_App, emi);
        }

        public void AddDevice(EcDevice dev)
        {
            if (!_Devices.Contains(dev)) _Devices.Add(dev);
        }

        public void RemoveDevice(EcDevice dev)
        {
            _Devices.Remove(dev);
        }

        public void Reset()
        {
            _Devices.Clear();
        }

        /// <summary>
        /// Reads a project written by Save: one Device element per master under the root.
        /// </summary>
        public void Load(Stream stream, string rootName)
        {
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.Load(stream);
            XmlNode root = doc.SelectSingleNode("/" + rootName);
            if (root == null) throw new InvalidDataException("Missing root element " + rootName);
            foreach (XmlElement dn in root.SelectNodes("Device"))
            {
                string emiName = dn.GetAttribute("Emi");
                EcEmi emi = _App.EmiManager.Emis.FirstOrDefault(e => e.Description == emiName) ?? _App.EmiManager.Emis[0];
                EcDevice dev = CreateDevice(emi);
                dev.Name = dn.HasAttribute("Name") ? dn.GetAttribute("Name") : null;
                dev.ReadXml(dn);
                AddDevice(dev);
            }
        }

        public void Save(Stream stream, bool compact)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("EtherCAT");
            doc.AppendChild(root);
            foreach (EcDevice dev in _Devices)
            {
                XmlElement dn = doc.CreateElement("Device");
                if (dev.Name != null) dn.SetAttribute("Name", dev.Name);
                dn.SetAttribute("Emi", dev.Emi.Description);
                dev.WriteXml(dn);
                root.AppendChild(dn);
            }
            XmlWriterSettings ws = new XmlWriterSettings { Indent = !compact, Encoding = new System.Text.UTF8Encoding(false) };
            using (XmlWriter w = XmlWriter.Create(stream, ws))
            {
                doc.Save(w);
            }
        }
    }

    public class EcDeviceCfgSettings
    {
        public enum SettingsDcMode
        {
            Master,
            Reference
        }

        public class DeviceSettings
        {
            public uint CycleTimeUs { get; set; } = 1000;
            public SettingsDcMode DcMode { get; set; } = SettingsDcMode.Master;
            public bool ContinuousRunTimeMeasuring { get; set; }
            public bool SyncWindowMonitoring { get; set; }
            public bool SystemTime64Bit { get; set; }
            public uint InitCmdsRetries { get; set; } = 3;
        }

        public DeviceSettings Settings { get; private set; } = new DeviceSettings();

        public void Write(DeviceSettings settings, bool applyToSlaves)
        {
            Settings = settings;
        }
    }

    /// <summary>
    /// One master with its bus. Slaves form a tree through their ports; Slaves lists the enabled
    /// slaves in bus order (depth first, output ports in order).
    /// </summary>
    public class EcDevice
    {
        public class DisabledSlave
        {
            public EcSlave Head { get; internal set; }
            public IEnumerable<EcSlave> Children { get; internal set; }
        }

        private readonly EcAppInstance _App;
        private readonly List<EcSlave> _Slaves = new List<EcSlave>();

        internal EcDevice(EcAppInstance app, EcEmi emi)
        {
            _App = app;
            Emi = emi;
            EniFile = new EcEniFile(app.EsiManager);
            RootSlave = new EcSlave(this);
        }

        public string Name { get; set; }
        public EcEmi Emi { get; private set; }
        public EcSlave RootSlave { get; private set; }
        public EcDeviceCfgSettings SettingsData { get; } = new EcDeviceCfgSettings();
        public EcEniFile EniFile { get; private set; }

        public IList<EcSlave> Slaves
        {
            get { return _Slaves.AsReadOnly(); }
        }

        public IEnumerable<DisabledSlave> DisabledSlaves
        {
            get { return new DisabledSlave[0]; }
        }

        /// <summary>
        /// A slave of the given identity. Without an ESI description it is an unknown slave with
        /// two MII ports and no process data (EsiFileName null).
        /// </summary>
        public EcSlave CreateSlave(uint vendorId, uint productCode, uint revisionNo)
        {
            EcEniSlave eni = EniFile.FindEsiSlave(vendorId, productCode, revisionNo, true);
            return new EcSlave(this, eni, vendorId, productCode, revisionNo);
        }

        /// <summary>Appends at the free output port of the last slave of the bus.</summary>
        public void AddSlave(EcSlave slave)
        {
            EcSlave last = _Slaves.Count > 0 ? _Slaves[_Slaves.Count - 1] : RootSlave;
            EcSlave.SlavePort port = last.Ports.FirstOrDefault(p => p.IsOutput && p.ConnectedSlave == null);
            if (port == null) throw new InvalidOperationException("No free port");
            last.Connect(port, slave);
            Renumber();
        }

        public void RemoveSlave(EcSlave slave, bool keepChildren)
        {
            List<EcSlave> removed = slave.GetSlaveToRemove().ToList();
            EcSlave.SlavePort parentPort = slave.ParentPort;
            EcSlave.SlavePort firstOut = slave.Ports.FirstOrDefault(p => p.IsOutput && p.ConnectedSlave != null && !removed.Contains(p.ConnectedSlave));
            EcSlave follower = firstOut == null ? null : firstOut.ConnectedSlave;
            foreach (EcSlave s in removed)
            {
                s.Disconnect();
            }
            if (follower != null)
            {
                follower.Disconnect();
                if (parentPort != null) parentPort.Owner.Connect(parentPort, follower);
            }
            Renumber();
        }

        public void ClearAllSlaves()
        {
            foreach (var p in RootSlave.Ports) p.ConnectedSlave = null;
            Renumber();
        }

        internal void Renumber()
        {
            _Slaves.Clear();
            Walk(RootSlave);
        }

        private void Walk(EcSlave s)
        {
            foreach (EcSlave.SlavePort p in s.Ports.Where(x => x.IsOutput))
            {
                if (p.ConnectedSlave != null)
                {
                    _Slaves.Add(p.ConnectedSlave);
                    Walk(p.ConnectedSlave);
                }
            }
        }

        /// <summary>
        /// Process data offsets (bits) of every enabled slave, inputs and outputs counted apart.
        /// </summary>
        internal void LayoutProcessImage(EcSlave target, List<EcSlaveCfgVariables.Variable> vars)
        {
            uint inOffset = 0, outOffset = 0;
            foreach (EcSlave s in _Slaves)
            {
                foreach (EcSlaveCfgPdo.Pdo pdo in s.PdosData.Pdos.Where(p => p.Sm.HasValue))
                {
                    foreach (EcSlaveCfgPdo.PdoEntry e in pdo.PdoEntries)
                    {
                        uint off = pdo.IsOutput ? outOffset : inOffset;
                        if (s == target)
                        {
                            vars.Add(new EcSlaveCfgVariables.Variable
                            {
                                Name = string.Format("{0}.{1}.{2}", s.DisplayName, pdo.Name, e.Name),
                                PdoIndex = pdo.Index,
                                PdoEntryIndex = e.Index,
                                PdoEntrySubIndex = e.Subindex,
                                Offset = off,
                                Size = e.BitLen,
                                IsAlignmentEntry = e.Index == 0,
                                IsOutput = pdo.IsOutput
                            });
                        }
                        if (pdo.IsOutput) outOffset += e.BitLen; else inOffset += e.BitLen;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the ENI: the master and each slave with identity, address, process data, CoE
        /// init commands and DC settings.
        /// </summary>
        public bool GenerateEni(Stream stream, bool compact, bool withComments)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("EtherCATConfig");
            doc.AppendChild(root);
            XmlElement config = doc.CreateElement("Config");
            root.AppendChild(config);
            WriteConfig(config);
            XmlWriterSettings ws = new XmlWriterSettings { Indent = !compact, Encoding = new System.Text.UTF8Encoding(false) };
            using (XmlWriter w = XmlWriter.Create(stream, ws))
            {
                doc.Save(w);
            }
            return true;
        }

        /// <summary>
        /// Replaces the bus by the slaves of an ENI file (as written by GenerateEni), chained in
        /// file order.
        /// </summary>
        public bool ImportEni(string file)
        {
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            try
            {
                doc.Load(file);
            }
            catch (Exception)
            {
                return false;
            }
            XmlNode config = doc.SelectSingleNode("/EtherCATConfig/Config");
            if (config == null) return false;
            ReadConfig(config);
            return true;
        }

        internal void WriteXml(XmlElement dn)
        {
            XmlElement config = dn.OwnerDocument.CreateElement("Config");
            dn.AppendChild(config);
            WriteConfig(config);
        }

        internal void ReadXml(XmlElement dn)
        {
            XmlNode config = dn.SelectSingleNode("Config");
            if (config != null) ReadConfig(config);
        }

        private void WriteConfig(XmlElement config)
        {
            XmlDocument doc = config.OwnerDocument;
            XmlElement master = X.Add(config, "Master");
            X.Add(X.Add(master, "Info"), "Name", Name ?? Emi.Description);
            EcDeviceCfgSettings.DeviceSettings ds = SettingsData.Settings;
            X.Add(master, "CycleTime", ds.CycleTimeUs.ToString(CultureInfo.InvariantCulture));
            XmlElement mdc = X.Add(master, "DC");
            mdc.SetAttribute("Mode", ds.DcMode.ToString());
            mdc.SetAttribute("ContinuousRunTimeMeasuring", X.B(ds.ContinuousRunTimeMeasuring));
            mdc.SetAttribute("SyncWindowMonitoring", X.B(ds.SyncWindowMonitoring));
            mdc.SetAttribute("SystemTime64Bit", X.B(ds.SystemTime64Bit));
            X.Add(master, "InitCmdsRetries", ds.InitCmdsRetries.ToString(CultureInfo.InvariantCulture));

            foreach (EcSlave s in _Slaves)
            {
                XmlElement sn = X.Add(config, "Slave");
                s.WriteXml(sn);
            }
        }

        private void ReadConfig(XmlNode config)
        {
            XmlNode master = config.SelectSingleNode("Master");
            if (master != null)
            {
                EcDeviceCfgSettings.DeviceSettings ds = SettingsData.Settings;
                string ct = X.Text(master, "CycleTime");
                if (ct != null) ds.CycleTimeUs = uint.Parse(ct, CultureInfo.InvariantCulture);
                string retries = X.Text(master, "InitCmdsRetries");
                if (retries != null) ds.InitCmdsRetries = uint.Parse(retries, CultureInfo.InvariantCulture);
                XmlElement mdc = master.SelectSingleNode("DC") as XmlElement;
                if (mdc != null)
                {
                    ds.DcMode = (EcDeviceCfgSettings.SettingsDcMode)Enum.Parse(typeof(EcDeviceCfgSettings.SettingsDcMode), mdc.GetAttribute("Mode"));
                    ds.ContinuousRunTimeMeasuring = mdc.GetAttribute("ContinuousRunTimeMeasuring") == "1";
                    ds.SyncWindowMonitoring = mdc.GetAttribute("SyncWindowMonitoring") == "1";
                    ds.SystemTime64Bit = mdc.GetAttribute("SystemTime64Bit") == "1";
                }
            }

            ClearAllSlaves();
            foreach (XmlElement sn in config.SelectNodes("Slave"))
            {
                XmlNode info = sn.SelectSingleNode("Info");
                EcSlave s = CreateSlave(X.UInt(X.Text(info, "VendorId")), X.UInt(X.Text(info, "ProductCode")), X.UInt(X.Text(info, "RevisionNo")));
                AddSlave(s);
                s.ReadXml(sn);
            }
            Renumber();
        }
    }

    /// <summary>XML helpers of the stand-in.</summary>
    internal static class X
    {
        public static XmlElement Add(XmlNode parent, string name, string text = null)
        {
            XmlElement e = parent.OwnerDocument.CreateElement(name);
            if (text != null) e.InnerText = text;
            parent.AppendChild(e);
            return e;
        }

        public static string Text(XmlNode node, string path)
        {
            if (node == null) return null;
            XmlNode n = node.SelectSingleNode(path);
            return n == null ? null : n.InnerText;
        }

        public static string Hex(uint v)
        {
            return "#x" + v.ToString("X8", CultureInfo.InvariantCulture);
        }

        public static uint UInt(string s)
        {
            if (string.IsNullOrEmpty(s)) return 0;
            s = s.Trim();
            if (s.StartsWith("#x", StringComparison.OrdinalIgnoreCase) || s.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
            {
                return uint.Parse(s.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }
            return uint.Parse(s, CultureInfo.InvariantCulture);
        }

        public static uint? NUInt(XmlElement e, string attr)
        {
            return e.HasAttribute(attr) ? (uint?)UInt(e.GetAttribute(attr)) : null;
        }

        public static string B(bool b)
        {
            return b ? "1" : "0";
        }

        public static string D(double d)
        {
            return d.ToString("R", CultureInfo.InvariantCulture);
        }

        public static double Dbl(string s)
        {
            return string.IsNullOrEmpty(s) ? 0 : double.Parse(s, CultureInfo.InvariantCulture);
        }
    }
}
