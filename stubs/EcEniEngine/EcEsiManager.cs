// Stand-in for the EtherCAT configuration engine: the ESI library (EcEniEngine.EcEsiManager),
// the ESI device description (EcEniSlave) and the ENI lookup (EcEniFile).
// It keeps ESI XML files in one folder and reads vendors, devices, PDOs, objects, init
// commands and DC modes from them.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;

namespace EcEniEngine
{
    /// <summary>
    /// ESI library kept in a folder; every *.xml file in it is one ESI file.
    /// </summary>
    public class EcEsiManager
    {
        public class Vendor
        {
            public uint Id { get; internal set; }
            public string Name { get; internal set; }
            public byte[] ImageData { get; internal set; }
        }

        public class EsiFile
        {
            public int Id { get; internal set; }
            public string FileName { get; internal set; }
            public string Path { get; internal set; }
            internal uint VendorId;
            internal List<Device> Devices = new List<Device>();
        }

        public class Device
        {
            public string Name { get; internal set; }
            public string Description { get; internal set; }
            public byte[] ImageData { get; internal set; }
            public uint VendorId { get; internal set; }
            public uint ProductCode { get; internal set; }
            public uint RevisionNo { get; internal set; }
            /// <summary>Device marked Invisible in its ESI file.</summary>
            public bool Hidden { get; internal set; }
            /// <summary>Port physics, index 0 = port A.</summary>
            public EcEniSlave.SlavePort.PortType[] PortPhysics { get; internal set; }
            internal string Type;
            internal string VendorName;
            internal EsiFile File;
            internal XmlElement Node;
        }

        public class AddEsiResult
        {
            public enum EType
            {
                PARSING_ESI_SUCCESSFUL,
                PARSING_ESI_WARNING,
                PARSING_ESI_FAILED,
                PARSING_ESI_DEPENDENCY_FAILED,
                PARSING_ESI_DUPLICATE_FAILED
            }

            public class Entry
            {
                public EType Type { get; internal set; }
                public object ArgList { get; internal set; }
            }

            public class File
            {
                public string Name { get; internal set; }
                public IList<Entry> Enties { get; } = new List<Entry>();
            }

            public IList<File> Files { get; } = new List<File>();
        }

        private readonly string _Folder;
        private readonly List<EsiFile> _Files = new List<EsiFile>();
        private readonly List<Vendor> _Vendors = new List<Vendor>();
        private readonly object _Lock = new object();

        public EcEsiManager(string folder)
        {
            _Folder = folder;
            Directory.CreateDirectory(_Folder);
            BuildCache("1033", null);
        }

        public Vendor[] GetAllVendors(uint? vendorId = null)
        {
            lock (_Lock)
            {
                return _Vendors.Where(v => vendorId == null || v.Id == vendorId.Value).ToArray();
            }
        }

        public EsiFile[] GetEsiFilesByVendorId(uint vendorId)
        {
            lock (_Lock)
            {
                return _Files.Where(f => f.VendorId == vendorId).ToArray();
            }
        }

        public Device[] GetDevicesByEsiFile(int id)
        {
            lock (_Lock)
            {
                EsiFile f = _Files.FirstOrDefault(x => x.Id == id);
                return f == null ? new Device[0] : f.Devices.ToArray();
            }
        }

        /// <summary>
        /// Finds a device by identity. With exactRevision false the highest revision is taken
        /// when the exact one is missing.
        /// </summary>
        internal Device FindDevice(uint vendorId, uint productCode, uint revisionNo, bool exactRevision)
        {
            lock (_Lock)
            {
                var same = _Files.SelectMany(f => f.Devices).Where(d => d.VendorId == vendorId && d.ProductCode == productCode).ToList();
                Device dev = same.FirstOrDefault(d => d.RevisionNo == revisionNo);
                if (dev == null && !exactRevision)
                {
                    dev = same.OrderByDescending(d => d.RevisionNo).FirstOrDefault();
                }
                return dev;
            }
        }

