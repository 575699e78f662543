// Stand-in for the LTDMC motion-card driver: latches and position compare. Each time the card is
// brought up to date it looks at how far every axis moved since the last look:
//  - the latch inputs are simulated as an index mark every IndexPitch encoder counts; an armed latch
//    keeps the encoder value of every mark passed (its flag is the count kept);
//  - the home latch, when armed, keeps the encoder value where the axis passes the origin switch
//    (position 0) in any move, until its flag is reset;
//  - compare points (1-D, two-axis, high-speed, 2-D) are passed in order as the axes run over them,
//    each counted and its output set.
using System;
using System.Collections.Generic;

namespace DMC
{
    public static partial class LTDMC
    {
        private const double IndexPitch = 10000;

        private sealed class CaptureState
        {
            public Dictionary<string, List<double>> Latches = new Dictionary<string, List<double>>();
            public Dictionary<ushort, double> HomeLatches = new Dictionary<ushort, double>();
            public Dictionary<ushort, CmpList> Compare = new Dictionary<ushort, CmpList>();
            public CmpList CompareExtern = new CmpList();
            public Dictionary<ushort, CmpList> Hcmp = new Dictionary<ushort, CmpList>();
            public Dictionary<ushort, CmpList> Hcmp2D = new Dictionary<ushort, CmpList>();

            public List<double> Latch(string key)
            {
                List<double> list;
                if (!Latches.TryGetValue(key, out list))
                {
                    list = new List<double>();
                    Latches[key] = list;
                }
                return list;
            }

            public static CmpList Of(Dictionary<ushort, CmpList> lists, ushort no)
            {
                CmpList list;
                if (!lists.TryGetValue(no, out list))
                {
                    list = new CmpList();
                    lists[no] = list;
                }
                return list;
            }
        }

        private sealed class CmpPoint
        {
            public double[] Pos;
            public ushort[] Axes;
            public int Dir = -1;
            public bool[] Crossed;
            public ushort OutBit;
            public Action OnPass;
        }

        /// <summary>
        /// A comparator's points in order, how many were passed and the level of its output.
        /// </summary>
        private sealed class CmpList
        {
            public List<CmpPoint> Points = new List<CmpPoint>();
            public int Runned;
            public ushort Out;
            public int OutBitNo = -1;
        }

        /// <summary>
        /// A one-off action when an axis passes a position (list outputs at an exact position).
        /// </summary>
        private sealed class Trigger
        {
            public ushort Axis;
            public double Pos;
            public Action Act;
        }

        private static void ResetCapture(Card card)
        {
            card.Cap = new CaptureState();
            card.CmpPins = 0;
            card.Pending.Clear();
            card.Triggers.Clear();
        }

        /// <summary>
        /// dir 1: passed going up, 0: going down, -1: either way.
        /// </summary>
        private static bool Crosses(double from, double to, double pos, int dir)
        {
            bool up = from < pos && pos <= to;
            bool down = to <= pos && pos < from;
            return dir == 1 ? up : dir == 0 ? down : up || down;
        }

        private static void Sense(Card card, double now)
        {
            RunPending(card, now);
            int n = card.Axes.Length;
            var cur = new double[n];
            for (int i = 0; i < n; i++) cur[i] = PosOf(card, i, now);
            for (ushort i = 0; i < n; i++)
            {
                Axis a = card.Axes[i];
                if (cur[i] == a.Prev) continue;
                SenseLatches(card, i, a.Prev + a.EncOffset, cur[i] + a.EncOffset);
                if (Crosses(a.Prev, cur[i], 0, -1)) HomeLatch(card, i, a.EncOffset);
                SenseCompare(card, i, a.Prev, cur[i], a.EncOffset);
                card.Triggers.RemoveAll(t =>
                {
                    if (t.Axis != i || !Crosses(a.Prev, cur[i], t.Pos, -1)) return false;
                    t.Act();
                    return true;
                });
            }
            foreach (KeyValuePair<ushort, CmpList> cmp in card.Cap.Hcmp2D)
            {
                Sense2D(card, cmp.Key, cmp.Value, cur);
            }
            for (int i = 0; i < n; i++) card.Axes[i].Prev = cur[i];
            TraceSample(card, now);
            LogSample(card, now);
        }

