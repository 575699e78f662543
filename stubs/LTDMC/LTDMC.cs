// Stand-in for the LTDMC motion-card driver (the native LTDMC library behind class DMC.LTDMC).
// It simulates the cards inside this process, so the programs run without the hardware:
//   LTDMC_SIM_CARDS   card type codes, ids in order, e.g. "0x3800,0x3032,0x23032" (the default)
//   LTDMC_SIM_SLAVES  bus slaves of each bus card: "drive" or "io:IN/OUT" items, default "drive,drive";
//                     an item may end in "@VENDOR:PRODUCT" or "@VENDOR:PRODUCT:REVISION", the slave's
//                     vendor id, product code and revision (decimal or 0x-hex; else vendor 0x1, product
//                     0x1 for a drive, 0x2 for an IO module; revision 1 when left out),
//                     e.g. "drive@0x999:0x10001,io:8/8@0x999:0x20001,drive@0x5A7:0x30010:3"
//   LTDMC_SIM_AD      volts at the analog inputs, one value a channel in order, e.g. "1.5,-2.25";
//                     a channel not given reads 0 V
//   LTDMC_SIM_BUS_ERRORS  bus error codes (port 0) set at dmc_board_init: "cardId:code" items, the code
//                     decimal or 0x-hex, e.g. "1:0x1A,2:16"; nmc_clear_errcode clears them
// All state is process-wide and guarded by one lock. Like real cards, the cards keep their state
// while the driver is closed and opened again; they are built anew only when the settings above
// them changed. Every call returns 0 on success and 1 for a card that is not present or closed, or an
// argument the simulated card can't take.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Text;

namespace DMC
{
    public static partial class LTDMC
    {
        private const short OK = 0;
        private const short ERR = 1;
        private const string SimVersion = "LTDMC stand-in 1.0.0 (simulated card)";
        private const uint SimVersionCode = 0x010000;

        private static readonly object Sync = new object();
        private static readonly Stopwatch Clock = Stopwatch.StartNew();
        private static List<Card> _Cards;
        private static string _CardsSetting;
        private static bool _Closed;
        private static ushort _DebugMode;
        private static string _DebugFile = "";

        private static double Now
        {
            get { return Clock.Elapsed.TotalSeconds; }
        }

        /// <summary>
        /// One simulated card: what it carries (axes, IO, bus slaves) and what it keeps.
        /// </summary>
        private sealed class Card
        {
            public ushort Id;
            public uint Type;
            public int LocalAxes;
            public ushort InNum;
            public ushort OutNum;
            public bool IsBus;
            public List<Slave> Slaves = new List<Slave>();
            public Axis[] Axes;
            public Dictionary<ushort, Crd> Crds = new Dictionary<ushort, Crd>();
            public Dictionary<string, object[]> Params = new Dictionary<string, object[]>();
            public uint[] InPorts = new uint[8];
            public uint[] OutPorts = new uint[8];
            public Dictionary<string, byte[]> Files = new Dictionary<string, byte[]>();
            public float Progress = 100f;
            public uint CmpPins;
            public List<Pending> Pending = new List<Pending>();
            public List<Trigger> Triggers = new List<Trigger>();
            public CaptureState Cap = new CaptureState();
            public BusState Bus = new BusState();

            public Axis Axis(ushort axis)
            {
                return axis < Axes.Length ? Axes[axis] : null;
            }

            public Crd Crd(ushort crd)
            {
                Crd c;
                if (!Crds.TryGetValue(crd, out c))
                {
                    c = new Crd();
                    Crds[crd] = c;
                }
                return c;
            }
        }

        /// <summary>
        /// A slave on the simulated bus: a drive (one axis) or an IO module.
        /// </summary>
        private sealed class Slave
        {
            public bool IsDrive;
            public ushort InNum;
            public ushort OutNum;
            public ushort Address;
            public uint VendorId;
            public uint ProductCode;
            public uint RevisionNo;
        }

