// Stand-in for the EtherCAT configuration engine: one slave of a device, its ports and its
// place in the bus tree, and its part of the project/ENI XML.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;
using EcEniEngine;

namespace EcCore
{
    public class EcSlave
    {
        public class SlavePort
        {
            public enum PortName
            {
                ePN_A,
                ePN_B,
                ePN_C,
                ePN_D,
                ePN_MDP
            }

            public enum PortType
            {
                ePT_None,
                ePT_MII,
                ePT_EBus,
                ePT_Backplane
            }

            public PortName Name { get; internal set; }
            public PortType Type { get; internal set; }
            public bool IsOutput { get; internal set; }
            public EcSlave ConnectedSlave { get; internal set; }
            internal EcSlave Owner;
        }

        private readonly List<SlavePort> _Ports = new List<SlavePort>();

        /// <summary>The master's own slave: one output port.</summary>
        internal EcSlave(EcDevice dev)
        {
            Device = dev;
            IsRootSlave = true;
            _Ports.Add(new SlavePort { Name = SlavePort.PortName.ePN_A, Type = SlavePort.PortType.ePT_MII, IsOutput = true, Owner = this });
            InitData(null);
        }

        internal EcSlave(EcDevice dev, EcEniSlave eni, uint vendorId, uint productCode, uint revisionNo)
        {
            Device = dev;
            EniSlave = eni;
            VendorId = vendorId;
            ProductCode = productCode;
            RevisionNo = revisionNo;
            if (eni != null)
            {
                Name = eni.Name;
                Type = eni.Type;
                VendorName = eni.VendorName;
                EsiFileName = eni.EsiFileName;
                Description = eni.Name;
            }
            else
            {
                Name = string.Format("Unknown (0x{0:X8}:0x{1:X8})", vendorId, productCode);
                Type = "Unknown";
            }

            EcEniSlave.SlavePort.PortType[] phys = eni != null ? eni.PortPhysics : new[] { EcEniSlave.SlavePort.PortType.MII, EcEniSlave.SlavePort.PortType.MII };
            for (int i = 0; i < phys.Length && i < 4; i++)
            {
                if (phys[i] == EcEniSlave.SlavePort.PortType.None) continue;
                _Ports.Add(new SlavePort
                {
                    Name = (SlavePort.PortName)i,
                    Type = phys[i] == EcEniSlave.SlavePort.PortType.EBus ? SlavePort.PortType.ePT_EBus : SlavePort.PortType.ePT_MII,
                    IsOutput = i > 0,
                    Owner = this
                });
            }
            InitData(eni);
        }

        private void InitData(EcEniSlave eni)
        {
            PdosData = new EcSlaveCfgPdo(eni);
            CoeData = new EcSlaveCfgCoe(eni);
            DcData = new EcSlaveCfgDc(eni, Device.SettingsData.Settings.CycleTimeUs);
            MdpData = new EcSlaveCfgMdp(eni);
            SettingsData = new EcSlaveCfgSettings();
            VariablesData = new EcSlaveCfgVariables(this);
            SoeData = new EcSlaveCfgMailbox();
            EoeData = new EcSlaveCfgMailbox();
            AoeData = new EcSlaveCfgMailbox();
        }

        public uint VendorId { get; private set; }
        public uint ProductCode { get; private set; }
        public uint RevisionNo { get; private set; }
        /// <summary>Fixed station address; set by the configuration tool.</summary>
        public int Address { get; set; }
        private string _Name;
        /// <summary>The root slave's name is its device's name.</summary>
        public string Name
        {
            get { return IsRootSlave ? Device.Name : _Name; }
            set
            {
                if (IsRootSlave) Device.Name = value;
                else _Name = value;
            }
        }
        public string Description { get; private set; }
        public string DisplayName
        {
            get { return Name; }
        }
        public string VendorName { get; private set; }
        public string Type { get; private set; }
        public string EsiFileName { get; private set; }
        public EcDevice Device { get; private set; }
        public bool IsDisabled
        {
            get { return false; }
        }
        public bool IsRootSlave { get; private set; }
        public bool IsSafetySlave
        {
            get { return false; }
        }
        public bool LinkedCopyLinkSlave
        {
            get { return false; }
        }
        public EcEniSlave EniSlave { get; private set; }

        public EcSlaveCfgPdo PdosData { get; private set; }
        public EcSlaveCfgCoe CoeData { get; private set; }
        public EcSlaveCfgDc DcData { get; private set; }
        public EcSlaveCfgMdp MdpData { get; private set; }
        public EcSlaveCfgSettings SettingsData { get; private set; }
        public EcSlaveCfgVariables VariablesData { get; private set; }
        public EcSlaveCfgMailbox SoeData { get; private set; }
        public EcSlaveCfgMailbox EoeData { get; private set; }
        public EcSlaveCfgMailbox AoeData { get; private set; }

        public IList<SlavePort> Ports
        {
            get { return _Ports.AsReadOnly(); }
        }

        /// <summary>The port of the parent this slave hangs on, or null.</summary>
        internal SlavePort ParentPort { get; private set; }

        public bool CanAppendSlaves()
        {
            return _Ports.Any(p => p.IsOutput && p.ConnectedSlave == null);
        }

        public bool CanInsertAfterSlaves()
        {
            return _Ports.Any(p => p.IsOutput && p.ConnectedSlave != null);
        }