        #region latch

        private static void SenseLatches(Card card, ushort axis, double from, double to)
        {
            // Marks passed: those after the start up to and including where the axis is now.
            double lo = Math.Min(from, to), hi = Math.Max(from, to);
            for (double mark = Math.Ceiling(lo / IndexPitch) * IndexPitch; mark <= hi; mark += IndexPitch)
            {
                if (mark == from) continue;
                if (card.Params.ContainsKey("dmc_get_ltc_mode#" + Key(axis)) || card.Params.ContainsKey("dmc_get_latch_mode#" + Key(axis)))
                {
                    card.Cap.Latch("axis|" + axis).Add(mark);
                }
                foreach (string key in new List<string>(card.Params.Keys))
                {
                    string[] parts = key.Split('#');
                    if (parts.Length != 2 || !parts[1].EndsWith("|" + axis)) continue;
                    string ltc = parts[1].Split('|')[0];
                    if (parts[0] == "dmc_ltc_get_source")
                    {
                        card.Cap.Latch("ltc|" + parts[1]).Add(mark);
                    }
                    else if (parts[0] == "dmc_softltc_get_source" && Param(card, "dmc_softltc_get_mode", ltc, 0, (ushort)0) != 0)
                    {
                        card.Cap.Latch("soft|" + parts[1]).Add(mark);
                    }
                }
            }
        }

        private static List<double> Latched(Card card, string key)
        {
            return card.Cap.Latch(key);
        }

        private static void HomeLatch(Card card, ushort axis, double encoder)
        {
            if (Param(card, "dmc_get_homelatch_mode", Key(axis), 0, (ushort)0) != 0 && !card.Cap.HomeLatches.ContainsKey(axis))
            {
                card.Cap.HomeLatches[axis] = encoder;
            }
        }

        public static short dmc_get_latch_flag(ushort CardNo, ushort axis)
        {
            return OnCard(CardNo, card => (short)Math.Min(short.MaxValue, Latched(card, "axis|" + axis).Count));
        }

        public static short dmc_get_latch_flag_extern(ushort CardNo, ushort axis)
        {
            return dmc_get_latch_flag(CardNo, axis);
        }

        public static short dmc_reset_latch_flag(ushort CardNo, ushort axis)
        {
            return OnCard(CardNo, card =>
            {
                Latched(card, "axis|" + axis).Clear();
                return OK;
            });
        }

        public static int dmc_get_latch_value(ushort CardNo, ushort axis)
        {
            int value = 0;
            OnCard(CardNo, card =>
            {
                List<double> list = Latched(card, "axis|" + axis);
                if (list.Count > 0) value = (int)Math.Round(list[list.Count - 1]);
                return OK;
            });
            return value;
        }

        public static int dmc_get_latch_value_extern(ushort CardNo, ushort axis, ushort Index)
        {
            int value = 0;
            OnCard(CardNo, card =>
            {
                List<double> list = Latched(card, "axis|" + axis);
                if (Index < list.Count) value = (int)Math.Round(list[Index]);
                return OK;
            });
            return value;
        }

        public static short dmc_ltc_reset(ushort CardNo, ushort ltc)
        {
            return OnCard(CardNo, card =>
            {
                foreach (KeyValuePair<string, List<double>> latch in card.Cap.Latches)
                {
                    if (latch.Key.StartsWith("ltc|" + ltc + "|")) latch.Value.Clear();
                }
                return OK;
            });
        }

        public static short dmc_ltc_get_number(ushort CardNo, ushort ltc, ushort axis, ref int num)
        {
            int count = 0;
            short result = OnCard(CardNo, card =>
            {
                count = Latched(card, "ltc|" + Key(ltc, axis)).Count;
                return OK;
            });
            if (result == OK) num = count;
            return result;
        }

        public static short dmc_ltc_get_value_unit(ushort CardNo, ushort ltc, ushort axis, ref double value)
        {
            double latched = 0;
            short result = OnCard(CardNo, card =>
            {
                List<double> list = Latched(card, "ltc|" + Key(ltc, axis));
                if (list.Count == 0) return ERR;
                latched = list[list.Count - 1] / Equiv(card, axis);
                return OK;
            });
            if (result == OK) value = latched;
            return result;
        }

