// Stand-in for the EtherCAT configuration engine: the per-slave configuration data (PDO
// assignment and mapping, CoE objects and init commands, DC, MDP, settings, variables).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml;
using EcEniEngine;

namespace EcCore
{
    /// <summary>PDO assignment (Sm set = assigned) and mapping of a slave.</summary>
    public class EcSlaveCfgPdo
    {
        public class Pdo
        {
            public string Name { get; set; }
            public uint Index { get; set; }
            public uint? Sm { get; internal set; }
            public bool? Mandatory { get; internal set; }
            public bool Fixed { get; internal set; }
            public bool? Virtual { get; internal set; }
            public bool IsOutput { get; set; }
            public List<uint> Excluded { get; set; } = new List<uint>();
            public List<PdoEntry> PdoEntries { get; set; } = new List<PdoEntry>();
        }

        public class PdoEntry
        {
            public string Name { get; set; }
            public string Datatype { get; set; }
            public string Comment { get; set; }
            public uint Index { get; set; }
            public uint Subindex { get; set; }
            public uint BitLen { get; set; }
        }

        private readonly List<Pdo> _Pdos = new List<Pdo>();

        internal EcSlaveCfgPdo(EcEniSlave eni)
        {
            if (eni == null) return;
            foreach (EcEniSlave.PdoDef d in eni.Pdos)
            {
                _Pdos.Add(new Pdo
                {
                    Name = d.Name,
                    Index = d.Index,
                    Sm = d.Sm,
                    Mandatory = d.Mandatory,
                    Fixed = d.Fixed,
                    Virtual = false,
                    IsOutput = d.IsOutput,
                    Excluded = new List<uint>(d.Excluded),
                    PdoEntries = d.Entries.Select(e => new PdoEntry { Name = e.Name, Datatype = e.Datatype, Index = e.Index, Subindex = e.Subindex, BitLen = e.BitLen, Comment = "" }).ToList()
                });
            }
        }

        public ReadOnlyCollection<Pdo> Pdos
        {
            get { return _Pdos.AsReadOnly(); }
        }

        /// <summary>TxPDOs: data the slave sends to the master.</summary>
        public ReadOnlyCollection<Pdo> InputPdos
        {
            get { return _Pdos.Where(p => !p.IsOutput).ToList().AsReadOnly(); }
        }

        /// <summary>RxPDOs: data the master sends to the slave.</summary>
        public ReadOnlyCollection<Pdo> OutputPdos
        {
            get { return _Pdos.Where(p => p.IsOutput).ToList().AsReadOnly(); }
        }

        public ICollection GetSyncManagersOfPdo(Pdo pdo)
        {
            List<uint> sms = new List<uint>();
            if (pdo.Sm.HasValue) sms.Add(pdo.Sm.Value);
            return sms;
        }

        private static uint DefaultSm(Pdo pdo)
        {
            return pdo.IsOutput ? 2u : 3u;
        }

        /// <summary>
        /// Assigns or removes a PDO. Assigning removes the PDOs it excludes and those that exclude
        /// it. A mandatory PDO cannot be removed.
        /// </summary>
        public bool ChangeAssignment(Pdo pdo, bool selected, bool testOnly)
        {
            if (!_Pdos.Contains(pdo)) return false;
            if (!selected && (pdo.Mandatory ?? false)) return false;
            if (testOnly) return true;
            if (selected)
            {
                foreach (Pdo other in _Pdos)
                {
                    if (other == pdo || other.IsOutput != pdo.IsOutput) continue;
                    if (pdo.Excluded.Contains(other.Index) || other.Excluded.Contains(pdo.Index))
                    {
                        other.Sm = null;
                    }
                }
                pdo.Sm = DefaultSm(pdo);
            }
            else
            {
                pdo.Sm = null;
            }
            return true;
        }