        private static List<Card> Cards
        {
            get
            {
                if (_Cards == null)
                {
                    _Cards = BuildCards();
                    _CardsSetting = CardsSetting();
                }
                return _Cards;
            }
        }

        private static string CardsSetting()
        {
            return Environment.GetEnvironmentVariable("LTDMC_SIM_CARDS") + "|" + Environment.GetEnvironmentVariable("LTDMC_SIM_SLAVES");
        }

        /// <summary>
        /// A number written in decimal or with 0x in hex.
        /// </summary>
        private static bool Number(string text, out uint value)
        {
            text = text.Trim();
            return text.StartsWith("0x", StringComparison.OrdinalIgnoreCase)
                ? uint.TryParse(text.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out value)
                : uint.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out value);
        }

        private static List<Card> BuildCards()
        {
            var list = new List<Card>();
            string setting = Environment.GetEnvironmentVariable("LTDMC_SIM_CARDS");
            if (string.IsNullOrWhiteSpace(setting))
            {
                setting = "0x3800,0x3032,0x23032";
            }
            foreach (string item in setting.Split(new[] { ',', ';', ' ' }, StringSplitOptions.RemoveEmptyEntries))
            {
                uint type;
                if (Number(item, out type))
                {
                    list.Add(NewCard((ushort)list.Count, type));
                }
            }
            return list;
        }

        private static Card NewCard(ushort id, uint type)
        {
            var card = new Card { Id = id, Type = type, InNum = 16, OutNum = 16 };
            switch (type & 0xFFFFF)
            {
                case 0x3400:
                case 0x3410:
                case 0x5400:
                    card.LocalAxes = 4;
                    break;
                case 0x3600:
                case 0x5600:
                    card.LocalAxes = 6;
                    break;
                case 0x3800:
                case 0x5800:
                    card.LocalAxes = 8;
                    break;
                case 0x3C00:
                case 0x5C00:
                case 0x8003:
                    card.LocalAxes = 12;
                    break;
                case 0x23032:
                case 0x25032:
                    // RTEX cards: all axes are on the bus, eight local inputs and four outputs.
                    card.IsBus = true;
                    card.InNum = 8;
                    card.OutNum = 4;
                    break;
                case 0x2032:
                case 0x3016:
                case 0x3032:
                case 0x13032:
                case 0x5016:
                    // EtherCAT cards: all axes are on the bus.
                    card.IsBus = true;
                    break;
                default:
                    card.LocalAxes = 4;
                    break;
            }
            if (card.IsBus)
            {
                string setting = Environment.GetEnvironmentVariable("LTDMC_SIM_SLAVES");
                if (string.IsNullOrWhiteSpace(setting))
                {
                    setting = "drive,drive";
                }
                foreach (string item in setting.Split(new[] { ',', ';', ' ' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    var slave = new Slave { IsDrive = true, Address = (ushort)(card.Slaves.Count + 1) };
                    string[] parts = item.Trim().ToLowerInvariant().Split('@');
                    string text = parts[0];
                    string[] ids = parts.Length == 2 ? parts[1].Split(':') : new string[0];
                    uint vendor = 1, product = 0, revision = 1;
                    bool identified = (ids.Length == 2 || ids.Length == 3) && Number(ids[0], out vendor) && Number(ids[1], out product)
                        && (ids.Length == 2 || Number(ids[2], out revision));
                    if (text.StartsWith("io"))
                    {
                        slave.IsDrive = false;
                        slave.InNum = 16;
                        slave.OutNum = 16;
                        string[] counts = text.Substring(2).TrimStart(':').Split('/');
                        ushort n;
                        if (counts.Length == 2 && ushort.TryParse(counts[0], out n)) slave.InNum = n;
                        if (counts.Length == 2 && ushort.TryParse(counts[1], out n)) slave.OutNum = n;
                    }
                    slave.VendorId = identified ? vendor : 1;
                    slave.ProductCode = identified ? product : slave.IsDrive ? 1u : 2u;
                    slave.RevisionNo = identified ? revision : 1;
                    card.Slaves.Add(slave);
                }
            }
            int axes = card.LocalAxes + card.Slaves.FindAll(s => s.IsDrive).Count;
            card.Axes = new Axis[axes];
            for (int i = 0; i < axes; i++)
            {
                card.Axes[i] = new Axis();
            }
            return card;
        }

        private static Card Find(ushort cardNo)
        {
            if (_Closed) return null;
            foreach (Card card in Cards)
            {
                if (card.Id == cardNo) return card;
            }
            return null;
        }

        #region parameter store

        /// <summary>
        /// Values a card holds before anything was set, for the settings the simulation itself reads.
        /// </summary>
        private static readonly Dictionary<string, object[]> Defaults = new Dictionary<string, object[]>
        {
            { "dmc_get_profile", new object[] { 0.0, 10000.0, 0.1, 0.1, 0.0 } },
            { "dmc_get_vector_profile_multicoor", new object[] { 0.0, 10000.0, 0.1, 0.1, 0.0 } },
            { "dmc_get_equiv", new object[] { 1.0 } },
            { "dmc_get_home_profile_unit", new object[] { 1000.0, 10000.0, 0.1, 0.1 } },
            { "nmc_get_home_profile", new object[] { (ushort)0, 1000.0, 10000.0, 0.1, 0.1, 0.0 } },
            { "nmc_get_controller_workmode", new object[] { (ushort)1 } },
            { "nmc_get_cmdcycletime", new object[] { 1000u } },
        };

        private static string Key(params object[] keys)
        {
            return string.Join("|", keys);
        }

        private static short Put(ushort cardNo, string name, string key, params object[] values)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                if (card == null) return ERR;
                card.Params[name + "#" + key] = values;
                return OK;
            }
        }

