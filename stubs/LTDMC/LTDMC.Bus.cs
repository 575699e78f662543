// Stand-in for the LTDMC motion-card driver: the simulated field bus (nmc_* calls), files kept on
// the card, trace recording and the remaining card services. A bus card's slaves come from
// LTDMC_SIM_SLAVES; each drive is one bus axis (numbered after the card's local axes), each IO
// module a node with its inputs and outputs, addressed 1, 2, ... in bus order.
// TxPDO image (nmc_read_txpdo_extra, byte addresses from 0, little-endian): each slave's inputs in
// bus order; a drive 6 bytes, its status word (2 bytes) then its actual (encoder) position (4 bytes);
// an IO module one bit per input, (inputs + 7) / 8 bytes.
// RxPDO image (nmc_write/read_rxpdo_extra): a byte image per port, little-endian, holding what the
// program wrote; the rest reads 0.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace DMC
{
    public static partial class LTDMC
    {
        private const uint DefaultCycleUs = 1000;
        private const int AxisLogLimit = 100000;
        private const int TraceLimit = 1000000;
        private const double TraceStep = 0.002;

        /// <summary>
        /// What the bus does at run time: enabled drives, error codes, logs, timing since the last clear.
        /// </summary>
        private sealed class BusState
        {
            public HashSet<ushort> Enabled = new HashSet<ushort>();
            public ushort ErrCode;
            public Dictionary<ushort, ushort> AxisErr = new Dictionary<ushort, ushort>();
            public double TimingSince = Now;
            public bool Scanning;
            public bool Logging;
            public ushort LogPort;
            public ushort LogNode;
            public double LogNext;
            public uint LogCycle;
            public int LogHits;
            public List<byte[]> LogRecords = new List<byte[]>();
            public List<double[]> Trace;
            public List<double[]> AxisLog = new List<double[]>();
            public Dictionary<ushort, byte[]> RxPdo = new Dictionary<ushort, byte[]>();
            public ushort[] TraceChannels;
            public double TraceStart;
            public Dictionary<ushort, int> TraceRead = new Dictionary<ushort, int>();
        }

        private static void ResetBus(Card card)
        {
            card.Bus = new BusState();
        }

        /// <summary>
        /// The drive slave behind a bus axis, or null for a local or missing axis.
        /// </summary>
        private static Slave DriveOf(Card card, ushort axis)
        {
            int k = axis - card.LocalAxes;
            foreach (Slave slave in card.Slaves)
            {
                if (!slave.IsDrive) continue;
                if (k-- == 0) return slave;
            }
            return null;
        }

        private static Slave NodeOf(Card card, ushort nodeid)
        {
            return card.Slaves.Find(s => s.Address == nodeid);
        }

        private static short OnBusAxis(ushort cardNo, ushort axis, Func<Card, Slave, short> work)
        {
            return OnCard(cardNo, card =>
            {
                Slave drive = DriveOf(card, axis);
                return drive == null ? ERR : work(card, drive);
            });
        }

        private static uint CycleUs(Card card, ushort port)
        {
            return Param(card, "nmc#cycletime", Key(port), 0, DefaultCycleUs);
        }

        /// <summary>
        /// The port whose cycle the program reads for the bus: 4 (the first RTEX port) on an RTEX
        /// card, 1 on an EtherCAT card.
        /// </summary>
        private static ushort BusPort(Card card)
        {
            uint type = card.Type & 0xFFFFF;
            return (ushort)(type == 0x23032 || type == 0x25032 ? 4 : 1);
        }

        #region inventory

        public static short nmc_get_total_axes(ushort CardNo, ref uint axisnum)
        {
            uint n = 0;
            short result = OnCard(CardNo, card =>
            {
                n = (uint)card.Slaves.FindAll(s => s.IsDrive).Count;
                return OK;
            });
            if (result == OK) axisnum = n;
            return result;
        }

        public static short nmc_get_total_ionum(ushort CardNo, ref ushort numin, ref ushort numout)
        {
            int i = 0, o = 0;
            short result = OnCard(CardNo, card =>
            {
                foreach (Slave slave in card.Slaves)
                {
                    i += slave.InNum;
                    o += slave.OutNum;
                }
                return OK;
            });
            if (result == OK)
            {
                numin = (ushort)i;
                numout = (ushort)o;
            }
            return result;
        }

        /// <summary>
        /// The simulated bus carries no analog modules.
        /// </summary>
        public static short nmc_get_total_adcnum(ushort CardNo, ref ushort numin, ref ushort numout)
        {
            short result = OnCard(CardNo, card => OK);
            if (result == OK)
            {
                numin = 0;
                numout = 0;
            }
            return result;
        }

        public static short nmc_get_total_slaves(ushort CardNo, ushort port, ref ushort sss)
        {
            ushort n = 0;
            short result = OnCard(CardNo, card =>
            {
                n = (ushort)card.Slaves.Count;
                return OK;
            });
            if (result == OK) sss = n;
            return result;
        }

        /// <summary>
        /// Connects the slaves of the port: infoArray gets their addresses in bus order.
        /// </summary>
        public static short nmc_start_connect(ushort CardNo, ushort ch, ushort[] infoArray, ref ushort count)
        {
            ushort n = 0;
            short result = OnCard(CardNo, card =>
            {
                if (!card.IsBus) return ERR;
                for (int i = 0; i < card.Slaves.Count && infoArray != null && i < infoArray.Length; i++)
                {
                    infoArray[i] = card.Slaves[i].Address;
                    n++;
                }
                return OK;
            });
            if (result == OK) count = n;
            return result;
        }

        /// <summary>
        /// Slave descriptions (by slave index) as UTF-8 text; count is the byte length.
        /// </summary>
        private static short SlaveInfo(ushort cardNo, ushort index, byte[] pbyte, ref ushort count, Func<Slave, string> text)
        {
            ushort n = 0;
            short result = OnCard(cardNo, card =>
            {
                if (index >= card.Slaves.Count || pbyte == null) return ERR;
                byte[] bytes = Encoding.UTF8.GetBytes(text(card.Slaves[index]));
                n = (ushort)Math.Min(bytes.Length, pbyte.Length);
                Array.Copy(bytes, pbyte, n);
                return OK;
            });
            if (result == OK) count = n;
            return result;
        }

        public static short nmc_get_vendor_info(ushort CardNo, ushort axis, byte[] pbyte, ref ushort count)
        {
            return SlaveInfo(CardNo, axis, pbyte, ref count, s => "LTDMC stand-in");
        }

        public static short nmc_get_slave_type_info(ushort CardNo, ushort axis, byte[] pbyte, ref ushort count)
        {
            return SlaveInfo(CardNo, axis, pbyte, ref count, s => s.IsDrive ? "simulated servo drive" : "simulated IO module " + s.InNum + "/" + s.OutNum);
        }

        public static short nmc_get_slave_name_info(ushort CardNo, ushort axis, byte[] pbyte, ref ushort count)
        {
            return SlaveInfo(CardNo, axis, pbyte, ref count, s => (s.IsDrive ? "SimDrive" : "SimIO") + s.Address);
        }

        public static short nmc_get_slave_version_info(ushort CardNo, ushort axis, byte[] pbyte, ref ushort count)
        {
            return SlaveInfo(CardNo, axis, pbyte, ref count, s => SimVersion);
        }

        /// <summary>
        /// Scans the bus: the slaves found are written to the card's scan file (type 202) as ENI
        /// text, one Slave with its vendor id, product code and revision in bus order.
        /// </summary>
        public static short nmc_start_scan_ethercat(ushort CardNo, ushort addr)
        {
            return OnCard(CardNo, card =>
            {
                if (!card.IsBus) return ERR;
                card.Bus.Scanning = true;
                var eni = new StringBuilder("<EtherCATConfig><Config>");
                foreach (Slave slave in card.Slaves)
                {
                    eni.AppendFormat("<Slave><Info><VendorId>#x{0:X8}</VendorId><ProductCode>#x{1:X8}</ProductCode><RevisionNo>#x{2:X8}</RevisionNo></Info></Slave>", slave.VendorId, slave.ProductCode, slave.RevisionNo);
                }
                card.Files[FileKey(202, null)] = Encoding.UTF8.GetBytes(eni.Append("</Config></EtherCATConfig>").ToString());
                return OK;
            });
        }

        public static short nmc_stop_scan_ethercat(ushort CardNo, ushort addr)
        {
            return OnCard(CardNo, card =>
            {
                card.Bus.Scanning = false;
                return OK;
            });
        }

        #endregion

        #region timing

        // One cycle time per port; the driver takes it as int or uint.
        public static short nmc_set_cycletime(ushort CardNo, ushort PortNo, int us)
        {
            return us <= 0 ? ERR : Put(CardNo, "nmc#cycletime", Key(PortNo), (uint)us);
        }

        public static short nmc_set_cycletime(ushort CardNo, ushort port, uint time)
        {
            return time == 0 ? ERR : Put(CardNo, "nmc#cycletime", Key(port), time);
        }

        public static short nmc_get_cycletime(ushort CardNo, ushort PortNo, ref int us)
        {
            uint value = 0;
            short result = OnCard(CardNo, card =>
            {
                value = CycleUs(card, PortNo);
                return OK;
            });
            if (result == OK) us = (int)value;
            return result;
        }

        public static short nmc_get_cycletime(ushort CardNo, ushort port, ref uint time)
        {
            uint value = 0;
            short result = OnCard(CardNo, card =>
            {
                value = CycleUs(card, port);
                return OK;
            });
            if (result == OK) time = value;
            return result;
        }

        /// <summary>
        /// Cycles run since the last clear, at the port's cycle time; the simulated bus work takes
        /// a fifth of a cycle on average and a quarter at most.
        /// </summary>
        public static short nmc_get_consume_time_fieldbus(ushort CardNo, ushort PortNo, ref uint Average_time, ref uint Max_time, ref ulong Cycles)
        {
            uint avg = 0, max = 0;
            ulong cycles = 0;
            short result = OnCard(CardNo, card =>
            {
                if (!card.IsBus) return ERR;
                uint cycle = CycleUs(card, PortNo);
                cycles = (ulong)((Now - card.Bus.TimingSince) * 1e6 / cycle);
                avg = cycle / 5;
                max = cycle / 4;
                return OK;
            });
            if (result == OK)
            {
                Average_time = avg;
                Max_time = max;
                Cycles = cycles;
            }
            return result;
        }

        public static short nmc_clear_consume_time_fieldbus(ushort CardNo, ushort PortNo)
        {
            return OnCard(CardNo, card =>
            {
                card.Bus.TimingSince = Now;
                return OK;
            });
        }

        /// <summary>
        /// Interpolation cycle timing, as for the bus: cycles since the last clear at the cycle time.
        /// </summary>
        public static short dmc_get_perline_time(ushort CardNo, ushort type, ref uint timepAverage, ref uint timepMax, ref ulong cyclesP)
        {
            uint avg = 0, max = 0;
            ulong cycles = 0;
            short result = OnCard(CardNo, card =>
            {
                uint cycle = CycleUs(card, 0);
                cycles = (ulong)((Now - card.Bus.TimingSince) * 1e6 / cycle);
                avg = cycle / 5;
                max = cycle / 4;
                return OK;
            });
            if (result == OK)
            {
                timepAverage = avg;
                timepMax = max;
                cyclesP = cycles;
            }
            return result;
        }

        #endregion

        #region drives

        public static short nmc_set_axis_enable(ushort CardNo, ushort axis)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                card.Bus.Enabled.Add(axis);
                return OK;
            });
        }

        public static short nmc_set_axis_disable(ushort CardNo, ushort axis)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                card.Bus.Enabled.Remove(axis);
                Halt(card, card.Axes[axis], StopByCommand);
                return OK;
            });
        }

        /// <summary>
        /// Drive states: 4 operation enabled, 1 switch-on disabled. Axis 255 asks for all axes; only
        /// the first is written, since the caller's buffer is passed as its first element.
        /// </summary>
        public static short nmc_get_axis_state_machine(ushort CardNo, ushort axis, ref ushort state)
        {
            ushort value = 0;
            short result = OnCard(CardNo, card =>
            {
                ushort a = axis == 255 ? (ushort)card.LocalAxes : axis;
                if (DriveOf(card, a) == null) return ERR;
                value = (ushort)(card.Bus.Enabled.Contains(a) ? 4 : 1);
                return OK;
            });
            if (result == OK) state = value;
            return result;
        }

        // CiA 402 words: 0x0237 operation enabled, 0x0250 switch-on disabled; control 0x0F / 0x06.
        private static int StatusWord(Card card, ushort axis)
        {
            int value = card.Bus.Enabled.Contains(axis) ? 0x0237 : 0x0250;
            if (card.Bus.Enabled.Contains(axis) && card.Axes[axis].Path == null) value |= 0x0400;
            return value;
        }

        public static short nmc_get_axis_statusword(ushort CardNo, ushort axis, ref int word)
        {
            int value = 0;
            short result = OnBusAxis(CardNo, axis, (card, drive) =>
            {
                value = StatusWord(card, axis);
                return OK;
            });
            if (result == OK) word = value;
            return result;
        }

        public static short nmc_get_axis_contrlword(ushort CardNo, ushort axis, ref int word)
        {
            int value = 0;
            short result = OnBusAxis(CardNo, axis, (card, drive) =>
            {
                value = card.Bus.Enabled.Contains(axis) ? 0x0F : 0x06;
                return OK;
            });
            if (result == OK) word = value;
            return result;
        }

        public static short nmc_set_axis_run_mode(ushort CardNo, ushort axis, ushort mode)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                card.Params["nmc#runmode#" + Key(axis)] = new object[] { (int)mode };
                return OK;
            });
        }

        /// <summary>
        /// The drive's control mode as set by nmc_set_axis_run_mode, cyclic position (8) at first.
        /// </summary>
        public static short nmc_get_axis_setting_contrlmode(ushort CardNo, ushort axis, ref int mode)
        {
            int value = 0;
            short result = OnBusAxis(CardNo, axis, (card, drive) =>
            {
                value = Param(card, "nmc#runmode", Key(axis), 0, 8);
                return OK;
            });
            if (result == OK) mode = value;
            return result;
        }

        /// <summary>
        /// Axis types: 1 bus drive, 3 local pulse axis. Axis 255 gives the first axis only (see
        /// nmc_get_axis_state_machine).
        /// </summary>
        public static short nmc_get_axis_type(ushort CardNo, ushort axis, ref ushort type)
        {
            ushort value = 0;
            short result = OnCard(CardNo, card =>
            {
                ushort a = axis == 255 ? (ushort)0 : axis;
                if (card.Axis(a) == null) return ERR;
                value = (ushort)(DriveOf(card, a) != null ? 1 : 3);
                return OK;
            });
            if (result == OK) type = value;
            return result;
        }

        public static short nmc_get_axis_node_address(ushort CardNo, ushort axis, ref ushort ref_slaveaddr, ref ushort ref_subaddr)
        {
            ushort address = 0;
            short result = OnBusAxis(CardNo, axis, (card, drive) =>
            {
                address = drive.Address;
                return OK;
            });
            if (result == OK)
            {
                ref_slaveaddr = address;
                ref_subaddr = 0;
            }
            return result;
        }

        public static short nmc_set_axis_io_out(ushort CardNo, ushort axis, uint state)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                card.Params["nmc#axisout#" + Key(axis)] = new object[] { state };
                return OK;
            });
        }

        public static uint nmc_get_axis_io_out(ushort CardNo, ushort axis)
        {
            uint value = 0;
            OnBusAxis(CardNo, axis, (card, drive) =>
            {
                value = Param(card, "nmc#axisout", Key(axis), 0, 0u);
                return OK;
            });
            return value;
        }

        /// <summary>
        /// Drive inputs: nothing is wired but the home switch, on while the axis stands at 0 homed.
        /// </summary>
        public static uint nmc_get_axis_io_in(ushort CardNo, ushort axis)
        {
            uint value = 0;
            OnBusAxis(CardNo, axis, (card, drive) =>
            {
                Axis a = card.Axes[axis];
                if (a.HomeResult != 0 && a.Path == null && Math.Abs(a.Pos) < 0.5) value = 1u << 2;
                return OK;
            });
            return value;
        }

        // A drive keeps written parameters in its working memory; nmc_write_slave_eeprom saves
        // them, and a drive reset drops what was not saved.
        public static short nmc_write_parameter(ushort CardNo, ushort axis, ushort index, ushort subindex, uint data)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                card.Params["nmc#param#" + Key(axis, index, subindex)] = new object[] { data };
                return OK;
            });
        }

        public static short nmc_read_parameter(ushort CardNo, ushort axis, ushort index, ushort subindex, ref uint data)
        {
            uint value = 0;
            short result = OnBusAxis(CardNo, axis, (card, drive) =>
            {
                string key = Key(axis, index, subindex);
                value = Param(card, "nmc#param", key, 0, Param(card, "nmc#eeprom", key, 0, 0u));
                return OK;
            });
            if (result == OK) data = value;
            return result;
        }

        /// <summary>
        /// Every simulated drive parameter can be read and written: attributes 3 (bit 0 read, bit 1 write).
        /// </summary>
        public static short nmc_read_parameter_attributes(ushort CardNo, ushort axis, ushort index, ushort subindex, ref uint data)
        {
            short result = OnBusAxis(CardNo, axis, (card, drive) => OK);
            if (result == OK) data = 3;
            return result;
        }

        public static short nmc_write_slave_eeprom(ushort CardNo, ushort axis)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                foreach (string key in DriveParams(card, axis))
                {
                    card.Params["nmc#eeprom#" + key.Substring("nmc#param#".Length)] = card.Params[key];
                }
                return OK;
            });
        }

        private static List<string> DriveParams(Card card, ushort axis)
        {
            return new List<string>(card.Params.Keys).FindAll(k => k.StartsWith("nmc#param#" + axis + "|"));
        }

        public static short nmc_write_to_flash(ushort CardNo, ushort portnum, ushort nodenum)
        {
            return OnCard(CardNo, card => card.IsBus ? OK : ERR);
        }

        /// <summary>
        /// A drive reset clears its error, leaves it disabled and reloads its saved parameters.
        /// </summary>
        public static short nmc_driver_reset(ushort CardNo, ushort axis)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                foreach (string key in DriveParams(card, axis))
                {
                    card.Params.Remove(key);
                }
                card.Bus.AxisErr.Remove(axis);
                card.Bus.Enabled.Remove(axis);
                return OK;
            });
        }

        #endregion

        #region error codes

        public static short nmc_get_errcode(ushort CardNo, ushort port, ref ushort errcodep)
        {
            ushort code = 0;
            short result = OnCard(CardNo, card =>
            {
                code = card.Bus.ErrCode;
                return OK;
            });
            if (result == OK) errcodep = code;
            return result;
        }

        public static short nmc_clear_errcode(ushort CardNo, ushort port)
        {
            return OnCard(CardNo, card =>
            {
                card.Bus.ErrCode = 0;
                return OK;
            });
        }

        public static short nmc_get_axis_errcode(ushort CardNo, ushort axis, ref ushort errcode1)
        {
            ushort code = 0;
            short result = OnBusAxis(CardNo, axis, (card, drive) =>
            {
                card.Bus.AxisErr.TryGetValue(axis, out code);
                return OK;
            });
            if (result == OK) errcode1 = code;
            return result;
        }

        public static short nmc_clear_axis_errcode(ushort CardNo, ushort axis)
        {
            return OnBusAxis(CardNo, axis, (card, drive) =>
            {
                card.Bus.AxisErr.Remove(axis);
                return OK;
            });
        }

        public static short nmc_set_alarm_clear(ushort CardNo, ushort port, ushort nodeid)
        {
            return OnCard(CardNo, card =>
            {
                Slave node = NodeOf(card, nodeid);
                if (node == null) return ERR;
                int k = card.LocalAxes;
                foreach (Slave slave in card.Slaves)
                {
                    if (!slave.IsDrive) continue;
                    if (slave == node) card.Bus.AxisErr.Remove((ushort)k);
                    k++;
                }
                return OK;
            });
        }

        #endregion

        #region bus IO

        private static short NodeIO(ushort cardNo, ushort nodeid, Func<Card, Slave, short> work)
        {
            return OnCard(cardNo, card =>
            {
                Slave node = NodeOf(card, nodeid);
                return node == null || node.IsDrive ? ERR : work(card, node);
            });
        }

        private static uint NodeOut(Card card, ushort nodeid, int port)
        {
            return Param(card, "nmc#out", Key(nodeid, port), 0, 0u);
        }

        public static short nmc_write_outbit(ushort CardNo, ushort nodeid, ushort io, ushort status)
        {
            return NodeIO(CardNo, nodeid, (card, node) =>
            {
                if (io >= node.OutNum) return ERR;
                uint word = NodeOut(card, nodeid, io / 32);
                word = status != 0 ? word | (1u << (io % 32)) : word & ~(1u << (io % 32));
                card.Params["nmc#out#" + Key(nodeid, io / 32)] = new object[] { word };
                return OK;
            });
        }

        public static short nmc_read_outbit(ushort CardNo, ushort nodeid, ushort io, ref ushort value)
        {
            ushort bit = 0;
            short result = NodeIO(CardNo, nodeid, (card, node) =>
            {
                if (io >= node.OutNum) return ERR;
                bit = (ushort)((NodeOut(card, nodeid, io / 32) >> (io % 32)) & 1u);
                return OK;
            });
            if (result == OK) value = bit;
            return result;
        }

        // Nothing is wired to the simulated modules' inputs: they read off.
        public static short nmc_read_inbit(ushort CardNo, ushort nodeid, ushort io, ref ushort value)
        {
            short result = NodeIO(CardNo, nodeid, (card, node) => io < node.InNum ? OK : ERR);
            if (result == OK) value = 0;
            return result;
        }

        public static short nmc_write_outport(ushort CardNo, ushort nodeid, ushort port, int status)
        {
            return NodeIO(CardNo, nodeid, (card, node) =>
            {
                if (port * 32 >= node.OutNum) return ERR;
                uint mask = node.OutNum - port * 32 >= 32 ? uint.MaxValue : (1u << (node.OutNum - port * 32)) - 1;
                card.Params["nmc#out#" + Key(nodeid, port)] = new object[] { (uint)status & mask };
                return OK;
            });
        }

        public static short nmc_read_outport(ushort CardNo, ushort nodeid, ushort port, ref int status)
        {
            int word = 0;
            short result = NodeIO(CardNo, nodeid, (card, node) =>
            {
                if (port * 32 >= node.OutNum) return ERR;
                word = (int)NodeOut(card, nodeid, port);
                return OK;
            });
            if (result == OK) status = word;
            return result;
        }

        public static short nmc_read_inport(ushort CardNo, ushort nodeid, ushort port, ref int status)
        {
            short result = NodeIO(CardNo, nodeid, (card, node) => port * 32 < node.InNum ? OK : ERR);
            if (result == OK) status = 0;
            return result;
        }

        /// <summary>
        /// A node's analog inputs read the same volts as the card's own (LTDMC_SIM_AD).
        /// </summary>
        public static short nmc_get_ad_input(ushort CardNo, ushort nodeid, ushort channel, ref double value)
        {
            short result = OnCard(CardNo, card => NodeOf(card, nodeid) != null ? OK : ERR);
            if (result == OK) value = AdVolts(channel);
            return result;
        }

        public static short nmc_set_ad_mode(ushort CardNo, ushort nodeid, ushort channel, ushort mode, ushort reserved)
        {
            return Put(CardNo, "nmc#admode", Key(nodeid, channel), mode);
        }

        public static short nmc_get_ad_mode(ushort CardNo, ushort nodeid, ushort channel, ref ushort mode, ushort reserved)
        {
            object[] v;
            short result = Take(CardNo, "nmc#admode", Key(nodeid, channel), out v);
            if (v != null) mode = (ushort)v[0];
            return result;
        }

        /// <summary>
        /// len (1 to 4) bytes of the port's RxPDO image from addr, little-endian; the image grows to
        /// hold what is written.
        /// </summary>
        public static short nmc_write_rxpdo_extra(ushort CardNo, ushort port, ushort addr, ushort len, uint value)
        {
            return OnCard(CardNo, card =>
            {
                if (!card.IsBus || len < 1 || len > 4) return ERR;
                byte[] image;
                card.Bus.RxPdo.TryGetValue(port, out image);
                if (image == null || image.Length < addr + len) Array.Resize(ref image, addr + len);
                for (int i = 0; i < len; i++) image[addr + i] = (byte)(value >> 8 * i);
                card.Bus.RxPdo[port] = image;
                return OK;
            });
        }

        /// <summary>
        /// len (1 to 4) bytes of the port's RxPDO image from addr; what was never written reads 0.
        /// </summary>
        public static short nmc_read_rxpdo_extra(ushort CardNo, ushort port, ushort addr, ushort len, ref uint value)
        {
            uint v = 0;
            short result = OnCard(CardNo, card =>
            {
                if (!card.IsBus || len < 1 || len > 4) return ERR;
                byte[] image;
                card.Bus.RxPdo.TryGetValue(port, out image);
                for (int i = len - 1; i >= 0; i--) v = v << 8 | (image != null && addr + i < image.Length ? image[addr + i] : 0u);
                return OK;
            });
            if (result == OK) value = v;
            return result;
        }

        /// <summary>
        /// The TxPDO image as laid out at the top of this file.
        /// </summary>
        private static byte[] TxPdo(Card card)
        {
            var image = new List<byte>();
            ushort axis = (ushort)card.LocalAxes;
            foreach (Slave slave in card.Slaves)
            {
                if (slave.IsDrive)
                {
                    image.AddRange(BitConverter.GetBytes((ushort)StatusWord(card, axis)));
                    image.AddRange(BitConverter.GetBytes((int)Math.Round(EncoderOf(card, axis, Now))));
                    axis++;
                }
                else
                {
                    // Nothing is wired to the simulated modules' inputs: they read off.
                    image.AddRange(new byte[(slave.InNum + 7) / 8]);
                }
            }
            return image.ToArray();
        }

        /// <summary>
        /// len (1 to 4) bytes of the TxPDO image from addr; beyond the image is an error.
        /// </summary>
        public static short nmc_read_txpdo_extra(ushort CardNo, ushort port, ushort addr, ushort len, ref uint value)
        {
            uint v = 0;
            short result = OnCard(CardNo, card =>
            {
                byte[] image = TxPdo(card);
                if (!card.IsBus || len < 1 || len > 4 || addr + len > image.Length) return ERR;
                for (int i = len - 1; i >= 0; i--) v = v << 8 | image[addr + i];
                return OK;
            });
            if (result == OK) value = v;
            return result;
        }

        #endregion

        #region bus log

        private const int LogLimit = 10000;

        /// <summary>
        /// One bus frame of a node (its index in bus order, from 0, as the log reader lists them):
        /// 16 bytes it received (RX), then 16 it sent (TX). Each half holds the node, the cycle
        /// counter (4 bytes, low first), the drive's command (RX) or encoder (TX) position (4 bytes)
        /// and whether the drive is enabled.
        /// </summary>
        private static byte[] Frame(Card card, ushort node, uint cycle)
        {
            var frame = new byte[32];
            int axis = card.LocalAxes;
            Slave drive = null;
            foreach (Slave slave in card.Slaves)
            {
                if (slave.Address == node + 1 && slave.IsDrive) drive = slave;
                if (slave.IsDrive && drive == null) axis++;
            }
            double now = Now;
            for (int half = 0; half < 2; half++)
            {
                int at = half * 16;
                frame[at] = (byte)node;
                BitConverter.GetBytes(cycle).CopyTo(frame, at + 1);
                if (drive != null)
                {
                    double pos = half == 0 ? PosOf(card, axis, now) : EncoderOf(card, (ushort)axis, now);
                    BitConverter.GetBytes((int)Math.Round(pos)).CopyTo(frame, at + 5);
                    frame[at + 9] = (byte)(card.Bus.Enabled.Contains((ushort)axis) ? 1 : 0);
                }
            }
            return frame;
        }

        /// <summary>
        /// While logging, keeps a record (cycle counter, then the frame) of every bus cycle of the
        /// logged node. Logging ends when the buffer is full or when the auto-log condition (the
        /// chosen byte of RX (dir 0) or TX (dir 1), masked, equals the condition value) has been
        /// met counter times.
        /// </summary>
        private static void LogSample(Card card, double now)
        {
            BusState bus = card.Bus;
            double cycle = CycleUs(card, bus.LogPort) / 1e6;
            while (bus.Logging && bus.LogNext <= now)
            {
                byte[] frame = Frame(card, bus.LogNode, bus.LogCycle);
                var record = new byte[36];
                BitConverter.GetBytes(bus.LogCycle).CopyTo(record, 0);
                frame.CopyTo(record, 4);
                bus.LogRecords.Add(record);
                bus.LogCycle++;
                bus.LogNext += cycle;
                object[] auto;
                if (card.Params.TryGetValue("nmc#autolog#", out auto) && (ushort)auto[0] != 0)
                {
                    int index = ((ushort)auto[1] == 1 ? 16 : 0) + (ushort)auto[2] % 16;
                    if ((frame[index] & (ushort)auto[3]) == (ushort)auto[4]) bus.LogHits++;
                    if (bus.LogHits >= Math.Max(1, (int)(ushort)auto[5])) bus.Logging = false;
                }
                if (bus.LogRecords.Count >= LogLimit) bus.Logging = false;
            }
        }

        public static short nmc_start_log(ushort CardNo, ushort port, ushort node, ushort enable)
        {
            return OnCard(CardNo, card =>
            {
                if (!card.IsBus) return ERR;
                BusState bus = card.Bus;
                bus.Logging = enable != 0;
                if (bus.Logging)
                {
                    bus.LogPort = port;
                    bus.LogNode = node;
                    bus.LogNext = Now;
                    bus.LogCycle = 0;
                    bus.LogHits = 0;
                    bus.LogRecords.Clear();
                }
                return OK;
            });
        }

        public static short nmc_get_log_state(ushort CardNo, ushort port, ref uint state)
        {
            uint value = 0;
            short result = OnCard(CardNo, card =>
            {
                value = card.Bus.Logging && card.Bus.LogPort == port ? 1u : 0u;
                return OK;
            });
            if (result == OK) state = value;
            return result;
        }

        /// <summary>
        /// The node's frame of the current cycle, as eight words (RX words 0-3, TX words 4-7).
        /// </summary>
        public static short nmc_get_log(ushort CardNo, ushort port, ushort node, uint[] data)
        {
            return OnCard(CardNo, card =>
            {
                if (!card.IsBus || data == null) return ERR;
                uint cycles = (uint)((Now - card.Bus.TimingSince) * 1e6 / CycleUs(card, port));
                byte[] frame = Frame(card, node, cycles);
                for (int i = 0; i < Math.Min(8, data.Length); i++) data[i] = BitConverter.ToUInt32(frame, i * 4);
                return OK;
            });
        }

        public static short nmc_config_atuo_log(ushort CardNo, ushort enable, ushort dir, ushort byte_index, ushort mask, ushort condition, ushort counter)
        {
            return Put(CardNo, "nmc#autolog", Key(), enable, dir, byte_index, mask, condition, counter);
        }

        private static byte[] LogBytes(Card card)
        {
            var bytes = new byte[36 * card.Bus.LogRecords.Count];
            for (int i = 0; i < card.Bus.LogRecords.Count; i++) card.Bus.LogRecords[i].CopyTo(bytes, 36 * i);
            return bytes;
        }

        #endregion

        #region files

        private static string FileKey(ushort type, byte[] remote)
        {
            return type + "|" + (remote == null ? "" : Encoding.UTF8.GetString(remote).TrimEnd('\0'));
        }

        private static short StoreFile(ushort cardNo, string fileName, ushort type)
        {
            byte[] bytes;
            try
            {
                bytes = File.ReadAllBytes(fileName);
            }
            catch (Exception)
            {
                return ERR;
            }
            return OnCard(cardNo, card =>
            {
                card.Files[FileKey(type, null)] = bytes;
                card.Progress = 100f;
                return OK;
            });
        }

        public static short dmc_download_file(ushort CardNo, string filename, byte[] remotebytes, ushort filetype)
        {
            byte[] bytes;
            try
            {
                bytes = File.ReadAllBytes(filename);
            }
            catch (Exception)
            {
                return ERR;
            }
            return OnCard(CardNo, card =>
            {
                card.Files[FileKey(filetype, remotebytes)] = bytes;
                card.Progress = 100f;
                return OK;
            });
        }

        public static short dmc_download_memfile(ushort CardNo, byte[] buffer, uint bufferLen, byte[] remotebytes, ushort filetype)
        {
            if (buffer == null || bufferLen > buffer.Length) return ERR;
            return OnCard(CardNo, card =>
            {
                var bytes = new byte[bufferLen];
                Array.Copy(buffer, bytes, bufferLen);
                card.Files[FileKey(filetype, remotebytes)] = bytes;
                card.Progress = 100f;
                return OK;
            });
        }

        /// <summary>
        /// A file the card has never been given is empty; type 100 is the trace recording, 150 the
        /// bus log.
        /// </summary>
        private static byte[] CardFile(Card card, ushort type, byte[] remote)
        {
            if (type == 100) return TraceBytes(card);
            if (type == 150) return LogBytes(card);
            byte[] bytes;
            return card.Files.TryGetValue(FileKey(type, remote), out bytes) ? bytes : new byte[0];
        }

        public static short dmc_upload_file(ushort CardNo, string filename, byte[] remotebytes, ushort filetype)
        {
            byte[] bytes = null;
            short result = OnCard(CardNo, card =>
            {
                bytes = CardFile(card, filetype, remotebytes);
                card.Progress = 100f;
                return OK;
            });
            if (result != OK) return result;
            try
            {
                File.WriteAllBytes(filename, bytes);
            }
            catch (Exception)
            {
                return ERR;
            }
            return OK;
        }

        public static short dmc_upload_memfile(ushort CardNo, byte[] bufftemp, uint bufftempLen, byte[] remotebytes, ref uint pbuflen, ushort filetype)
        {
            uint length = 0;
            short result = OnCard(CardNo, card =>
            {
                byte[] bytes = CardFile(card, filetype, remotebytes);
                if (bufftemp == null || bytes.Length > Math.Min(bufftempLen, bufftemp.Length)) return ERR;
                Array.Copy(bytes, bufftemp, bytes.Length);
                length = (uint)bytes.Length;
                card.Progress = 100f;
                return OK;
            });
            if (result == OK) pbuflen = length;
            return result;
        }

        public static short dmc_get_progress(ushort CardNo, ref float getpro)
        {
            float value = 0;
            short result = OnCard(CardNo, card =>
            {
                value = card.Progress;
                return OK;
            });
            if (result == OK) getpro = value;
            return result;
        }

        #endregion

        #region trace

        /// <summary>
        /// While a trace runs, every look at the card records the time and each axis's command and
        /// encoder position.
        /// </summary>
        private static void TraceSample(Card card, double now)
        {
            bool axisTrace = TracedAxes(card);
            if (card.Bus.Trace == null && !axisTrace) return;
            double[] sample = Sample(card, now);
            foreach (List<double[]> log in new[] { card.Bus.Trace, axisTrace ? card.Bus.AxisLog : null })
            {
                if (log != null && log.Count < TraceLimit && (log.Count == 0 || log[log.Count - 1][0] < now)) log.Add(sample);
            }
        }

        private static double[] Sample(Card card, double t)
        {
            var sample = new double[1 + 2 * card.Axes.Length];
            sample[0] = t;
            for (int i = 0; i < card.Axes.Length; i++)
            {
                sample[1 + 2 * i] = PosOf(card, i, t);
                sample[2 + 2 * i] = sample[1 + 2 * i] + card.Axes[i].EncOffset;
            }
            return sample;
        }

        /// <summary>
        /// Fills the trace file's record from its last sample up to now out of the moves still
        /// held (before they are finished), so it follows them while nothing looks at the card.
        /// </summary>
        private static void TraceFill(Card card, double now)
        {
            List<double[]> trace = card.Bus.Trace;
            if (trace == null || trace.Count == 0) return;
            for (double t = trace[trace.Count - 1][0] + TraceStep; t < now && trace.Count < TraceLimit; t += TraceStep)
            {
                trace.Add(Sample(card, t));
            }
        }

        /// <summary>
        /// Whether dmc_set_trace has any axis recording (up to the log's limit).
        /// </summary>
        private static bool TracedAxes(Card card)
        {
            if (card.Bus.AxisLog.Count >= AxisLogLimit) return false;
            for (ushort i = 0; i < card.Axes.Length; i++)
            {
                if (Param(card, "dmc_get_trace", Key(i), 0, (ushort)0) != 0) return true;
            }
            return false;
        }

        private static double TraceAt(List<double[]> trace, int column, double t)
        {
            if (trace.Count == 0) return 0;
            int hi = trace.FindIndex(s => s[0] >= t);
            if (hi < 0) return trace[trace.Count - 1][column];
            if (hi == 0) return trace[0][column];
            double[] a = trace[hi - 1], b = trace[hi];
            return a[column] + (b[column] - a[column]) * (t - a[0]) / (b[0] - a[0]);
        }

        public static short dmc_trace_start(ushort CardNo, ushort axissetLen, ushort[] axisset)
        {
            if (axisset == null || axisset.Length < axissetLen) return ERR;
            return OnCard(CardNo, card =>
            {
                var channels = new ushort[axissetLen];
                Array.Copy(axisset, channels, axissetLen);
                foreach (ushort ch in channels)
                {
                    if (card.Axis((ushort)(ch & 0x7FFF)) == null) return ERR;
                }
                card.Bus.TraceChannels = channels;
                card.Bus.Trace = new List<double[]>();
                card.Bus.TraceStart = Now;
                TraceSample(card, Now);
                return OK;
            });
        }

        public static short dmc_trace_stop(ushort CardNo)
        {
            return OnCard(CardNo, card =>
            {
                TraceSample(card, Now);
                card.Bus.TraceChannels = card.Bus.TraceChannels ?? new ushort[0];
                List<double[]> trace = card.Bus.Trace;
                card.Bus.Trace = null;
                card.Bus.TraceRead.Clear();
                card.Files["trace"] = TraceEncode(card, trace);
                return OK;
            });
        }

        /// <summary>
        /// The recording as the card hands it over: one line per sample interval (the cycle of the
        /// bus port, BusPort, or 500 µs without a bus, as the callers read it), per channel position
        /// then velocity as 4-byte floats; a channel with bit 15 set is the encoder of the axis.
        /// </summary>
        private static byte[] TraceEncode(Card card, List<double[]> trace)
        {
            ushort[] channels = card.Bus.TraceChannels;
            if (trace == null || trace.Count == 0 || channels == null || channels.Length == 0) return new byte[0];
            double interval = (card.IsBus ? CycleUs(card, BusPort(card)) : 500) / 1e6;
            double span = trace[trace.Count - 1][0] - trace[0][0];
            int lines = (int)Math.Min(span / interval + 1, 10485760 / (8 * channels.Length));
            var stream = new MemoryStream();
            var writer = new BinaryWriter(stream);
            for (int i = 0; i < lines; i++)
            {
                double t = trace[0][0] + i * interval;
                foreach (ushort ch in channels)
                {
                    int column = 1 + 2 * (ch & 0x7FFF) + ((ch & 0x8000) != 0 ? 1 : 0);
                    double pos = TraceAt(trace, column, t);
                    double vel = (TraceAt(trace, column, t + interval) - pos) / interval;
                    writer.Write((float)pos);
                    writer.Write((float)vel);
                }
            }
            writer.Flush();
            return stream.ToArray();
        }

        private static byte[] TraceBytes(Card card)
        {
            if (card.Bus.Trace != null)
            {
                TraceSample(card, Now);
                return TraceEncode(card, card.Bus.Trace);
            }
            byte[] bytes;
            return card.Files.TryGetValue("trace", out bytes) ? bytes : new byte[0];
        }

        /// <summary>
        /// Samples of one axis traced since dmc_set_trace switched it on: the time (s) and, by
        /// data_option, 0 command position, 1 encoder position, 2 speed. Each read hands over
        /// what has not been read yet, as much as the arrays hold.
        /// </summary>
        public static short dmc_read_trace_data(ushort CardNo, ushort axis, ushort data_option, ref int ReceiveSize, double[] time, double[] data, ref int remain_num)
        {
            int received = 0, remain = 0;
            short result = OnCard(CardNo, card =>
            {
                if (card.Axis(axis) == null || time == null || data == null) return ERR;
                List<double[]> trace = card.Bus.AxisLog;
                int read;
                card.Bus.TraceRead.TryGetValue(axis, out read);
                int room = Math.Min(time.Length, data.Length);
                for (; read < trace.Count && received < room; read++, received++)
                {
                    double[] s = trace[read];
                    time[received] = s[0] - trace[0][0];
                    if (data_option == 1) data[received] = s[2 + 2 * axis];
                    else if (data_option == 2) data[received] = read > 0 ? (s[1 + 2 * axis] - trace[read - 1][1 + 2 * axis]) / (s[0] - trace[read - 1][0]) : 0;
                    else data[received] = s[1 + 2 * axis];
                }
                card.Bus.TraceRead[axis] = read;
                remain = trace.Count - read;
                return OK;
            });
            if (result == OK)
            {
                ReceiveSize = received;
                remain_num = remain;
            }
            return result;
        }

        #endregion

        #region services

        public static short dmc_write_sn(ushort CardNo, string new_sn)
        {
            return OnCard(CardNo, card =>
            {
                card.Params["sn#"] = new object[] { new_sn ?? "" };
                return OK;
            });
        }

        /// <summary>
        /// OK only for the serial number last written.
        /// </summary>
        public static short dmc_check_sn(ushort CardNo, string check_sn)
        {
            return OnCard(CardNo, card => (check_sn ?? "") == Param(card, "sn", "", 0, "") ? OK : ERR);
        }

        public static short dmc_set_debug_mode(ushort mode, string FileName)
        {
            lock (Sync)
            {
                _DebugMode = mode;
                _DebugFile = FileName ?? "";
                return OK;
            }
        }

        /// <summary>
        /// Gives the mode; the file name buffer is left as it is.
        /// </summary>
        public static short dmc_get_debug_mode(ref ushort mode, IntPtr FileName)
        {
            lock (Sync)
            {
                mode = _DebugMode;
                return OK;
            }
        }

        public static short dmc_set_special_input_filter(ushort CardNo, double Filter)
        {
            return Put(CardNo, "dmc_set_special_input_filter", Key(), Filter);
        }

        #endregion
    }
}