        public static short dmc_softltc_reset(ushort CardNo, ushort ltc)
        {
            return OnCard(CardNo, card =>
            {
                foreach (KeyValuePair<string, List<double>> latch in card.Cap.Latches)
                {
                    if (latch.Key.StartsWith("soft|" + ltc + "|")) latch.Value.Clear();
                }
                return OK;
            });
        }

        public static short dmc_softltc_get_number(ushort CardNo, ushort ltc, ushort axis, ref int num)
        {
            int count = 0;
            short result = OnCard(CardNo, card =>
            {
                count = Latched(card, "soft|" + Key(ltc, axis)).Count;
                return OK;
            });
            if (result == OK) num = count;
            return result;
        }

        public static short dmc_softltc_get_value_unit(ushort CardNo, ushort ltc, ushort axis, ref double value)
        {
            double latched = 0;
            short result = OnCard(CardNo, card =>
            {
                List<double> list = Latched(card, "soft|" + Key(ltc, axis));
                if (list.Count == 0) return ERR;
                latched = list[list.Count - 1] / Equiv(card, axis);
                return OK;
            });
            if (result == OK) value = latched;
            return result;
        }

        public static short dmc_get_homelatch_flag(ushort CardNo, ushort axis)
        {
            return OnCard(CardNo, card => (short)(card.Cap.HomeLatches.ContainsKey(axis) ? 1 : 0));
        }

        public static short dmc_reset_homelatch_flag(ushort CardNo, ushort axis)
        {
            return OnCard(CardNo, card =>
            {
                card.Cap.HomeLatches.Remove(axis);
                return OK;
            });
        }

        public static int dmc_get_homelatch_value(ushort CardNo, ushort axis)
        {
            int value = 0;
            OnCard(CardNo, card =>
            {
                double latched;
                if (card.Cap.HomeLatches.TryGetValue(axis, out latched)) value = (int)Math.Round(latched);
                return OK;
            });
            return value;
        }

        #endregion

        #region compare on one axis, two axes, high-speed

        private static void SenseCompare(Card card, ushort axis, double from, double to, double encOffset)
        {
            CmpList list;
            if (card.Cap.Compare.TryGetValue(axis, out list) && Param(card, "dmc_compare_get_config", Key(axis), 0, (ushort)0) != 0)
            {
                double shift = Param(card, "dmc_compare_get_config", Key(axis), 1, (ushort)0) == 1 ? encOffset : 0;
                while (list.Points.Count > 0 && Crosses(from + shift, to + shift, list.Points[0].Pos[0], list.Points[0].Dir))
                {
                    Pass(list);
                }
            }
            CmpList ext = card.Cap.CompareExtern;
            if (ext.Points.Count > 0 && Param(card, "dmc_compare_get_config_extern", Key(), 0, (ushort)0) != 0)
            {
                double shift = Param(card, "dmc_compare_get_config_extern", Key(), 1, (ushort)0) == 1 ? encOffset : 0;
                CmpPoint p = ext.Points[0];
                for (int k = 0; k < p.Axes.Length; k++)
                {
                    if (p.Axes[k] == axis && Crosses(from + shift, to + shift, p.Pos[k], p.Dir)) p.Crossed[k] = true;
                }
                if (Array.TrueForAll(p.Crossed, c => c)) Pass(ext);
            }
            foreach (KeyValuePair<ushort, CmpList> hcmp in card.Cap.Hcmp)
            {
                string key = Key(hcmp.Key);
                ushort mode = Param(card, "dmc_hcmp_get_mode", key, 0, (ushort)0);
                if (mode == 0 || Param(card, "dmc_hcmp_get_config", key, 0, (ushort)0) != axis) continue;
                double shift = Param(card, "dmc_hcmp_get_config", key, 1, (ushort)0) == 1 ? encOffset : 0;
                int dir = mode == 2 ? 0 : mode == 3 ? 1 : -1;
                CmpList list2 = hcmp.Value;
                while (list2.Points.Count > 0 && Crosses(from + shift, to + shift, list2.Points[0].Pos[0], dir))
                {
                    CmpPoint p = list2.Points[0];
                    Pass(list2);
                    // Linear mode: each point passed queues the next one an increment further.
                    int count = Param(card, "dmc_hcmp_get_liner", key, 1, 0);
                    if (mode == 5 && list2.Runned < count)
                    {
                        list2.Points.Add(new CmpPoint { Pos = new[] { p.Pos[0] + Param(card, "dmc_hcmp_get_liner", key, 0, 0) } });
                    }
                }
            }
        }