        public bool MovePdo(Pdo pdo, int delta, bool testOnly)
        {
            List<Pdo> same = _Pdos.Where(p => p.IsOutput == pdo.IsOutput).ToList();
            int i = same.IndexOf(pdo);
            int j = i + delta;
            if (i < 0 || j < 0 || j >= same.Count) return false;
            if (testOnly) return true;
            int a = _Pdos.IndexOf(pdo);
            int b = _Pdos.IndexOf(same[j]);
            _Pdos[a] = same[j];
            _Pdos[b] = pdo;
            return true;
        }

        public bool MovePdoEntry(Pdo pdo, PdoEntry entry, int delta, bool testOnly)
        {
            int i = pdo.PdoEntries.IndexOf(entry);
            int j = i + delta;
            if (i < 0 || j < 0 || j >= pdo.PdoEntries.Count) return false;
            if (testOnly) return true;
            pdo.PdoEntries[i] = pdo.PdoEntries[j];
            pdo.PdoEntries[j] = entry;
            return true;
        }

        public bool Delete(Pdo pdo)
        {
            if (pdo.Mandatory ?? false) return false;
            return _Pdos.Remove(pdo);
        }

        /// <summary>
        /// Adds a new PDO. Its direction follows the CoE index ranges (0x1600-0x17FF RxPDO,
        /// 0x1A00-0x1BFF TxPDO); it starts unassigned.
        /// </summary>
        public void Add(Pdo pdo, List<uint> excluded, List<PdoEntry> entries, bool assign)
        {
            if (_Pdos.Any(p => p.Index == pdo.Index)) throw new ArgumentException(string.Format("PDO 0x{0:X4} exists", pdo.Index));
            pdo.Excluded = new List<uint>(excluded);
            pdo.PdoEntries = new List<PdoEntry>(entries);
            pdo.Virtual = true;
            pdo.Sm = assign ? (uint?)DefaultSm(pdo) : null;
            _Pdos.Add(pdo);
        }

        public void Write(Pdo pdo, List<uint> excluded, List<PdoEntry> entries, bool assign)
        {
            pdo.Excluded = new List<uint>(excluded);
            pdo.PdoEntries = new List<PdoEntry>(entries);
            if (assign) pdo.Sm = DefaultSm(pdo);
        }

        internal void WriteXml(XmlElement pd)
        {
            foreach (Pdo p in _Pdos)
            {
                XmlElement pn = X.Add(pd, p.IsOutput ? "RxPdo" : "TxPdo");
                if (p.Sm.HasValue) pn.SetAttribute("Sm", p.Sm.Value.ToString(CultureInfo.InvariantCulture));
                if (p.Fixed) pn.SetAttribute("Fixed", "1");
                if (p.Mandatory.HasValue) pn.SetAttribute("Mandatory", X.B(p.Mandatory.Value));
                if (p.Virtual.HasValue) pn.SetAttribute("Virtual", X.B(p.Virtual.Value));
                X.Add(pn, "Index", "#x" + p.Index.ToString("X4"));
                X.Add(pn, "Name", p.Name ?? "");
                foreach (uint ex in p.Excluded) X.Add(pn, "Exclude", "#x" + ex.ToString("X4"));
                foreach (PdoEntry e in p.PdoEntries)
                {
                    XmlElement en = X.Add(pn, "Entry");
                    X.Add(en, "Index", "#x" + e.Index.ToString("X4"));
                    X.Add(en, "SubIndex", e.Subindex.ToString(CultureInfo.InvariantCulture));
                    X.Add(en, "BitLen", e.BitLen.ToString(CultureInfo.InvariantCulture));
                    X.Add(en, "Name", e.Name ?? "");
                    if (e.Datatype != null) X.Add(en, "DataType", e.Datatype);
                    if (!string.IsNullOrEmpty(e.Comment)) X.Add(en, "Comment", e.Comment);
                }
            }
        }