        /// <summary>
        /// This slave and whatever hangs on its second and later output ports; the slave on its
        /// first used output port moves up into its place.
        /// </summary>
        public IEnumerable<EcSlave> GetSlaveToRemove()
        {
            if (IsRootSlave) return null;
            List<EcSlave> list = new List<EcSlave> { this };
            bool first = true;
            foreach (SlavePort p in _Ports.Where(x => x.IsOutput && x.ConnectedSlave != null))
            {
                if (first)
                {
                    first = false;
                    continue;
                }
                AddSubtree(p.ConnectedSlave, list);
            }
            return list;
        }

        private static void AddSubtree(EcSlave s, List<EcSlave> list)
        {
            list.Add(s);
            foreach (SlavePort p in s._Ports.Where(x => x.IsOutput && x.ConnectedSlave != null))
            {
                AddSubtree(p.ConnectedSlave, list);
            }
        }

        public bool IsSupportedByEniSlave(EcEniSlave.EFeature feature)
        {
            return EniSlave != null && EniSlave.Supports(feature);
        }

        public EcEniSlave.SlavePort.PortType GetPortPhysics(SlavePort.PortName name)
        {
            SlavePort p = _Ports.FirstOrDefault(x => x.Name == name);
            if (p == null) return EcEniSlave.SlavePort.PortType.None;
            return p.Type == SlavePort.PortType.ePT_EBus ? EcEniSlave.SlavePort.PortType.EBus : EcEniSlave.SlavePort.PortType.MII;
        }

        /// <summary>
        /// Hangs the new slaves, chained one after the other, on the given free output port.
        /// </summary>
        public void AppendSlaves(List<EcEniSlave> slaves, SlavePort.PortName portName, bool select)
        {
            SlavePort port = _Ports.FirstOrDefault(p => p.Name == portName && p.IsOutput);
            if (port == null || port.ConnectedSlave != null) throw new InvalidOperationException("Port is not free");
            EcSlave last = Chain(slaves);
            if (last == null) return;
            Connect(port, _Chained[0]);
            Device.Renumber();
        }

        /// <summary>
        /// Puts the new slaves between this slave and the slave on the given output port.
        /// </summary>
        public void InsertAfterSlaves(List<EcEniSlave> slaves, SlavePort.PortName portName)
        {
            SlavePort port = _Ports.FirstOrDefault(p => p.Name == portName && p.IsOutput);
            if (port == null) throw new InvalidOperationException("No such port");
            EcSlave follower = port.ConnectedSlave;
            EcSlave last = Chain(slaves);
            if (last == null) return;
            if (follower != null) follower.Disconnect();
            Connect(port, _Chained[0]);
            if (follower != null)
            {
                SlavePort outPort = last._Ports.FirstOrDefault(p => p.IsOutput && p.ConnectedSlave == null);
                if (outPort != null) last.Connect(outPort, follower);
            }
            Device.Renumber();
        }

        private List<EcSlave> _Chained;

        private EcSlave Chain(List<EcEniSlave> slaves)
        {
            _Chained = new List<EcSlave>();
            foreach (EcEniSlave eni in slaves)
            {
                EcSlave s = new EcSlave(Device, eni, eni.VendorId, eni.ProductCode, eni.RevisionNo);
                if (_Chained.Count > 0)
                {
                    EcSlave prev = _Chained[_Chained.Count - 1];
                    SlavePort outPort = prev._Ports.FirstOrDefault(p => p.IsOutput && p.ConnectedSlave == null);
                    if (outPort == null) break;
                    prev.Connect(outPort, s);
                }
                _Chained.Add(s);
            }
            return _Chained.Count > 0 ? _Chained[_Chained.Count - 1] : null;
        }

        internal void Connect(SlavePort port, EcSlave child)
        {
            port.ConnectedSlave = child;
            child.ParentPort = port;
        }

        internal void Disconnect()
        {
            if (ParentPort != null)
            {
                ParentPort.ConnectedSlave = null;
                ParentPort = null;
            }
        }

        internal void WriteXml(XmlElement sn)
        {
            XmlElement info = X.Add(sn, "Info");
            X.Add(info, "Name", Name ?? "");
            X.Add(info, "PhysAddr", Address.ToString(CultureInfo.InvariantCulture));
            X.Add(info, "VendorId", X.Hex(VendorId));
            X.Add(info, "ProductCode", X.Hex(ProductCode));
            X.Add(info, "RevisionNo", X.Hex(RevisionNo));
            if (ParentPort != null)
            {
                X.Add(info, "PreviousPort", ParentPort.Name.ToString());
            }

            XmlElement pd = X.Add(sn, "ProcessData");
            PdosData.WriteXml(pd);

            XmlElement mbx = X.Add(sn, "Mailbox");
            CoeData.WriteXml(X.Add(mbx, "CoE"));

            DcData.WriteXml(X.Add(sn, "DC"));
            SettingsData.WriteXml(X.Add(sn, "Settings"));
        }

        internal void ReadXml(XmlElement sn)
        {
            XmlNode info = sn.SelectSingleNode("Info");
            string name = X.Text(info, "Name");
            if (!string.IsNullOrEmpty(name)) Name = name;
            string addr = X.Text(info, "PhysAddr");
            if (!string.IsNullOrEmpty(addr)) Address = int.Parse(addr, CultureInfo.InvariantCulture);

            XmlElement pd = sn.SelectSingleNode("ProcessData") as XmlElement;
            if (pd != null) PdosData.ReadXml(pd);
            XmlElement coe = sn.SelectSingleNode("Mailbox/CoE") as XmlElement;
            if (coe != null) CoeData.ReadXml(coe);
            XmlElement dc = sn.SelectSingleNode("DC") as XmlElement;
            if (dc != null) DcData.ReadXml(dc);
            XmlElement st = sn.SelectSingleNode("Settings") as XmlElement;
            if (st != null) SettingsData.ReadXml(st);
        }
    }
}