        private static void Pass(CmpList list)
        {
            CmpPoint p = list.Points[0];
            list.Points.RemoveAt(0);
            list.Runned++;
            if (p.OnPass != null) p.OnPass();
        }

        private static short AddPoint(ushort cardNo, ushort axis, int pos, ushort dir, Action<Card> onPass)
        {
            return OnCard(cardNo, card =>
            {
                if (card.Axis(axis) == null) return ERR;
                CaptureState.Of(card.Cap.Compare, axis).Points.Add(new CmpPoint { Pos = new double[] { pos }, Dir = dir, OnPass = () => onPass(card) });
                return OK;
            });
        }

        /// <summary>
        /// action and actpara are what the point does on the card's compare output: the CMP pin of
        /// the axis is set to actpara's low bit.
        /// </summary>
        public static short dmc_compare_add_point(ushort CardNo, ushort axis, int pos, ushort dir, ushort action, uint actpara)
        {
            return AddPoint(CardNo, axis, pos, dir, card => SetCmpPin(card, axis, (ushort)(actpara & 1u)));
        }

        /// <summary>
        /// On passing, output bit is set to level for cycle microseconds, then put back.
        /// </summary>
        public static short dmc_compare_add_point_cycle(ushort CardNo, ushort axis, int pos, ushort dir, uint bit, uint cycle, ushort level)
        {
            return AddPoint(CardNo, axis, pos, dir, card =>
            {
                WriteOut(card, (int)bit, level);
                if (cycle > 0) Later(card, Now + cycle / 1e6, (int)bit, () => WriteOut(card, (int)bit, (ushort)(level != 0 ? 0 : 1)));
            });
        }

        public static short dmc_compare_clear_points(ushort CardNo, ushort axis)
        {
            return OnCard(CardNo, card =>
            {
                card.Cap.Compare[axis] = new CmpList();
                return OK;
            });
        }

        private static short CompareState(ushort cardNo, CmpList fixedList, ushort axis, Action<CmpList> read)
        {
            return OnCard(cardNo, card =>
            {
                read(fixedList ?? CaptureState.Of(card.Cap.Compare, axis));
                return OK;
            });
        }

        public static short dmc_compare_get_current_point(ushort CardNo, ushort axis, ref int pos)
        {
            int value = 0;
            short result = CompareState(CardNo, null, axis, list => value = list.Points.Count > 0 ? (int)list.Points[0].Pos[0] : 0);
            if (result == OK) pos = value;
            return result;
        }

        public static short dmc_compare_get_points_runned(ushort CardNo, ushort axis, ref int pointNum)
        {
            int value = 0;
            short result = CompareState(CardNo, null, axis, list => value = list.Runned);
            if (result == OK) pointNum = value;
            return result;
        }

        public static short dmc_compare_get_points_remained(ushort CardNo, ushort axis, ref int pointNum)
        {
            int value = 0;
            short result = CompareState(CardNo, null, axis, list => value = list.Points.Count);
            if (result == OK) pointNum = value;
            return result;
        }

        /// <summary>
        /// A two-axis point is passed once each of its axes has run over its coordinate.
        /// </summary>
        public static short dmc_compare_add_point_extern(ushort CardNo, ushort[] axis, int[] pos, ushort[] dir, ushort action, uint actpara)
        {
            if (axis == null || pos == null || dir == null || axis.Length < 2 || pos.Length < 2 || dir.Length < 2) return ERR;
            return OnCard(CardNo, card =>
            {
                if (card.Axis(axis[0]) == null || card.Axis(axis[1]) == null) return ERR;
                card.Cap.CompareExtern.Points.Add(new CmpPoint
                {
                    Axes = new[] { axis[0], axis[1] },
                    Pos = new double[] { pos[0], pos[1] },
                    Dir = -1,
                    Crossed = new bool[2],
                    OnPass = () => SetCmpPin(card, 0, (ushort)(actpara & 1u))
                });
                return OK;
            });
        }

