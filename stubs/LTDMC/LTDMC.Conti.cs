// Stand-in for the LTDMC motion-card driver: continuous interpolation lists. A list holds moves and
// actions in order; once started it runs them one after the other, each move beginning when the
// previous one ends. List states as the card reports them: 0 run, 1 pause, 2 stop, 3 unrun, 4 idle.
using System;

namespace DMC
{
    public static partial class LTDMC
    {
        private const int ListRun = 0, ListPause = 1, ListStop = 2, ListUnrun = 3, ListIdle = 4;

        private static void AdvanceList(Card card, Crd crd, double now)
        {
            while (crd.State == ListRun)
            {
                if (crd.Current != null)
                {
                    if (crd.Current.End > now) return;
                    crd.Clock = crd.Current.End;
                    FinishPath(card, crd.Current, crd.Current.End);
                    crd.Current = null;
                }
                if (crd.Queue.Count == 0)
                {
                    if (crd.Closed)
                    {
                        crd.State = ListIdle;
                    }
                    crd.Clock = Math.Max(crd.Clock, now);
                    return;
                }
                Segment seg = crd.Queue.Dequeue();
                if (seg.Build != null || seg.Mark != 0) crd.Mark = seg.Mark;
                if (seg.Act != null)
                {
                    seg.Act(card);
                    continue;
                }
                Path path = seg.Build(card, crd);
                if (path == null) continue;
                path.T0 = crd.Clock;
                crd.Current = path;
                Start(card, path);
                foreach (Segment ahead in crd.Ahead)
                {
                    // Actions due some time before the end of the move that follows them.
                    Segment item = ahead;
                    Later(card, Math.Max(path.T0, path.End - item.Before), -1, () => item.Act(card));
                }
                crd.Ahead.Clear();
            }
        }

        private static void StopList(Card card, Crd crd, int reason)
        {
            if (crd.Current != null)
            {
                foreach (ushort i in crd.Current.Axes)
                {
                    card.Axes[i].StopReason = reason;
                }
                FinishPath(card, crd.Current, Math.Min(Now, crd.Current.End));
                crd.Current = null;
            }
            crd.Queue.Clear();
            crd.Ahead.Clear();
            crd.State = ListStop;
        }