        /// <summary>
        /// Path of the stored ESI file with the same file name as <paramref name="file"/>, or null.
        /// </summary>
        public string FindEsi(string file)
        {
            if (string.IsNullOrEmpty(file)) return null;
            string stored = System.IO.Path.Combine(_Folder, System.IO.Path.GetFileName(file));
            return System.IO.File.Exists(stored) ? stored : null;
        }

        public bool ExportEsi(string stored, string target)
        {
            try
            {
                System.IO.File.Copy(stored, target, true);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public void DeleteEsi(string stored)
        {
            if (string.IsNullOrEmpty(stored)) return;
            if (System.IO.File.Exists(stored))
            {
                System.IO.File.Delete(stored);
            }
            BuildCache("1033", null);
        }

        /// <summary>
        /// Copies each ESI file into the library and reports how it parsed. A file that is not
        /// valid XML is not copied; one that repeats a device of another stored file is copied and
        /// reported as duplicate, so the caller can delete it again.
        /// </summary>
        public AddEsiResult AddEsiWithReferences(string[] files, string lcid)
        {
            AddEsiResult result = new AddEsiResult();
            foreach (string file in files)
            {
                AddEsiResult.File fr = new AddEsiResult.File { Name = file };
                result.Files.Add(fr);

                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                try
                {
                    doc.Load(file);
                }
                catch (XmlException ex)
                {
                    fr.Enties.Add(new AddEsiResult.Entry { Type = AddEsiResult.EType.PARSING_ESI_FAILED, ArgList = new object[] { ex.LineNumber, ex.LinePosition, ex.Message } });
                    continue;
                }
                catch (Exception ex)
                {
                    fr.Enties.Add(new AddEsiResult.Entry { Type = AddEsiResult.EType.PARSING_ESI_FAILED, ArgList = new object[] { 0, 0, ex.Message } });
                    continue;
                }

                EsiFile parsed = ParseEsi(doc, file, -1);
                if (parsed == null)
                {
                    fr.Enties.Add(new AddEsiResult.Entry { Type = AddEsiResult.EType.PARSING_ESI_FAILED, ArgList = new object[] { 1, 1, "No EtherCATInfo root element" } });
                    continue;
                }

                string target = System.IO.Path.Combine(_Folder, System.IO.Path.GetFileName(file));
                AddEsiResult.Entry dup = null;
                lock (_Lock)
                {
                    foreach (Device d in parsed.Devices)
                    {
                        foreach (EsiFile other in _Files)
                        {
                            if (string.Equals(other.Path, target, StringComparison.OrdinalIgnoreCase)) continue;
                            if (other.Devices.Any(o => o.VendorId == d.VendorId && o.ProductCode == d.ProductCode && o.RevisionNo == d.RevisionNo))
                            {
                                dup = new AddEsiResult.Entry { Type = AddEsiResult.EType.PARSING_ESI_DUPLICATE_FAILED, ArgList = new object[] { d.VendorId, d.ProductCode, d.RevisionNo, other.Path } };
                                break;
                            }
                        }
                        if (dup != null) break;
                    }
                }

                if (!string.Equals(System.IO.Path.GetFullPath(file), System.IO.Path.GetFullPath(target), StringComparison.OrdinalIgnoreCase))
                {
                    System.IO.File.Copy(file, target, true);
                }
                fr.Enties.Add(dup ?? new AddEsiResult.Entry { Type = AddEsiResult.EType.PARSING_ESI_SUCCESSFUL, ArgList = new object[0] });
                BuildCache(lcid, null);
            }
            return result;
        }

        /// <summary>
        /// Re-reads every ESI file of the library folder.
        /// </summary>
        public void BuildCache(string lcid, object progress)
        {
            List<EsiFile> files = new List<EsiFile>();
            List<Vendor> vendors = new List<Vendor>();
            int id = 0;
            foreach (string path in Directory.GetFiles(_Folder, "*.xml").OrderBy(p => p, StringComparer.OrdinalIgnoreCase))
            {
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                try
                {
                    doc.Load(path);
                }
                catch (Exception)
                {
                    continue;
                }
                EsiFile ef = ParseEsi(doc, path, id++);
                if (ef == null) continue;
                files.Add(ef);

                XmlNode vn = doc.SelectSingleNode("/EtherCATInfo/Vendor");
                if (!vendors.Any(v => v.Id == ef.VendorId))
                {
                    vendors.Add(new Vendor
                    {
                        Id = ef.VendorId,
                        Name = EsiXml.Text(vn, "Name") ?? string.Format("0x{0:X8}", ef.VendorId),
                        ImageData = EsiXml.HexBytes(EsiXml.Text(vn, "ImageData16x14"))
                    });
                }
            }
            lock (_Lock)
            {
                _Files.Clear();
                _Files.AddRange(files);
                _Vendors.Clear();
                _Vendors.AddRange(vendors);
            }
        }

        private static EsiFile ParseEsi(XmlDocument doc, string path, int id)
        {
            XmlNode root = doc.SelectSingleNode("/EtherCATInfo");
            if (root == null) return null;
            XmlNode vn = root.SelectSingleNode("Vendor");
            EsiFile ef = new EsiFile
            {
                Id = id,
                Path = path,
                FileName = System.IO.Path.GetFileName(path),
                VendorId = EsiXml.ParseUInt(EsiXml.Text(vn, "Id"))
            };
            string vendorName = EsiXml.Text(vn, "Name");
            XmlNodeList devs = root.SelectNodes("Descriptions/Devices/Device");
            foreach (XmlElement dn in devs)
            {
                XmlElement type = dn.SelectSingleNode("Type") as XmlElement;
                if (type == null) continue;
                string physics = dn.GetAttribute("Physics");
                if (string.IsNullOrEmpty(physics)) physics = "YY";
                Device d = new Device
                {
                    VendorId = ef.VendorId,
                    VendorName = vendorName,
                    ProductCode = EsiXml.ParseUInt(type.GetAttribute("ProductCode")),
                    RevisionNo = EsiXml.ParseUInt(type.GetAttribute("RevisionNo")),
                    Type = type.InnerText.Trim(),
                    Name = EsiXml.Text(dn, "Name") ?? type.InnerText.Trim(),
                    Hidden = dn.GetAttribute("Invisible") == "1" || dn.GetAttribute("Invisible") == "true",
                    ImageData = EsiXml.HexBytes(EsiXml.Text(dn, "ImageData16x14")),
                    PortPhysics = physics.Select(EsiXml.ToPortType).ToArray(),
                    File = ef,
                    Node = dn
                };
                d.Description = string.Format("{0} (0x{1:X8} / 0x{2:X8})", d.Type, d.ProductCode, d.RevisionNo);
                ef.Devices.Add(d);
            }
            return ef;
        }
    }

    /// <summary>
    /// Description of one slave type as read from its ESI file.
    /// </summary>
    public class EcEniSlave
    {
        public enum EFeature
        {
            MDP,
            OutputIsHoldToLast,
            RxPdoCustomMap,
            InitCmd,
            SoeData,
            EoeData,
            AoeData,
            HasLrdLwr,
            IsMailboxSupported,
            SupportsMailboxPolling
        }

        public class SlavePort
        {
            public enum PortType
            {
                None,
                MII,
                EBus
            }
        }

        internal class PdoDef
        {
            public string Name;
            public uint Index;
            public uint? Sm;
            public bool Mandatory;
            public bool Fixed;
            public bool IsOutput;
            public List<uint> Excluded = new List<uint>();
            public List<EntryDef> Entries = new List<EntryDef>();
        }

        internal class EntryDef
        {
            public string Name;
            public string Datatype;
            public uint Index;
            public uint Subindex;
            public uint BitLen;
        }

        internal class ObjectDef
        {
            public uint Index;
            public string Name;
            public List<SubObjectDef> SubItems = new List<SubObjectDef>();
        }

        internal class SubObjectDef
        {
            public uint SubIndex;
            public string Name;
            public string Type;
            public uint BitLen;
            public string Access;
            public string PdoMapping;
            public string DefaultData;
        }

        internal class InitCmdDef
        {
            public List<string> Transitions = new List<string>();
            public uint Index;
            public uint SubIndex;
            public byte[] Data;
            public string Comment;
            public bool Fixed;
        }

        internal class OpModeDef
        {
            public string Name;
            public string Description;
            public double Sync0Factor;
            public double Sync0Shift;
            public double Sync1Factor;
        }

        public byte[] IconAsBytes { get; private set; }
        internal uint VendorId { get; private set; }
        internal uint ProductCode { get; private set; }
        internal uint RevisionNo { get; private set; }
        internal string Name { get; private set; }
        internal string Type { get; private set; }
        internal string VendorName { get; private set; }
        internal string EsiFileName { get; private set; }
        internal SlavePort.PortType[] PortPhysics { get; private set; }
        internal List<PdoDef> Pdos { get; } = new List<PdoDef>();
        internal List<ObjectDef> Objects { get; } = new List<ObjectDef>();
        internal List<InitCmdDef> InitCmds { get; } = new List<InitCmdDef>();
        internal List<OpModeDef> OpModes { get; } = new List<OpModeDef>();
        internal int MdpSlotCount { get; private set; }
        internal List<KeyValuePair<uint, string>> MdpModules { get; } = new List<KeyValuePair<uint, string>>();
        private readonly HashSet<EFeature> _Features = new HashSet<EFeature>();

        internal bool Supports(EFeature feature)
        {
            return _Features.Contains(feature);
        }

        internal EcEniSlave(EcEsiManager.Device dev)
        {
            XmlElement dn = dev.Node;
            VendorId = dev.VendorId;
            ProductCode = dev.ProductCode;
            RevisionNo = dev.RevisionNo;
            Name = dev.Name;
            Type = dev.Type;
            VendorName = dev.VendorName;
            EsiFileName = dev.File.FileName;
            IconAsBytes = dev.ImageData;
            PortPhysics = dev.PortPhysics;

            bool anyFreeRx = false;
            foreach (XmlElement pn in dn.SelectNodes("RxPdo|TxPdo"))
            {
                PdoDef p = new PdoDef
                {
                    IsOutput = pn.Name == "RxPdo",
                    Index = EsiXml.ParseUInt(EsiXml.Text(pn, "Index")),
                    Name = EsiXml.Text(pn, "Name") ?? "",
                    Fixed = EsiXml.Flag(pn.GetAttribute("Fixed")),
                    Mandatory = EsiXml.Flag(pn.GetAttribute("Mandatory"))
                };
                if (pn.HasAttribute("Sm")) p.Sm = EsiXml.ParseUInt(pn.GetAttribute("Sm"));
                foreach (XmlNode ex in pn.SelectNodes("Exclude")) p.Excluded.Add(EsiXml.ParseUInt(ex.InnerText));
                foreach (XmlNode en in pn.SelectNodes("Entry"))
                {
                    p.Entries.Add(new EntryDef
                    {
                        Index = EsiXml.ParseUInt(EsiXml.Text(en, "Index")),
                        Subindex = EsiXml.ParseUInt(EsiXml.Text(en, "SubIndex")),
                        BitLen = EsiXml.ParseUInt(EsiXml.Text(en, "BitLen")),
                        Name = EsiXml.Text(en, "Name") ?? "",
                        Datatype = EsiXml.Text(en, "DataType")
                    });
                }
                if (p.IsOutput && !p.Fixed) anyFreeRx = true;
                Pdos.Add(p);
            }
            if (anyFreeRx) _Features.Add(EFeature.RxPdoCustomMap);

            // Object dictionary: the ESI dictionary, then every mapped PDO entry not already in it.
            foreach (XmlNode on in dn.SelectNodes("Profile/Dictionary/Objects/Object"))
            {
                ObjectDef od = new ObjectDef { Index = EsiXml.ParseUInt(EsiXml.Text(on, "Index")), Name = EsiXml.Text(on, "Name") ?? "" };
                XmlNodeList subs = on.SelectNodes("SubItem");
                if (subs.Count == 0)
                {
                    od.SubItems.Add(ReadSub(on, 0, od.Name));
                }
                else
                {
                    uint si = 0;
                    foreach (XmlNode sn in subs)
                    {
                        string idx = EsiXml.Text(sn, "SubIdx");
                        SubObjectDef sub = ReadSub(sn, idx == null ? si : EsiXml.ParseUInt(idx), EsiXml.Text(sn, "Name") ?? "");
                        od.SubItems.Add(sub);
                        si = sub.SubIndex + 1;
                    }
                }
                Objects.Add(od);
            }
            foreach (PdoDef p in Pdos)
            {
                foreach (EntryDef e in p.Entries)
                {
                    if (e.Index == 0) continue;
                    ObjectDef od = Objects.FirstOrDefault(o => o.Index == e.Index);
                    if (od == null)
                    {
                        od = new ObjectDef { Index = e.Index, Name = e.Name };
                        Objects.Add(od);
                    }
                    if (!od.SubItems.Any(s => s.SubIndex == e.Subindex))
                    {
                        od.SubItems.Add(new SubObjectDef
                        {
                            SubIndex = e.Subindex,
                            Name = e.Name,
                            Type = e.Datatype,
                            BitLen = e.BitLen,
                            Access = p.IsOutput ? "rw" : "ro",
                            PdoMapping = p.IsOutput ? "R" : "T"
                        });
                    }
                }
            }
            Objects.Sort((a, b) => a.Index.CompareTo(b.Index));

            XmlNode mbx = dn.SelectSingleNode("Mailbox");
            if (mbx != null)
            {
                _Features.Add(EFeature.IsMailboxSupported);
                _Features.Add(EFeature.SupportsMailboxPolling);
                if (mbx.SelectSingleNode("CoE") != null) _Features.Add(EFeature.InitCmd);
                if (mbx.SelectSingleNode("SoE") != null) _Features.Add(EFeature.SoeData);
                if (mbx.SelectSingleNode("EoE") != null) _Features.Add(EFeature.EoeData);
                if (mbx.SelectSingleNode("AoE") != null) _Features.Add(EFeature.AoeData);
                foreach (XmlNode cn in mbx.SelectNodes("CoE/InitCmd"))
                {
                    InitCmdDef ic = new InitCmdDef
                    {
                        Index = EsiXml.ParseUInt(EsiXml.Text(cn, "Index")),
                        SubIndex = EsiXml.ParseUInt(EsiXml.Text(cn, "SubIndex")),
                        Data = EsiXml.HexBytes(EsiXml.Text(cn, "Data")) ?? new byte[0],
                        Comment = EsiXml.Text(cn, "Comment") ?? "",
                        Fixed = EsiXml.Flag((cn as XmlElement).GetAttribute("Fixed"))
                    };
                    foreach (XmlNode tn in cn.SelectNodes("Transition")) ic.Transitions.Add(tn.InnerText.Trim());
                    InitCmds.Add(ic);
                }
            }
            if (Pdos.Count > 0) _Features.Add(EFeature.HasLrdLwr);

            foreach (XmlNode mn in dn.SelectNodes("Dc/OpMode"))
            {
                XmlElement c0 = mn.SelectSingleNode("CycleTimeSync0") as XmlElement;
                XmlElement c1 = mn.SelectSingleNode("CycleTimeSync1") as XmlElement;
                OpModes.Add(new OpModeDef
                {
                    Name = EsiXml.Text(mn, "Name") ?? "",
                    Description = EsiXml.Text(mn, "Desc") ?? "",
                    Sync0Factor = c0 == null ? 0 : EsiXml.ParseDouble(c0.GetAttribute("Factor")),
                    Sync0Shift = EsiXml.ParseDouble(EsiXml.Text(mn, "ShiftTimeSync0")),
                    Sync1Factor = c1 == null ? 0 : EsiXml.ParseDouble(c1.GetAttribute("Factor"))
                });
            }

            XmlNodeList slots = dn.SelectNodes("Slots/Slot");
            if (slots.Count > 0)
            {
                MdpSlotCount = slots.Count;
                _Features.Add(EFeature.MDP);
                foreach (XmlNode mn in dn.SelectNodes("../../Modules/Module|Modules/Module"))
                {
                    XmlElement t = mn.SelectSingleNode("Type") as XmlElement;
                    if (t == null) continue;
                    MdpModules.Add(new KeyValuePair<uint, string>(EsiXml.ParseUInt(t.GetAttribute("ModuleIdent")), EsiXml.Text(mn, "Name") ?? t.InnerText));
                }
            }
        }

        private static SubObjectDef ReadSub(XmlNode n, uint subIndex, string name)
        {
            return new SubObjectDef
            {
                SubIndex = subIndex,
                Name = name,
                Type = EsiXml.Text(n, "Type"),
                BitLen = EsiXml.ParseUInt(EsiXml.Text(n, "BitSize")),
                Access = EsiXml.Text(n, "Flags/Access") ?? "ro",
                PdoMapping = EsiXml.Text(n, "Flags/PdoMapping"),
                DefaultData = EsiXml.Text(n, "Info/DefaultData")
            };
        }
    }

    public class EcEniSlaveCoe
    {
        public enum ECoeOdFlags
        {
            RxMappable,
            TxMappable,
            ReadPreOp,
            ReadSafeOp,
            ReadOp,
            WritePreOp,
            WriteSafeOp,
            WriteOp
        }
    }

    /// <summary>
    /// Looks slave descriptions up in the ESI library of a device.
    /// </summary>
    public class EcEniFile
    {
        private readonly EcEsiManager _EsiManager;

        internal EcEniFile(EcEsiManager esiManager)
        {
            _EsiManager = esiManager;
        }

        /// <summary>
        /// The description for an identity, or null when no ESI file holds it.
        /// </summary>
        public EcEniSlave FindEsiSlave(uint vendorId, uint productCode, uint revisionNo, bool exactRevision)
        {
            EcEsiManager.Device dev = _EsiManager.FindDevice(vendorId, productCode, revisionNo, exactRevision);
            return dev == null ? null : new EcEniSlave(dev);
        }
    }

    internal static class EsiXml
    {
        public static string Text(XmlNode node, string path)
        {
            if (node == null) return null;
            XmlNode n = node.SelectSingleNode(path);
            return n == null ? null : n.InnerText.Trim();
        }

        /// <summary>ESI numbers are decimal, "#x1A00" or "0x1A00".</summary>
        public static uint ParseUInt(string s)
        {
            if (string.IsNullOrEmpty(s)) return 0;
            s = s.Trim();
            if (s.StartsWith("#x", StringComparison.OrdinalIgnoreCase) || s.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
            {
                return uint.Parse(s.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }
            return uint.Parse(s, CultureInfo.InvariantCulture);
        }

        public static double ParseDouble(string s)
        {
            if (string.IsNullOrEmpty(s)) return 0;
            return double.Parse(s.Trim(), CultureInfo.InvariantCulture);
        }

        public static bool Flag(string s)
        {
            return s == "1" || string.Equals(s, "true", StringComparison.OrdinalIgnoreCase);
        }

        public static byte[] HexBytes(string s)
        {
            if (string.IsNullOrEmpty(s)) return null;
            s = new string(s.Where(Uri.IsHexDigit).ToArray());
            byte[] b = new byte[s.Length / 2];
            for (int i = 0; i < b.Length; i++)
            {
                b[i] = byte.Parse(s.Substring(i * 2, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }
            return b;
        }

        public static EcEniSlave.SlavePort.PortType ToPortType(char c)
        {
            switch (c)
            {
                case 'Y':
                case 'H':
                    return EcEniSlave.SlavePort.PortType.MII;
                case 'K':
                    return EcEniSlave.SlavePort.PortType.EBus;
                default:
                    return EcEniSlave.SlavePort.PortType.None;
            }
        }
    }
}