        public static short dmc_compare_clear_points_extern(ushort CardNo)
        {
            return OnCard(CardNo, card =>
            {
                card.Cap.CompareExtern = new CmpList();
                return OK;
            });
        }

        public static short dmc_compare_get_current_point_extern(ushort CardNo, int[] pos)
        {
            return OnCard(CardNo, card =>
            {
                CmpList list = card.Cap.CompareExtern;
                for (int k = 0; pos != null && k < Math.Min(2, pos.Length); k++)
                {
                    pos[k] = list.Points.Count > 0 ? (int)list.Points[0].Pos[k] : 0;
                }
                return OK;
            });
        }

        public static short dmc_compare_get_points_runned_extern(ushort CardNo, ref int pointNum)
        {
            int value = 0;
            short result = OnCard(CardNo, card =>
            {
                value = card.Cap.CompareExtern.Runned;
                return OK;
            });
            if (result == OK) pointNum = value;
            return result;
        }

        public static short dmc_compare_get_points_remained_extern(ushort CardNo, ref int pointNum)
        {
            int value = 0;
            short result = OnCard(CardNo, card =>
            {
                value = card.Cap.CompareExtern.Points.Count;
                return OK;
            });
            if (result == OK) pointNum = value;
            return result;
        }

        /// <summary>
        /// A high-speed compare point pulses the comparator's CMP pin at the configured logic for
        /// the configured time (microseconds).
        /// </summary>
        public static short dmc_hcmp_add_point(ushort CardNo, ushort hcmp, int cmp_pos)
        {
            return OnCard(CardNo, card =>
            {
                string key = Key(hcmp);
                CaptureState.Of(card.Cap.Hcmp, hcmp).Points.Add(new CmpPoint
                {
                    Pos = new double[] { cmp_pos },
                    OnPass = () =>
                    {
                        ushort logic = Param(card, "dmc_hcmp_get_config", key, 2, (ushort)0);
                        int time = Param(card, "dmc_hcmp_get_config", key, 3, 0);
                        SetCmpPin(card, hcmp, (ushort)(logic != 0 ? 1 : 0));
                        if (time > 0) Later(card, Now + time / 1e6, -1, () => SetCmpPin(card, hcmp, (ushort)(logic != 0 ? 0 : 1)));
                    }
                });
                return OK;
            });
        }

        public static short dmc_hcmp_clear_points(ushort CardNo, ushort hcmp)
        {
            return OnCard(CardNo, card =>
            {
                card.Cap.Hcmp[hcmp] = new CmpList();
                return OK;
            });
        }

        public static short dmc_hcmp_get_current_state(ushort CardNo, ushort hcmp, ref int remained_points, ref int current_point, ref int runned_points)
        {
            int remained = 0, current = 0, runned = 0;
            short result = OnCard(CardNo, card =>
            {
                CmpList list = CaptureState.Of(card.Cap.Hcmp, hcmp);
                remained = list.Points.Count;
                current = list.Points.Count > 0 ? (int)list.Points[0].Pos[0] : 0;
                runned = list.Runned;
                return OK;
            });
            if (result == OK)
            {
                remained_points = remained;
                current_point = current;
                runned_points = runned;
            }
            return result;
        }

        #endregion

        #region 2-D compare

        /// <summary>
        /// The comparator's two axes, their position sources and windows (pulses), from whichever
        /// configuration was set last.
        /// </summary>
        private static bool Config2D(Card card, ushort cmp, out ushort ax, out ushort ay, out double ex, out double ey, out bool encX, out bool encY)
        {
            ax = ay = 0;
            ex = ey = 0.5;
            encX = encY = false;
            object[] v;
            if (card.Params.TryGetValue("dmc_hcmp_2d_get_config_unit#" + Key(cmp), out v))
            {
                ax = (ushort)v[1];
                ay = (ushort)v[4];
                encX = (ushort)v[2] == 1;
                encY = (ushort)v[5] == 1;
                ex = Math.Max(0.5, (double)v[3] * Equiv(card, ax));
                ey = Math.Max(0.5, (double)v[6] * Equiv(card, ay));
            }
            else if (card.Params.TryGetValue("dmc_hcmp_2d_set_config#" + Key(cmp), out v))
            {
                ax = (ushort)v[1];
                ay = (ushort)v[2];
                ex = ey = Math.Max(0.5, (ushort)v[6]);
            }
            else
            {
                return false;
            }
            return ax < card.Axes.Length && ay < card.Axes.Length;
        }