        /// <summary>
        /// Runs work on an open list of a present card; the list is brought up to now first and
        /// after, so an item added to a running list starts at once.
        /// </summary>
        private static short OnList(ushort cardNo, ushort crd, bool mustBeOpen, Func<Card, Crd, short> work)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                if (card == null) return ERR;
                Update(card);
                Crd c = card.Crd(crd);
                if (mustBeOpen && c.Closed) return ERR;
                short result = work(card, c);
                Update(card);
                return result;
            }
        }

        private static short Queue(ushort cardNo, ushort crd, int mark, Func<Card, Crd, Path> build, Action<Card> act)
        {
            return OnList(cardNo, crd, true, (card, c) =>
            {
                if (c.Queue.Count >= ListCapacity) return ERR;
                c.Queue.Enqueue(new Segment { Mark = mark, Build = build, Act = act });
                return OK;
            });
        }

        private static short QueueMove(ushort cardNo, ushort crd, ushort axisNum, ushort[] axisList, int mark, Func<Card, Crd, ushort[], double[], Path> build)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                if (card == null || !ValidAxes(card, axisList, axisNum)) return ERR;
            }
            var axes = new ushort[axisNum];
            Array.Copy(axisList, axes, axisNum);
            return Queue(cardNo, crd, mark, (card, c) =>
            {
                Path path = build(card, c, axes, Here(card, axes));
                if (path != null)
                {
                    path.RunMode = RunConti;
                    for (int i = 0; i < axes.Length; i++) card.Axes[axes[i]].Target = path.At(double.PositiveInfinity)[i];
                }
                return path;
            }, null);
        }

        #region list control

        public static short dmc_conti_open_list(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || !ValidAxes(card, AxisList, AxisNum)) return ERR;
            }
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                if (c.State == ListRun) return ERR;
                // A paused list is dropped for the new one; its axes stay where it paused.
                if (c.State == ListPause) StopList(card, c, StopByCommand);
                c.ListAxes = new ushort[AxisNum];
                Array.Copy(AxisList, c.ListAxes, AxisNum);
                c.Queue.Clear();
                c.Ahead.Clear();
                c.Closed = false;
                c.State = ListUnrun;
                c.Mark = 0;
                c.Clock = Now;
                return OK;
            });
        }

        public static short dmc_conti_close_list(ushort CardNo, ushort Crd)
        {
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                c.Closed = true;
                if (c.State == ListStop) c.State = ListIdle;
                return OK;
            });
        }

        public static short dmc_conti_start_list(ushort CardNo, ushort Crd)
        {
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                double now = Now;
                if (c.State == ListPause)
                {
                    if (c.Current != null)
                    {
                        c.Current.T0 += now - c.Current.Frozen;
                        c.Current.Frozen = double.NaN;
                    }
                }
                else if (c.State == ListUnrun || c.State == ListIdle)
                {
                    c.Clock = now;
                }
                else if (c.State == ListStop)
                {
                    return ERR;
                }
                c.State = ListRun;
                return OK;
            });
        }

        public static short dmc_conti_pause_list(ushort CardNo, ushort Crd)
        {
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                if (c.State != ListRun) return OK;
                if (c.Current != null) c.Current.Frozen = Now;
                c.State = ListPause;
                return OK;
            });
        }

        public static short dmc_conti_stop_list(ushort CardNo, ushort Crd, ushort stop_mode)
        {
            // stop_mode is ignored in this stub: the running move ends at once where it is and all
            // pending list items are dropped, whereas the LTDMC driver uses stop_mode to choose
            // between a decelerating stop and an immediate stop.
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                StopList(card, c, StopByCommand);
                if (c.Closed) c.State = ListIdle;
                return OK;
            });
        }

        public static int dmc_conti_remain_space(ushort CardNo, ushort Crd)
        {
            int space = 0;
            OnList(CardNo, Crd, false, (card, c) =>
            {
                space = ListCapacity - c.Queue.Count;
                return OK;
            });
            return space;
        }

        public static int dmc_conti_read_current_mark(ushort CardNo, ushort Crd)
        {
            int mark = 0;
            OnList(CardNo, Crd, false, (card, c) =>
            {
                mark = c.Mark;
                return OK;
            });
            return mark;
        }

        public static short dmc_conti_get_run_state(ushort CardNo, ushort Crd)
        {
            short state = ListIdle;
            OnList(CardNo, Crd, false, (card, c) =>
            {
                state = (short)c.State;
                return OK;
            });
            return state;
        }

        public static short dmc_conti_check_done(ushort CardNo, ushort Crd)
        {
            short done = 1;
            OnList(CardNo, Crd, false, (card, c) =>
            {
                bool busy = c.State == ListPause || (c.State == ListRun && (c.Current != null || c.Queue.Count > 0));
                done = (short)(busy ? 0 : 1);
                return OK;
            });
            return done;
        }

        /// <summary>
        /// Override and speed ratio scale the vector speed of the moves that start after them (the
        /// speed ratio also the move running now); the callers send a ratio, 1 for full speed.
        /// </summary>
        public static short dmc_conti_set_override(ushort CardNo, ushort Crd, double Percent)
        {
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                if (Percent <= 0) return ERR;
                c.Ratio = Percent;
                return OK;
            });
        }

        public static short dmc_conti_change_speed_ratio(ushort CardNo, ushort Crd, double Percent)
        {
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                if (Percent <= 0) return ERR;
                Path old = c.Current;
                if (old != null && c.State == ListRun && !double.IsInfinity(old.End))
                {
                    // The rest of the running move goes on from here at the new speed.
                    double now = Now, done = old.Distance(now);
                    Func<double, double[]> shape = old.Shape;
                    Path path = Plan(old.Axes, d => shape(done + d), old.Length - done, old.Vel * Percent / c.Ratio, old.Tacc, old.Tdec, old.RunMode);
                    path.OnDone = old.OnDone;
                    c.Current = path;
                    Start(card, path);
                }
                c.Ratio = Percent;
                return OK;
            });
        }

        public static short dmc_conti_set_profile_unit(ushort CardNo, ushort Crd, double Min_Vel, double Max_vel, double Tacc, double Tdec, double Stop_Vel)
        {
            return dmc_set_vector_profile_multicoor(CardNo, Crd, Min_Vel, Max_vel, Tacc, Tdec, Stop_Vel);
        }

        public static short dmc_conti_set_lookahead_end_vel_zero(ushort CardNo, ushort Crd, ushort enable)
        {
            return Put(CardNo, "dmc_conti_set_lookahead_end_vel_zero", Key(Crd), enable);
        }

        #endregion

        #region list moves

        public static short dmc_conti_line_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, ushort posi_mode, int mark)
        {
            if (Target_Pos == null || Target_Pos.Length < AxisNum) return ERR;
            return QueueMove(CardNo, Crd, AxisNum, AxisList, mark, (card, c, axes, from) => LinePath(card, Crd, axes, Target_Pos, posi_mode, true, from));
        }

        public static short dmc_conti_arc_move_center_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, double[] Cen_Pos, ushort Arc_Dir, int Circle, ushort posi_mode, int mark)
        {
            if (Target_Pos == null || Cen_Pos == null || Target_Pos.Length < AxisNum || Cen_Pos.Length < 2) return ERR;
            return QueueMove(CardNo, Crd, AxisNum, AxisList, mark, (card, c, axes, from) => ArcPath(card, Crd, axes, Target_Pos, Cen_Pos, 0, null, 0, Arc_Dir, Circle, posi_mode, true, from));
        }

        public static short dmc_conti_arc_move_radius_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, double Arc_Radius, ushort Arc_Dir, int Circle, ushort posi_mode, int mark)
        {
            if (Target_Pos == null || Target_Pos.Length < AxisNum) return ERR;
            return QueueMove(CardNo, Crd, AxisNum, AxisList, mark, (card, c, axes, from) => ArcPath(card, Crd, axes, Target_Pos, null, Arc_Radius, null, 1, Arc_Dir, Circle, posi_mode, true, from));
        }

        public static short dmc_conti_arc_move_3points_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, double[] Mid_Pos, int Circle, ushort posi_mode, int mark)
        {
            if (Target_Pos == null || Mid_Pos == null || Target_Pos.Length < AxisNum || Mid_Pos.Length < 2) return ERR;
            return QueueMove(CardNo, Crd, AxisNum, AxisList, mark, (card, c, axes, from) => ArcPath(card, Crd, axes, Target_Pos, null, 0, Mid_Pos, 2, 0, Circle, posi_mode, true, from));
        }

        public static short dmc_conti_rectangle_move_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] TargetPos, double[] MaskPos, int Count, ushort rect_mode, ushort posi_mode, int mark)
        {
            if (TargetPos == null || TargetPos.Length < AxisNum) return ERR;
            return QueueMove(CardNo, Crd, AxisNum, AxisList, mark, (card, c, axes, from) => RectanglePath(card, Crd, axes, TargetPos, Count, posi_mode, true, from));
        }

        /// <summary>
        /// A single-axis move inside the list, at that axis's own profile.
        /// </summary>
        public static short dmc_conti_pmove_unit(ushort CardNo, ushort Crd, ushort Axis, double dist, ushort posi_mode, ushort mode, int mark)
        {
            return QueueMove(CardNo, Crd, 1, new[] { Axis }, mark, (card, c, axes, from) =>
            {
                double e = Equiv(card, Axis);
                return AxisPath(card, Axis, posi_mode == 1 ? dist * e : from[0] + dist * e, 0, 0, RunConti);
            });
        }

        /// <summary>
        /// A dwell: the list waits the given time (s) before its next item.
        /// </summary>
        public static short dmc_conti_delay(ushort CardNo, ushort Crd, double delay_time, int mark)
        {
            return Queue(CardNo, Crd, mark, (card, c) => Plan(new ushort[0], d => new double[0], Math.Max(0, delay_time), 1, 0, 0, RunConti), null);
        }

        /// <summary>
        /// Waits until input bitno reads on_off, or at most TimeOut seconds (0: no limit).
        /// </summary>
        public static short dmc_conti_wait_input(ushort CardNo, ushort Crd, ushort bitno, ushort on_off, double TimeOut, int mark)
        {
            return Queue(CardNo, Crd, mark, (card, c) =>
            {
                bool met = ReadIn(card, bitno) == (on_off != 0 ? 1 : 0);
                double wait = met ? 0 : (TimeOut > 0 ? TimeOut : double.PositiveInfinity);
                return Plan(new ushort[0], d => new double[0], wait, 1, 0, 0, RunConti);
            }, null);
        }

        #endregion

        #region list outputs

        /// <summary>
        /// Sets an output (bit, or PWM channel when pwm is set) and, after reverseTime seconds,
        /// puts it back.
        /// </summary>
        private static void ListOutput(Card card, bool pwm, ushort no, ushort on_off, double reverseTime)
        {
            Action<ushort> set = level =>
            {
                if (pwm) card.Params["pwm_on#" + Key(no)] = new object[] { level };
                else WriteOut(card, no, level);
            };
            set(on_off);
            if (reverseTime > 0)
            {
                Later(card, Now + reverseTime, pwm ? -1 : no, () => set((ushort)(on_off != 0 ? 0 : 1)));
            }
        }

        /// <summary>
        /// Seconds for a delay given as time (mode 0) or as path length at the vector speed (mode 1).
        /// </summary>
        private static double DelaySeconds(Card card, ushort crd, double value, ushort mode)
        {
            if (mode == 0) return value;
            double vel = Param(card, "dmc_get_vector_profile_multicoor", Key(crd), 1, 10000.0);
            return vel > 0 ? value / vel : 0;
        }

        public static short dmc_conti_write_outbit(ushort CardNo, ushort Crd, ushort bitno, ushort on_off, double ReverseTime)
        {
            return Queue(CardNo, Crd, 0, null, card => ListOutput(card, false, bitno, on_off, ReverseTime));
        }

        public static short dmc_conti_write_pwm(ushort CardNo, ushort Crd, ushort pwmno, ushort on_off, double ReverseTime)
        {
            return Queue(CardNo, Crd, 0, null, card => ListOutput(card, true, pwmno, on_off, ReverseTime));
        }

        public static short dmc_conti_delay_outbit_to_start(ushort CardNo, ushort Crd, ushort bitno, ushort on_off, double delay_value, ushort delay_mode, double ReverseTime)
        {
            return Queue(CardNo, Crd, 0, null, card => Later(card, Now + DelaySeconds(card, Crd, delay_value, delay_mode), bitno, () => ListOutput(card, false, bitno, on_off, ReverseTime)));
        }

        public static short dmc_conti_delay_pwm_to_start(ushort CardNo, ushort Crd, ushort pwmno, ushort on_off, double delay_value, ushort delay_mode, double ReverseTime)
        {
            return Queue(CardNo, Crd, 0, null, card => Later(card, Now + DelaySeconds(card, Crd, delay_value, delay_mode), -1, () => ListOutput(card, true, pwmno, on_off, ReverseTime)));
        }

        public static short dmc_conti_delay_outbit_to_stop(ushort CardNo, ushort Crd, ushort bitno, ushort on_off, double delay_time, double ReverseTime)
        {
            return Queue(CardNo, Crd, 0, null, card => Later(card, Now + Math.Max(0, delay_time), bitno, () => ListOutput(card, false, bitno, on_off, ReverseTime)));
        }

        public static short dmc_conti_ahead_outbit_to_stop(ushort CardNo, ushort Crd, ushort bitno, ushort on_off, double ahead_value, ushort ahead_mode, double ReverseTime)
        {
            return Ahead(CardNo, Crd, ahead_value, ahead_mode, card => ListOutput(card, false, bitno, on_off, ReverseTime));
        }

        public static short dmc_conti_ahead_pwm_to_stop(ushort CardNo, ushort Crd, ushort pwmno, ushort on_off, double ahead_value, ushort ahead_mode, double ReverseTime)
        {
            return Ahead(CardNo, Crd, ahead_value, ahead_mode, card => ListOutput(card, true, pwmno, on_off, ReverseTime));
        }

        private static short Ahead(ushort cardNo, ushort crd, double value, ushort mode, Action<Card> act)
        {
            return Queue(cardNo, crd, 0, null, card =>
            {
                Crd c = card.Crd(crd);
                c.Ahead.Add(new Segment { Act = act, Before = DelaySeconds(card, crd, value, mode) });
            });
        }

        /// <summary>
        /// Sets compare output cmp_no when map_axis passes abs_pos (units) during the list.
        /// </summary>
        public static short dmc_conti_accurate_outbit_unit(ushort CardNo, ushort Crd, ushort cmp_no, ushort on_off, ushort map_axis, double abs_pos, ushort pos_source, double ReverseTime)
        {
            return Queue(CardNo, Crd, 0, null, card =>
            {
                if (card.Axis(map_axis) == null) return;
                card.Triggers.Add(new Trigger
                {
                    Axis = map_axis,
                    Pos = abs_pos * Equiv(card, map_axis),
                    Act = () =>
                    {
                        SetCmpPin(card, cmp_no, on_off);
                        if (ReverseTime > 0) Later(card, Now + ReverseTime, -1, () => SetCmpPin(card, cmp_no, (ushort)(on_off != 0 ? 0 : 1)));
                    }
                });
            });
        }

        /// <summary>
        /// Drops pending timed output changes of the bits in IoMask.
        /// </summary>
        public static short dmc_conti_clear_io_action(ushort CardNo, ushort Crd, uint IoMask)
        {
            return OnList(CardNo, Crd, false, (card, c) =>
            {
                card.Pending.RemoveAll(p => p.Bit >= 0 && p.Bit < 32 && (IoMask & (1u << p.Bit)) != 0);
                return OK;
            });
        }

        public static short dmc_conti_set_da_enable(ushort CardNo, ushort crd, ushort channel, ushort peable, int mark)
        {
            return Queue(CardNo, crd, mark, null, card => card.Params["dmc_conti_set_da_enable#" + Key(channel)] = new object[] { peable });
        }

        public static short dmc_conti_set_pwm_output(ushort CardNo, ushort Crd, ushort pwm_no, double fDuty, double fFre)
        {
            return Queue(CardNo, Crd, 0, null, card => card.Params["dmc_get_pwm_output#" + Key(pwm_no)] = new object[] { fDuty, fFre });
        }

        #endregion
    }
}
