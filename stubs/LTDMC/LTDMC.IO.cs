// Stand-in for the LTDMC motion-card driver: IO images. Outputs keep what was written (32 bits a
// port); the simulated inputs have nothing wired to them and read the input image, all off. Timed
// output changes (reverse, delayed turn) wait in a list that every call works off. The analog
// inputs read the volts that LTDMC_SIM_AD gives.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace DMC
{
    public static partial class LTDMC
    {
        /// <summary>
        /// An output change due at a time; Bit is the output bit it touches (-1 for others).
        /// </summary>
        private sealed class Pending
        {
            public double At;
            public int Bit;
            public Action Act;
        }

        private static void Later(Card card, double at, int bit, Action act)
        {
            card.Pending.Add(new Pending { At = at, Bit = bit, Act = act });
        }

        private static void RunPending(Card card, double now)
        {
            while (true)
            {
                Pending next = null;
                foreach (Pending p in card.Pending)
                {
                    if (p.At <= now && (next == null || p.At < next.At)) next = p;
                }
                if (next == null) return;
                card.Pending.Remove(next);
                next.Act();
            }
        }

        private static int ReadIn(Card card, int bitno)
        {
            int port = bitno / 32;
            if (bitno < 0 || port >= card.InPorts.Length) return 0;
            return (int)((card.InPorts[port] >> (bitno % 32)) & 1u);
        }

        private static int ReadOut(Card card, int bitno)
        {
            int port = bitno / 32;
            if (bitno < 0 || port >= card.OutPorts.Length) return 0;
            return (int)((card.OutPorts[port] >> (bitno % 32)) & 1u);
        }

        private static void WriteOut(Card card, int bitno, ushort on_off)
        {
            int port = bitno / 32;
            if (bitno < 0 || port >= card.OutPorts.Length) return;
            if (on_off != 0) card.OutPorts[port] |= 1u << (bitno % 32);
            else card.OutPorts[port] &= ~(1u << (bitno % 32));
        }

        private static short OnCard(ushort cardNo, Func<Card, short> work)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                if (card == null) return ERR;
                Update(card);
                return work(card);
            }
        }

        private static bool BitOk(Card card, int bitno, bool output)
        {
            return bitno >= 0 && bitno < 32 * (output ? card.OutPorts.Length : card.InPorts.Length);
        }

        #region local IO

        public static short dmc_read_inbit(ushort CardNo, ushort bitno)
        {
            return OnCard(CardNo, card => (short)ReadIn(card, bitno));
        }

        /// <summary>
        /// A virtual input reads the input it is mapped to by dmc_set_io_map_virtual, else its own.
        /// </summary>
        public static short dmc_read_inbit_virtual(ushort CardNo, ushort Bitno)
        {
            return OnCard(CardNo, card => (short)ReadIn(card, Param(card, "dmc_get_io_map_virtual", Key(Bitno), 1, Bitno)));
        }

        public static short dmc_read_outbit(ushort CardNo, ushort bitno)
        {
            return OnCard(CardNo, card => (short)ReadOut(card, bitno));
        }

        public static short dmc_write_outbit(ushort CardNo, ushort bitno, ushort on_off)
        {
            return OnCard(CardNo, card =>
            {
                if (!BitOk(card, bitno, true)) return ERR;
                WriteOut(card, bitno, on_off);
                return OK;
            });
        }

        public static uint dmc_read_inport(ushort CardNo, ushort portno)
        {
            uint value = 0;
            OnCard(CardNo, card =>
            {
                if (portno < card.InPorts.Length) value = card.InPorts[portno];
                return OK;
            });
            return value;
        }

        public static uint dmc_read_outport(ushort CardNo, ushort portno)
        {
            uint value = 0;
            OnCard(CardNo, card =>
            {
                if (portno < card.OutPorts.Length) value = card.OutPorts[portno];
                return OK;
            });
            return value;
        }

        public static short dmc_write_outport(ushort CardNo, ushort portno, uint outport_val)
        {
            return OnCard(CardNo, card =>
            {
                if (portno >= card.OutPorts.Length) return ERR;
                card.OutPorts[portno] = outport_val;
                return OK;
            });
        }

        /// <summary>
        /// Turns the output over now and back after reverse_time seconds.
        /// </summary>
        public static short dmc_reverse_outbit(ushort CardNo, ushort bitno, double reverse_time)
        {
            return OnCard(CardNo, card =>
            {
                if (!BitOk(card, bitno, true)) return ERR;
                ushort was = (ushort)ReadOut(card, bitno);
                WriteOut(card, bitno, (ushort)(was != 0 ? 0 : 1));
                if (reverse_time > 0) Later(card, Now + reverse_time, bitno, () => WriteOut(card, bitno, was));
                return OK;
            });
        }

        /// <summary>
        /// Turns the output over after DelayTime milliseconds.
        /// </summary>
        public static short dmc_IO_TurnOutDelay(ushort CardNo, ushort bitno, uint DelayTime)
        {
            return OnCard(CardNo, card =>
            {
                if (!BitOk(card, bitno, true)) return ERR;
                Later(card, Now + DelayTime / 1000.0, bitno, () => WriteOut(card, bitno, (ushort)(ReadOut(card, bitno) != 0 ? 0 : 1)));
                return OK;
            });
        }

        #endregion

        #region axis pins

        private static bool ServoOn(Card card, ushort axis)
        {
            return Param(card, "servo#on", Key(axis), 0, (ushort)1) != 0;
        }

        /// <summary>
        /// Axis 255 sets the pin of every axis.
        /// </summary>
        private static short SetPin(ushort cardNo, ushort axis, string pin, ushort level)
        {
            return OnCard(cardNo, card =>
            {
                if (card.Axis(axis) == null && axis != 255) return ERR;
                for (int i = 0; i < card.Axes.Length; i++)
                {
                    if (axis == 255 || i == axis) card.Params[pin + "#" + Key(i)] = new object[] { level };
                }
                return OK;
            });
        }

        private static short GetPin(ushort cardNo, ushort axis, string pin, ushort fallback)
        {
            return OnCard(cardNo, card => card.Axis(axis) == null ? ERR : (short)Param(card, pin, Key(axis), 0, fallback));
        }

        // The servo-on pin and the servo enable are one state; 1 means on.
        public static short dmc_write_sevon_pin(ushort CardNo, ushort axis, ushort on_off)
        {
            return SetPin(CardNo, axis, "servo#on", on_off);
        }

        public static short dmc_read_sevon_pin(ushort CardNo, ushort axis)
        {
            return GetPin(CardNo, axis, "servo#on", 1);
        }

        public static short dmc_set_sevon_enable(ushort CardNo, ushort axis, ushort on_off)
        {
            return SetPin(CardNo, axis, "servo#on", on_off);
        }

        public static short dmc_get_sevon_enable(ushort CardNo, ushort axis)
        {
            return GetPin(CardNo, axis, "servo#on", 1);
        }

        public static short dmc_write_erc_pin(ushort CardNo, ushort axis, ushort sel)
        {
            return SetPin(CardNo, axis, "erc#pin", sel);
        }

        public static short dmc_read_erc_pin(ushort CardNo, ushort axis)
        {
            return GetPin(CardNo, axis, "erc#pin", 0);
        }

        /// <summary>
        /// The simulated drive is ready while its servo is on.
        /// </summary>
        public static short dmc_read_rdy_pin(ushort CardNo, ushort axis)
        {
            return OnCard(CardNo, card => card.Axis(axis) == null ? ERR : (short)(ServoOn(card, axis) ? 1 : 0));
        }

        private static void SetCmpPin(Card card, int no, ushort level)
        {
            if (no < 0 || no >= 32) return;
            if (level != 0) card.CmpPins |= 1u << no;
            else card.CmpPins &= ~(1u << no);
        }

        public static short dmc_read_cmp_pin(ushort CardNo, ushort hcmp)
        {
            return OnCard(CardNo, card => (short)(hcmp < 32 ? (card.CmpPins >> hcmp) & 1u : 0u));
        }

        public static short dmc_write_cmp_pin(ushort CardNo, ushort hcmp, ushort on_off)
        {
            return OnCard(CardNo, card =>
            {
                if (hcmp >= 32) return ERR;
                SetCmpPin(card, hcmp, on_off);
                return OK;
            });
        }

        #endregion

        #region handwheel (several axes)

        /// <summary>
        /// The mode, axes and multipliers are only stored for dmc_get_handwheel_inmode_extern to
        /// hand back. No axis follows them in this stub, whereas the card ties the listed axes to
        /// the handwheel input at those ratios.
        /// </summary>
        public static short dmc_set_handwheel_inmode_extern(ushort CardNo, ushort inmode, ushort AxisNum, ushort[] AxisList, int[] multi)
        {
            if (AxisList == null || multi == null || AxisList.Length < AxisNum || multi.Length < AxisNum) return ERR;
            var axes = new ushort[AxisNum];
            var multis = new int[AxisNum];
            Array.Copy(AxisList, axes, AxisNum);
            Array.Copy(multi, multis, AxisNum);
            return Put(CardNo, "dmc_get_handwheel_inmode_extern", Key(), inmode, AxisNum, axes, multis);
        }

        public static short dmc_get_handwheel_inmode_extern(ushort CardNo, ref ushort inmode, ref ushort AxisNum, ushort[] AxisList, int[] multi)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_handwheel_inmode_extern", Key(), out v);
            if (v != null)
            {
                inmode = (ushort)v[0];
                AxisNum = (ushort)v[1];
                var axes = (ushort[])v[2];
                var multis = (int[])v[3];
                if (AxisList != null) Array.Copy(axes, AxisList, Math.Min(axes.Length, AxisList.Length));
                if (multi != null) Array.Copy(multis, multi, Math.Min(multis.Length, multi.Length));
            }
            return result;
        }

        #endregion

        #region CAN IO

        /// <summary>
        /// Only stores the values, so dmc_get_can_state reads back the state that was written. The
        /// card would instead report the state of its CAN link.
        /// </summary>
        public static short dmc_set_can_state(ushort CardNo, ushort NodeNum, ushort state, ushort Baud)
        {
            return Put(CardNo, "dmc_get_can_state", Key(), NodeNum, state, Baud);
        }

        public static short dmc_get_can_state(ushort CardNo, ref ushort NodeNum, ref ushort state)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_can_state", Key(), out v);
            if (v != null)
            {
                NodeNum = (ushort)v[0];
                state = (ushort)v[1];
            }
            return result;
        }

        /// <summary>
        /// CAN IO nodes exist once dmc_set_can_state has named how many there are.
        /// </summary>
        private static bool CanNode(Card card, ushort node)
        {
            return node >= 1 && node <= Param(card, "dmc_get_can_state", Key(), 0, (ushort)0);
        }

        private static uint CanOut(Card card, ushort node, int port)
        {
            return Param(card, "can#out", Key(node, port), 0, 0u);
        }

        public static short dmc_write_can_outbit(ushort CardNo, ushort Node, ushort bitno, ushort on_off)
        {
            return OnCard(CardNo, card =>
            {
                if (!CanNode(card, Node)) return ERR;
                uint word = CanOut(card, Node, bitno / 32);
                word = on_off != 0 ? word | (1u << (bitno % 32)) : word & ~(1u << (bitno % 32));
                card.Params["can#out#" + Key(Node, bitno / 32)] = new object[] { word };
                return OK;
            });
        }

        public static short dmc_read_can_outbit(ushort CardNo, ushort Node, ushort bitno)
        {
            return OnCard(CardNo, card => (short)((CanOut(card, Node, bitno / 32) >> (bitno % 32)) & 1u));
        }

        // Nothing is wired to the simulated CAN inputs: they read off.
        public static short dmc_read_can_inbit(ushort CardNo, ushort Node, ushort bitno)
        {
            return 0;
        }

        public static short dmc_write_can_outport(ushort CardNo, ushort Node, ushort PortNo, uint outport_val)
        {
            return OnCard(CardNo, card =>
            {
                if (!CanNode(card, Node)) return ERR;
                card.Params["can#out#" + Key(Node, PortNo)] = new object[] { outport_val };
                return OK;
            });
        }

        public static uint dmc_read_can_outport(ushort CardNo, ushort Node, ushort bitno)
        {
            uint value = 0;
            OnCard(CardNo, card =>
            {
                value = CanOut(card, Node, bitno);
                return OK;
            });
            return value;
        }

        public static uint dmc_read_can_inport(ushort CardNo, ushort Node, ushort bitno)
        {
            return 0;
        }

        public static short dmc_get_can_errcode(ushort CardNo, ref ushort Errcode)
        {
            // The simulated CAN link has no faults.
            short result = OnCard(CardNo, card => OK);
            if (result == OK) Errcode = 0;
            return result;
        }

        #endregion

        #region analog

        /// <summary>
        /// The volts at an analog input, from LTDMC_SIM_AD (one value a channel, in order); a
        /// channel not given reads 0 V.
        /// </summary>
        private static double AdVolts(int channel)
        {
            string[] volts = (Environment.GetEnvironmentVariable("LTDMC_SIM_AD") ?? "").Split(new[] { ',', ';', ' ' }, StringSplitOptions.RemoveEmptyEntries);
            double value;
            return channel < volts.Length && double.TryParse(volts[channel], NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? value : 0;
        }

        public static short dmc_get_ad_input(ushort CardNo, ushort channel, ref double vout)
        {
            short result = OnCard(CardNo, card => OK);
            if (result == OK) vout = AdVolts(channel);
            return result;
        }

        #endregion
    }
}