        internal void ReadXml(XmlElement pd)
        {
            _Pdos.Clear();
            foreach (XmlElement pn in pd.SelectNodes("RxPdo|TxPdo"))
            {
                Pdo p = new Pdo
                {
                    IsOutput = pn.Name == "RxPdo",
                    Sm = X.NUInt(pn, "Sm"),
                    Fixed = pn.GetAttribute("Fixed") == "1",
                    Mandatory = pn.HasAttribute("Mandatory") ? (bool?)(pn.GetAttribute("Mandatory") == "1") : null,
                    Virtual = pn.HasAttribute("Virtual") ? (bool?)(pn.GetAttribute("Virtual") == "1") : null,
                    Index = X.UInt(X.Text(pn, "Index")),
                    Name = X.Text(pn, "Name")
                };
                foreach (XmlNode ex in pn.SelectNodes("Exclude")) p.Excluded.Add(X.UInt(ex.InnerText));
                foreach (XmlNode en in pn.SelectNodes("Entry"))
                {
                    p.PdoEntries.Add(new PdoEntry
                    {
                        Index = X.UInt(X.Text(en, "Index")),
                        Subindex = X.UInt(X.Text(en, "SubIndex")),
                        BitLen = X.UInt(X.Text(en, "BitLen")),
                        Name = X.Text(en, "Name"),
                        Datatype = X.Text(en, "DataType"),
                        Comment = X.Text(en, "Comment") ?? ""
                    });
                }
                _Pdos.Add(p);
            }
        }
    }

    public class EcSlaveCfgInitCmd
    {
        public enum ETransition
        {
            Undefined,
            IP,
            PS,
            PI,
            SP,
            SO,
            SI,
            OS,
            OP,
            OI,
            IB,
            BI,
            II,
            PP,
            SS
        }
    }

    /// <summary>CoE object dictionary and CoE init commands of a slave.</summary>
    public class EcSlaveCfgCoe
    {
        public class OdEntry
        {
            public uint Index { get; internal set; }
            public string Name { get; internal set; }
            public IList<OdSubEntry> SubEntries { get; } = new List<OdSubEntry>();
        }

        public class OdSubEntry
        {
            public uint SubIndex { get; internal set; }
            public string Name { get; internal set; }
            public string TypeAsString { get; internal set; }
            public uint BitLen { get; internal set; }
            public string ValueAsString { get; internal set; }
            public OdEntry Parent { get; internal set; }
            public ICollection<EcEniSlaveCoe.ECoeOdFlags> Flags { get; } = new List<EcEniSlaveCoe.ECoeOdFlags>();

            public string FlagsAsString
            {
                get { return string.Join(", ", Flags.Select(f => f.ToString()).ToArray()); }
            }

            /// <summary>Byte size of a value of this object.</summary>
            public int ByteSize
            {
                get
                {
                    int bits = (int)BitLen;
                    if (bits <= 0) bits = TypeBits(TypeAsString);
                    return Math.Max(1, (bits + 7) / 8);
                }
            }

            /// <summary>Reads a little-endian byte string ("01 02") as a value of the object's type.</summary>
            public object ByteArrayStringToValue(string str)
            {
                byte[] b = EcTypeConverter.ConvertStringToByteArray(str);
                byte[] v = new byte[8];
                Array.Copy(b, v, Math.Min(b.Length, 8));
                switch ((TypeAsString ?? "").ToUpperInvariant())
                {
                    case "BOOL":
                    case "BIT":
                        return v[0] != 0;
                    case "SINT":
                        return (sbyte)v[0];
                    case "USINT":
                    case "BYTE":
                        return v[0];
                    case "INT":
                        return BitConverter.ToInt16(v, 0);
                    case "UINT":
                    case "WORD":
                        return BitConverter.ToUInt16(v, 0);
                    case "DINT":
                        return BitConverter.ToInt32(v, 0);
                    case "UDINT":
                    case "DWORD":
                        return BitConverter.ToUInt32(v, 0);
                    case "LINT":
                        return BitConverter.ToInt64(v, 0);
                    case "ULINT":
                        return BitConverter.ToUInt64(v, 0);
                    case "REAL":
                        return BitConverter.ToSingle(v, 0);
                    case "LREAL":
                        return BitConverter.ToDouble(v, 0);
                    default:
                        return b;
                }
            }