        private static void Sense2D(Card card, ushort cmp, CmpList list, double[] cur)
        {
            ushort ax, ay;
            double ex, ey;
            bool encX, encY;
            if (list.Points.Count == 0 || Param(card, "dmc_hcmp_2d_get_enable", Key(cmp), 0, (ushort)0) == 0) return;
            if (!Config2D(card, cmp, out ax, out ay, out ex, out ey, out encX, out encY)) return;
            double sx = encX ? card.Axes[ax].EncOffset : 0, sy = encY ? card.Axes[ay].EncOffset : 0;
            double x0 = card.Axes[ax].Prev + sx, y0 = card.Axes[ay].Prev + sy, x1 = cur[ax] + sx, y1 = cur[ay] + sy;
            while (list.Points.Count > 0)
            {
                CmpPoint p = list.Points[0];
                // Nearest point of this stretch of travel to the compare point, in window units.
                double dx = (x1 - x0) / ex, dy = (y1 - y0) / ey;
                double qx = (p.Pos[0] - x0) / ex, qy = (p.Pos[1] - y0) / ey;
                double len = dx * dx + dy * dy;
                double t = len > 0 ? Math.Max(0, Math.Min(1, (qx * dx + qy * dy) / len)) : 0;
                if (Math.Abs(qx - t * dx) > 1 || Math.Abs(qy - t * dy) > 1 || len == 0) return;
                Pass(list);
                Output2D(card, cmp, list, p.OutBit);
            }
        }

        /// <summary>
        /// The comparator output goes to the output bit its configuration names, else to its CMP pin.
        /// </summary>
        private static void Output2D(Card card, ushort cmp, CmpList list, ushort level)
        {
            list.Out = level;
            if (list.OutBitNo >= 0) WriteOut(card, list.OutBitNo, level);
            else SetCmpPin(card, cmp, level);
        }

        public static short dmc_hcmp_2d_set_config_unit(ushort CardNo, ushort cmp, ushort mode, ushort axis0, ushort source0, double cmperror0, ushort axis1, ushort source1, double cmperror1, ushort logic, int time)
        {
            return OnCard(CardNo, card =>
            {
                card.Params.Remove("dmc_hcmp_2d_set_config#" + Key(cmp));
                card.Params["dmc_hcmp_2d_get_config_unit#" + Key(cmp)] = new object[] { mode, axis0, source0, cmperror0, axis1, source1, cmperror1, logic, time };
                card.Cap.Hcmp2D[cmp] = new CmpList();
                return OK;
            });
        }

        public static short dmc_hcmp_2d_get_config_unit(ushort CardNo, ushort cmp, ref ushort pmode, ref ushort paxis0, ref ushort psource0, ref double pcmperror0, ref ushort paxis1, ref ushort psource1, ref double pcmperror1, ref ushort plogic, ref int ptime)
        {
            object[] v;
            short result = Take(CardNo, "dmc_hcmp_2d_get_config_unit", Key(cmp), out v);
            if (v != null)
            {
                pmode = (ushort)v[0];
                paxis0 = (ushort)v[1];
                psource0 = (ushort)v[2];
                pcmperror0 = (double)v[3];
                paxis1 = (ushort)v[4];
                psource1 = (ushort)v[5];
                pcmperror1 = (double)v[6];
                plogic = (ushort)v[7];
                ptime = (int)v[8];
            }
            return result;
        }