        private static short Take(ushort cardNo, string name, string key, out object[] values)
        {
            lock (Sync)
            {
                values = null;
                Card card = Find(cardNo);
                if (card == null) return ERR;
                if (!card.Params.TryGetValue(name + "#" + key, out values))
                {
                    Defaults.TryGetValue(name, out values);
                }
                return OK;
            }
        }

        /// <summary>
        /// Reads one stored value (or its default) for the simulation's own use; lock already held.
        /// </summary>
        private static T Param<T>(Card card, string name, string key, int index, T fallback)
        {
            object[] values;
            if (!card.Params.TryGetValue(name + "#" + key, out values) && !Defaults.TryGetValue(name, out values))
            {
                return fallback;
            }
            return values != null && index < values.Length && values[index] is T ? (T)values[index] : fallback;
        }

        private static double Equiv(Card card, ushort axis)
        {
            double equiv = Param(card, "dmc_get_equiv", Key(axis), 0, 1.0);
            return equiv > 0 ? equiv : 1.0;
        }

        private static void WriteText(byte[] buffer, string text)
        {
            if (buffer == null) return;
            byte[] bytes = Encoding.UTF8.GetBytes(text);
            Array.Clear(buffer, 0, buffer.Length);
            Array.Copy(bytes, buffer, Math.Min(bytes.Length, buffer.Length - 1));
        }

        #endregion

        #region board init / info