            public string ValueToString(object value)
            {
                if (value is byte[]) return EcTypeConverter.ConvertByteArrayToString((byte[])value);
                if (value is IFormattable) return ((IFormattable)value).ToString(null, CultureInfo.InvariantCulture);
                return value == null ? "" : value.ToString();
            }

            /// <summary>Little-endian bytes of a value typed as text (decimal, 0x hex, or a byte string for other types).</summary>
            public byte[] StringToByteArray(string text)
            {
                text = (text ?? "").Trim();
                string type = (TypeAsString ?? "").ToUpperInvariant();
                byte[] all;
                switch (type)
                {
                    case "BOOL":
                    case "BIT":
                        all = new byte[] { (byte)((text == "1" || string.Equals(text, "true", StringComparison.OrdinalIgnoreCase)) ? 1 : 0) };
                        break;
                    case "REAL":
                        all = BitConverter.GetBytes(float.Parse(text, CultureInfo.InvariantCulture));
                        break;
                    case "LREAL":
                        all = BitConverter.GetBytes(double.Parse(text, CultureInfo.InvariantCulture));
                        break;
                    case "SINT":
                    case "INT":
                    case "DINT":
                    case "LINT":
                    case "USINT":
                    case "BYTE":
                    case "UINT":
                    case "WORD":
                    case "UDINT":
                    case "DWORD":
                    case "ULINT":
                        long n = text.StartsWith("0x", StringComparison.OrdinalIgnoreCase)
                            ? (long)ulong.Parse(text.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture)
                            : long.Parse(text, CultureInfo.InvariantCulture);
                        all = BitConverter.GetBytes(n);
                        break;
                    default:
                        return EcTypeConverter.ConvertStringToByteArray(text);
                }
                byte[] res = new byte[Math.Min(ByteSize, all.Length)];
                Array.Copy(all, res, res.Length);
                return res;
            }

            internal static int TypeBits(string type)
            {
                switch ((type ?? "").ToUpperInvariant())
                {
                    case "BOOL":
                    case "BIT":
                        return 1;
                    case "SINT":
                    case "USINT":
                    case "BYTE":
                        return 8;
                    case "INT":
                    case "UINT":
                    case "WORD":
                        return 16;
                    case "DINT":
                    case "UDINT":
                    case "DWORD":
                    case "REAL":
                        return 32;
                    case "LINT":
                    case "ULINT":
                    case "LREAL":
                        return 64;
                    default:
                        return 8;
                }
            }
        }

        public class InitCmd
        {
            public uint Index { get; set; }
            public uint SubIndex { get; set; }
            public byte[] Data { get; set; } = new byte[0];
            public string Comment { get; set; } = "";
            public bool Fixed { get; internal set; }
            public IEnumerable<EcSlaveCfgInitCmd.ETransition> Transition { get; set; } = new List<EcSlaveCfgInitCmd.ETransition>();
        }

        private readonly List<OdEntry> _OdEntries = new List<OdEntry>();
        private readonly List<InitCmd> _InitCmds = new List<InitCmd>();