        /// <summary>
        /// Pulse-unit configuration (the VB bench's form): X and Y axes, a window (error_compensation,
        /// pulses) and the output bit (port) that the comparator drives. The remaining values are
        /// kept as given. Configuring clears the comparator's points.
        /// </summary>
        public static short dmc_hcmp_2d_set_config(ushort CardNo, ushort cmp, ushort coorId, ushort coorChannelX, ushort coorChannelY, ushort picthX, ushort distance_offset, int picthY, ushort error_compensation, int distance_range, ushort count_min, double levelValue, int ltcEnableX, int port, ushort reserved)
        {
            return OnCard(CardNo, card =>
            {
                if (coorChannelX >= card.Axes.Length || coorChannelY >= card.Axes.Length) return ERR;
                card.Params.Remove("dmc_hcmp_2d_get_config_unit#" + Key(cmp));
                card.Params["dmc_hcmp_2d_set_config#" + Key(cmp)] = new object[] { coorId, coorChannelX, coorChannelY, picthX, distance_offset, picthY, error_compensation, distance_range, count_min, levelValue, ltcEnableX, port, reserved };
                card.Cap.Hcmp2D[cmp] = new CmpList { OutBitNo = port >= 0 && port < 32 * card.OutPorts.Length ? port : -1 };
                return OK;
            });
        }

        private static short AddPoint2D(ushort cardNo, ushort cmp, double pos0, double pos1, bool unit, ushort outbit)
        {
            return OnCard(cardNo, card =>
            {
                ushort ax, ay;
                double ex, ey;
                bool encX, encY;
                if (!Config2D(card, cmp, out ax, out ay, out ex, out ey, out encX, out encY)) return ERR;
                double x = unit ? pos0 * Equiv(card, ax) : pos0, y = unit ? pos1 * Equiv(card, ay) : pos1;
                CaptureState.Of(card.Cap.Hcmp2D, cmp).Points.Add(new CmpPoint { Pos = new[] { x, y }, OutBit = outbit });
                return OK;
            });
        }

        public static short dmc_hcmp_2d_add_point_unit(ushort CardNo, ushort cmp, double pos0, double pos1, ushort outbit)
        {
            return AddPoint2D(CardNo, cmp, pos0, pos1, true, outbit);
        }

        /// <summary>
        /// Pulse-unit point; passing it switches the comparator output on.
        /// </summary>
        public static short dmc_hcmp_2d_add_point(ushort CardNo, ushort cmp, int x, int y)
        {
            return AddPoint2D(CardNo, cmp, x, y, false, 1);
        }

        public static short dmc_hcmp_2d_clear_points(ushort CardNo, ushort cmp)
        {
            return OnCard(CardNo, card =>
            {
                CmpList list = CaptureState.Of(card.Cap.Hcmp2D, cmp);
                list.Points.Clear();
                list.Runned = 0;
                return OK;
            });
        }

        public static short dmc_hcmp_2d_force_output(ushort CardNo, ushort cmp, ushort outbit)
        {
            return OnCard(CardNo, card =>
            {
                Output2D(card, cmp, CaptureState.Of(card.Cap.Hcmp2D, cmp), outbit);
                return OK;
            });
        }

        public static short dmc_hcmp_2d_get_current_state_unit(ushort CardNo, ushort cmp, ref int remained_num, ref double pos0, ref double pos1, ref int runed_num, ref ushort pstate, ref ushort poutbit)
        {
            int remained = 0, runned = 0;
            double x = 0, y = 0;
            ushort state = 0, outbit = 0;
            short result = OnCard(CardNo, card =>
            {
                CmpList list = CaptureState.Of(card.Cap.Hcmp2D, cmp);
                ushort ax, ay;
                double ex, ey;
                bool encX, encY;
                bool configured = Config2D(card, cmp, out ax, out ay, out ex, out ey, out encX, out encY);
                remained = list.Points.Count;
                runned = list.Runned;
                if (list.Points.Count > 0)
                {
                    x = list.Points[0].Pos[0] / (configured ? Equiv(card, ax) : 1.0);
                    y = list.Points[0].Pos[1] / (configured ? Equiv(card, ay) : 1.0);
                }
                state = Param(card, "dmc_hcmp_2d_get_enable", Key(cmp), 0, (ushort)0);
                outbit = list.Out;
                return OK;
            });
            if (result == OK)
            {
                remained_num = remained;
                pos0 = x;
                pos1 = y;
                runed_num = runned;
                pstate = state;
                poutbit = outbit;
            }
            return result;
        }

        #endregion
    }
}