        /// <summary>
        /// Opens the cards: the same cards again after a close, a new set only when the settings
        /// changed; the simulated bus errors are set on each open.
        /// </summary>
        public static short dmc_board_init()
        {
            lock (Sync)
            {
                if (_CardsSetting != CardsSetting())
                {
                    _Cards = null;
                }
                _Closed = false;
                string setting = Environment.GetEnvironmentVariable("LTDMC_SIM_BUS_ERRORS") ?? "";
                foreach (string item in setting.Split(new[] { ',', ';', ' ' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string[] parts = item.Split(':');
                    uint id, code = 0;
                    Card card = parts.Length == 2 && Number(parts[0], out id) && Number(parts[1], out code) ? Cards.Find(c => c.Id == id) : null;
                    if (card != null)
                    {
                        card.Bus.ErrCode = (ushort)code;
                    }
                }
                return (short)Cards.Count;
            }
        }

        public static short dmc8801_board_init()
        {
            return dmc_board_init();
        }

        public static short dmc_board_close()
        {
            lock (Sync)
            {
                _Closed = true;
                return OK;
            }
        }

        public static short dmc_board_reset()
        {
            lock (Sync)
            {
                foreach (Card card in Cards)
                {
                    ResetCard(card);
                }
                return OK;
            }
        }

        public static short dmc_get_CardInfList(ref ushort CardNum, uint[] CardTypeList, ushort[] CardIdList)
        {
            lock (Sync)
            {
                CardNum = (ushort)Cards.Count;
                for (int i = 0; i < Cards.Count; i++)
                {
                    if (CardTypeList != null && i < CardTypeList.Length) CardTypeList[i] = Cards[i].Type;
                    if (CardIdList != null && i < CardIdList.Length) CardIdList[i] = Cards[i].Id;
                }
                return OK;
            }
        }

        public static short dmc_get_release_version(ushort CardNo, byte[] byteversion)
        {
            lock (Sync)
            {
                if (Find(CardNo) == null) return ERR;
                WriteText(byteversion, SimVersion);
                return OK;
            }
        }

        /// <summary>
        /// Also the link probe: a present card always answers.
        /// </summary>
        public static short dmc_get_card_soft_version(ushort CardNo, ref uint firmid, ref uint subfirmid)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                firmid = card.Type;
                subfirmid = SimVersionCode;
                return OK;
            }
        }

        public static short dmc_get_card_version(ushort CardNo, ref uint version)
        {
            lock (Sync)
            {
                if (Find(CardNo) == null) return ERR;
                version = SimVersionCode;
                return OK;
            }
        }

        public static short dmc_get_card_lib_version(ref uint version)
        {
            version = SimVersionCode;
            return OK;
        }

        /// <summary>
        /// Warm reset: motion stops, counters and images clear; settings stay.
        /// </summary>
        public static short dmc_soft_reset(ushort CardNo)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                ResetCard(card);
                return OK;
            }
        }

        public static short dmc_cool_reset(ushort CardNo)
        {
            return dmc_soft_reset(CardNo);
        }

        /// <summary>
        /// Back to factory state: like a reset, and every stored setting and file is dropped.
        /// </summary>
        public static short dmc_original_reset(ushort CardNo)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                ResetCard(card);
                card.Params.Clear();
                card.Files.Clear();
                return OK;
            }
        }

        private static void ResetCard(Card card)
        {
            for (int i = 0; i < card.Axes.Length; i++)
            {
                card.Axes[i] = new Axis();
            }
            card.Crds.Clear();
            Array.Clear(card.InPorts, 0, card.InPorts.Length);
            Array.Clear(card.OutPorts, 0, card.OutPorts.Length);
            ResetCapture(card);
            ResetBus(card);
        }

        public static short dmc_get_total_axes(ushort CardNo, ref uint num)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                num = (uint)card.LocalAxes;
                return OK;
            }
        }

        public static short dmc_get_total_ionum(ushort CardNo, ref ushort numIn, ref ushort numOut)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                numIn = card.InNum;
                numOut = card.OutNum;
                return OK;
            }
        }

        public static short dmc_LinkState(ushort CardNo, ref ushort State)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                State = 1;
                return OK;
            }
        }

        /// <summary>
        /// A configuration file is kept as the card's settings file (type 201).
        /// </summary>
        public static short dmc_download_configfile(ushort CardNo, string FileName)
        {
            return StoreFile(CardNo, FileName, 201);
        }

        public static short dmc_download_firmware(ushort CardNo, string FileName)
        {
            return StoreFile(CardNo, FileName, 0);
        }

        #endregion
    }
}