        internal EcSlaveCfgCoe(EcEniSlave eni)
        {
            if (eni == null) return;
            foreach (EcEniSlave.ObjectDef o in eni.Objects)
            {
                OdEntry od = new OdEntry { Index = o.Index, Name = o.Name };
                foreach (EcEniSlave.SubObjectDef s in o.SubItems)
                {
                    OdSubEntry se = new OdSubEntry { SubIndex = s.SubIndex, Name = s.Name, TypeAsString = s.Type ?? "", BitLen = s.BitLen, Parent = od };
                    string access = (s.Access ?? "ro").ToLowerInvariant();
                    se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.ReadPreOp);
                    se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.ReadSafeOp);
                    se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.ReadOp);
                    if (access.Contains("w"))
                    {
                        se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.WritePreOp);
                        se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.WriteSafeOp);
                        se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.WriteOp);
                    }
                    string map = (s.PdoMapping ?? "").ToUpperInvariant();
                    if (map.Contains("R")) se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.RxMappable);
                    if (map.Contains("T")) se.Flags.Add(EcEniSlaveCoe.ECoeOdFlags.TxMappable);
                    se.ValueAsString = s.DefaultData == null ? "" : se.ValueToString(se.ByteArrayStringToValue(s.DefaultData));
                    od.SubEntries.Add(se);
                }
                _OdEntries.Add(od);
            }
            foreach (EcEniSlave.InitCmdDef d in eni.InitCmds)
            {
                _InitCmds.Add(new InitCmd
                {
                    Index = d.Index,
                    SubIndex = d.SubIndex,
                    Data = d.Data,
                    Comment = d.Comment,
                    Fixed = d.Fixed,
                    Transition = ParseTransitions(d.Transitions)
                });
            }
        }

        private static List<EcSlaveCfgInitCmd.ETransition> ParseTransitions(IEnumerable<string> names)
        {
            List<EcSlaveCfgInitCmd.ETransition> list = new List<EcSlaveCfgInitCmd.ETransition>();
            foreach (string n in names)
            {
                EcSlaveCfgInitCmd.ETransition t;
                if (Enum.TryParse(n, out t)) list.Add(t);
            }
            return list;
        }

        public ReadOnlyCollection<OdEntry> OdEntries
        {
            get { return _OdEntries.AsReadOnly(); }
        }

        public IEnumerable<InitCmd> InitCmds
        {
            get { return _InitCmds.AsReadOnly(); }
        }

        public void AddInitCmd(InitCmd cmd)
        {
            _InitCmds.Add(cmd);
        }

        public void RemoveInitCmd(InitCmd cmd)
        {
            if (!cmd.Fixed) _InitCmds.Remove(cmd);
        }

        public bool MoveInitCmd(InitCmd cmd, int delta, bool testOnly)
        {
            int i = _InitCmds.IndexOf(cmd);
            int j = i + delta;
            if (i < 0 || j < 0 || j >= _InitCmds.Count) return false;
            if (testOnly) return true;
            _InitCmds[i] = _InitCmds[j];
            _InitCmds[j] = cmd;
            return true;
        }

        internal void WriteXml(XmlElement coe)
        {
            XmlElement cmds = X.Add(coe, "InitCmds");
            foreach (InitCmd c in _InitCmds)
            {
                XmlElement cn = X.Add(cmds, "InitCmd");
                if (c.Fixed) cn.SetAttribute("Fixed", "1");
                foreach (var t in c.Transition) X.Add(cn, "Transition", t.ToString());
                X.Add(cn, "Index", "#x" + c.Index.ToString("X4"));
                X.Add(cn, "SubIndex", c.SubIndex.ToString(CultureInfo.InvariantCulture));
                X.Add(cn, "Data", EcTypeConverter.ConvertByteArrayToString(c.Data).Replace(" ", ""));
                X.Add(cn, "Comment", c.Comment ?? "");
            }
        }

        internal void ReadXml(XmlElement coe)
        {
            _InitCmds.Clear();
            foreach (XmlElement cn in coe.SelectNodes("InitCmds/InitCmd"))
            {
                _InitCmds.Add(new InitCmd
                {
                    Fixed = cn.GetAttribute("Fixed") == "1",
                    Transition = ParseTransitions(cn.SelectNodes("Transition").Cast<XmlNode>().Select(n => n.InnerText)),
                    Index = X.UInt(X.Text(cn, "Index")),
                    SubIndex = X.UInt(X.Text(cn, "SubIndex")),
                    Data = EcTypeConverter.ConvertStringToByteArray(X.Text(cn, "Data")),
                    Comment = X.Text(cn, "Comment") ?? ""
                });
            }
        }
    }

    /// <summary>Init commands of a mailbox protocol other than CoE (none are configured).</summary>
    public class EcSlaveCfgMailbox
    {
        public class MailboxInitCmd
        {
            public IEnumerable<EcSlaveCfgInitCmd.ETransition> Transition { get; internal set; }
            public byte[] Data { get; internal set; }
            public string Comment { get; internal set; }
            public bool Fixed { get; internal set; }
            public string Name { get; internal set; }

            public string GenerateName()
            {
                return Name;
            }
        }

        public IEnumerable<MailboxInitCmd> InitCmds
        {
            get { return new MailboxInitCmd[0]; }
        }
    }

    /// <summary>Distributed-clock operation modes of a slave.</summary>
    public class EcSlaveCfgDc
    {
        public enum ECylceTime
        {
            Disabled,
            multiple_of_cycle,
            multiple_of_cycle_0,
            own_cycle_time
        }

        public class SyncUnit
        {
            public ECylceTime Mode { get; set; }
            public double CycleTime { get; set; }
            public double ShiftTime { get; set; }
        }

        public class OpModeEntry
        {
            public string Name { get; internal set; }
            public string Description { get; internal set; }
            public bool IsUserDefined { get; internal set; }
            public bool UseSyncUnits { get; set; }
            public SyncUnit SyncUnit0 { get; } = new SyncUnit();
            public SyncUnit SyncUnit1 { get; } = new SyncUnit();

            public override string ToString()
            {
                return string.IsNullOrEmpty(Description) ? Name : Description;
            }
        }

        public class DcSettings
        {
            public OpModeEntry OpMode { get; set; }
        }

        private readonly List<OpModeEntry> _OpModes = new List<OpModeEntry>();

        public DcSettings Settings { get; private set; } = new DcSettings();

        public IEnumerable<OpModeEntry> OpModes
        {
            get { return _OpModes.AsReadOnly(); }
        }

        internal EcSlaveCfgDc(EcEniSlave eni, uint cycleTimeUs)
        {
            if (eni != null)
            {
                foreach (EcEniSlave.OpModeDef d in eni.OpModes)
                {
                    OpModeEntry e = new OpModeEntry { Name = d.Name, Description = d.Description, UseSyncUnits = d.Sync0Factor > 0 };
                    if (d.Sync0Factor > 0)
                    {
                        e.SyncUnit0.Mode = ECylceTime.multiple_of_cycle;
                        e.SyncUnit0.CycleTime = d.Sync0Factor * cycleTimeUs;
                        e.SyncUnit0.ShiftTime = d.Sync0Shift;
                    }
                    if (d.Sync1Factor > 0)
                    {
                        e.SyncUnit1.Mode = ECylceTime.multiple_of_cycle;
                        e.SyncUnit1.CycleTime = d.Sync1Factor * cycleTimeUs;
                    }
                    _OpModes.Add(e);
                }
            }
            if (_OpModes.Count == 0)
            {
                _OpModes.Add(new OpModeEntry { Name = "FreeRun", Description = "FreeRun/SM-Synchron" });
            }
            _OpModes.Add(new OpModeEntry { Name = "UserDefined", Description = "User defined", IsUserDefined = true });
            Settings.OpMode = _OpModes[0];
        }

        public void Write(DcSettings settings, bool notify)
        {
            Settings = settings;
        }

        /// <summary>
        /// When switching to a user-defined mode it starts from the values of the current mode.
        /// </summary>
        public static void UpdateUserDefinedOpMode(OpModeEntry current, OpModeEntry next)
        {
            if (current == null || next == null || !next.IsUserDefined || current == next) return;
            next.UseSyncUnits = current.UseSyncUnits;
            Copy(current.SyncUnit0, next.SyncUnit0);
            Copy(current.SyncUnit1, next.SyncUnit1);
        }

        private static void Copy(SyncUnit from, SyncUnit to)
        {
            to.Mode = from.Mode;
            to.CycleTime = from.CycleTime;
            to.ShiftTime = from.ShiftTime;
        }

        internal void WriteXml(XmlElement dc)
        {
            OpModeEntry m = Settings.OpMode;
            dc.SetAttribute("OpMode", m.Name);
            dc.SetAttribute("UseSyncUnits", X.B(m.UseSyncUnits));
            WriteSync(X.Add(dc, "Sync0"), m.SyncUnit0);
            WriteSync(X.Add(dc, "Sync1"), m.SyncUnit1);
        }

        private static void WriteSync(XmlElement e, SyncUnit s)
        {
            e.SetAttribute("Mode", s.Mode.ToString());
            e.SetAttribute("CycleTime", X.D(s.CycleTime));
            e.SetAttribute("ShiftTime", X.D(s.ShiftTime));
        }

        internal void ReadXml(XmlElement dc)
        {
            OpModeEntry m = _OpModes.FirstOrDefault(o => o.Name == dc.GetAttribute("OpMode"));
            if (m == null) return;
            Settings.OpMode = m;
            m.UseSyncUnits = dc.GetAttribute("UseSyncUnits") == "1";
            ReadSync(dc.SelectSingleNode("Sync0") as XmlElement, m.SyncUnit0);
            ReadSync(dc.SelectSingleNode("Sync1") as XmlElement, m.SyncUnit1);
        }

        private static void ReadSync(XmlElement e, SyncUnit s)
        {
            if (e == null) return;
            s.Mode = (ECylceTime)Enum.Parse(typeof(ECylceTime), e.GetAttribute("Mode"));
            s.CycleTime = X.Dbl(e.GetAttribute("CycleTime"));
            s.ShiftTime = X.Dbl(e.GetAttribute("ShiftTime"));
        }
    }

    /// <summary>Modular device profile: slots and the modules that fit them.</summary>
    public class EcSlaveCfgMdp
    {
        public class ModuleEntry
        {
            public uint ModuleIdent { get; internal set; }
            public string Name { get; internal set; }
        }

        public class Module
        {
            public ModuleEntry Entry { get; internal set; }
        }

        public class Slot
        {
            public ModuleEntry Module { get; internal set; }
        }

        private readonly List<Slot> _Slots = new List<Slot>();
        private readonly List<Module> _Modules = new List<Module>();

        internal EcSlaveCfgMdp(EcEniSlave eni)
        {
            if (eni == null) return;
            for (int i = 0; i < eni.MdpSlotCount; i++) _Slots.Add(new Slot());
            foreach (var m in eni.MdpModules) _Modules.Add(new Module { Entry = new ModuleEntry { ModuleIdent = m.Key, Name = m.Value } });
        }

        public IList<Slot> Slots
        {
            get { return _Slots.AsReadOnly(); }
        }

        public ReadOnlyCollection<Module> Modules
        {
            get { return _Modules.AsReadOnly(); }
        }

        public int GetLastUsedSlotIdx()
        {
            return _Slots.FindLastIndex(s => s.Module != null);
        }

        public ModuleEntry FindModuleEntry(uint moduleIdent)
        {
            Module m = _Modules.FirstOrDefault(x => x.Entry.ModuleIdent == moduleIdent);
            return m == null ? null : m.Entry;
        }

        public void ApplySlot(Slot slot, ModuleEntry entry, bool notify)
        {
            slot.Module = entry;
        }
    }

    /// <summary>Startup checks, watchdogs, timeouts and mailbox settings of a slave.</summary>
    public class EcSlaveCfgSettings
    {
        /// <summary>The master's options tab spells these Undefined, EqualOrNewer, Newer and Older.</summary>
        public enum CheckType
        {
            None,
            Equal,
            GreaterOrEqual,
            LessOrEqual,
            Undefined = None,
            EqualOrNewer = Equal,
            Newer = GreaterOrEqual,
            Older = LessOrEqual
        }

        public class SlaveSettings
        {
            public bool CheckVendorId { get; set; } = true;
            public bool CheckProductCode { get; set; } = true;
            public CheckType CheckRevisionNo { get; set; } = CheckType.None;
            public bool CheckSerialNo { get; set; }
            public bool UseLrdLwr { get; set; }
            public uint? WatchdogMultiplier { get; set; } = 2498;
            public uint? PdiWatchdog { get; set; } = 1000;
            public uint? SmWatchdog { get; set; } = 1000;
            public uint PreopTimeout { get; set; } = 3000;
            public uint SafeopOpTimeout { get; set; } = 10000;
            public uint BackToInitTimeout { get; set; } = 5000;
            public uint BackToSafeopTimeout { get; set; } = 200;
            public uint MailboxAccessTimout { get; set; } = 2000;
            public bool MailboxPollingMode { get; set; } = true;
            public uint MailboxPollingPeriod { get; set; } = 10;
            public uint? MailBoxOutputSize { get; set; } = 128;
            public uint? MailBoxInputSize { get; set; } = 128;
        }

        public SlaveSettings Settings { get; private set; } = new SlaveSettings();

        public void Write(SlaveSettings settings, bool notify)
        {
            Settings = settings;
        }

        internal void WriteXml(XmlElement e)
        {
            SlaveSettings s = Settings;
            foreach (var p in typeof(SlaveSettings).GetProperties())
            {
                object v = p.GetValue(s, null);
                if (v != null) e.SetAttribute(p.Name, Convert.ToString(v, CultureInfo.InvariantCulture));
            }
        }

        internal void ReadXml(XmlElement e)
        {
            SlaveSettings s = new SlaveSettings();
            foreach (var p in typeof(SlaveSettings).GetProperties())
            {
                if (!e.HasAttribute(p.Name))
                {
                    if (Nullable.GetUnderlyingType(p.PropertyType) != null) p.SetValue(s, null, null);
                    continue;
                }
                string text = e.GetAttribute(p.Name);
                Type t = Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType;
                object v = t.IsEnum ? Enum.Parse(t, text) : Convert.ChangeType(text, t, CultureInfo.InvariantCulture);
                p.SetValue(s, v, null);
            }
            Settings = s;
        }
    }

    /// <summary>Process-data variables of a slave, laid out over the whole device.</summary>
    public class EcSlaveCfgVariables
    {
        public class Variable
        {
            public string Name { get; internal set; }
            public uint PdoIndex { get; internal set; }
            public uint PdoEntryIndex { get; internal set; }
            public uint PdoEntrySubIndex { get; internal set; }
            /// <summary>Bit offset in the input or output image.</summary>
            public uint Offset { get; internal set; }
            /// <summary>Size in bits.</summary>
            public uint Size { get; internal set; }
            public bool IsAlignmentEntry { get; internal set; }
            public bool IsOutput { get; internal set; }
        }

        private readonly EcSlave _Slave;

        internal EcSlaveCfgVariables(EcSlave slave)
        {
            _Slave = slave;
        }

        public IEnumerable<Variable> Variables
        {
            get
            {
                List<Variable> vars = new List<Variable>();
                if (!_Slave.IsRootSlave) _Slave.Device.LayoutProcessImage(_Slave, vars);
                return vars;
            }
        }
    }

    public static class EcTypeConverter
    {
        /// <summary>Bytes as hex pairs, e.g. "01 0A FF".</summary>
        public static string ConvertByteArrayToString(byte[] data)
        {
            if (data == null) return "";
            return string.Join(" ", data.Select(b => b.ToString("X2")).ToArray());
        }

        public static byte[] ConvertStringToByteArray(string text)
        {
            if (string.IsNullOrEmpty(text)) return new byte[0];
            string hex = new string(text.Where(Uri.IsHexDigit).ToArray());
            if (hex.Length % 2 != 0) hex = "0" + hex;
            byte[] b = new byte[hex.Length / 2];
            for (int i = 0; i < b.Length; i++) b[i] = byte.Parse(hex.Substring(i * 2, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            return b;
        }
    }

    /// <summary>Toolkit helpers of the engine (none are called).</summary>
    public class EcToolkits
    {
    }
}
