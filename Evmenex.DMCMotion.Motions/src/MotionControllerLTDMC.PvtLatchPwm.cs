/*
 * Implements the compare, PVT table, home latch, latch, soft latch, handwheel, PWM, analog and
 * trace operations of the motion controller by turning each request into a call on Client. Most
 * methods convert bools, enums and doubles into the card's ushort or int codes, make one Client
 * call, and map its bool result to Success or Error. Getters reverse the encoding after a
 * successful call. Some methods, mostly readers, first check IsConnected and return NoConnect,
 * while LatchGetLTC and LatchGetAxis compute their answers locally with no card call. The only
 * shared state written here is the trace interval, axis count and source that TraceFileStart sets.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Motions
{
    public partial class MotionControllerLTDMC : MotionControllerBase
    {
        #region comapre

        /// <summary>
        /// Reads the card's high-speed compare mode for comparator cmp and turns the numeric code
        /// into CompareHModes. Codes 0 to 5 map to Disabled, Equal, Less, Greater, Queue and Linear
        /// in that order, so a card code of 3 sets mode to Greater. A code outside 0 to 5 matches
        /// no case, so mode keeps the value the caller passed in while the method still reports
        /// Success.
        /// </summary>
        public override MotionControllerResult CompareHGetMode(int cmp, ref CompareHModes mode)
        {

            // This check runs before any card call, so a disconnected controller returns NoConnect
            // and leaves mode untouched.
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isOk = false;

            ushort m = 0;

            isOk = Client.HcmpGetMode((ushort)cmp, ref m);

            if (isOk)
            {
                switch (m)
                {
                    case 0:
                        mode = CompareHModes.Disabled;
                        break;
                    case 1:
                        mode = CompareHModes.Equal;
                        break;
                    case 2:
                        mode = CompareHModes.Less;
                        break;
                    case 3:
                        mode = CompareHModes.Greater;
                        break;
                    case 4:
                        mode = CompareHModes.Queue;
                        break;
                    case 5:
                        mode = CompareHModes.Linear;
                        break;
                }
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }


        }

        /// <summary>
        /// Writes the comparator's configuration: the axis, position source, output logic and time,
        /// each converted to the card's codes. Cmd becomes 0 and any other source becomes 1, and
        /// logic false becomes 0 while true becomes 1. The time value is passed through unchanged.
        /// There is no IsConnected check here, so the result rests only on the Client call's return
        /// value.
        /// </summary>
        public override MotionControllerResult CompareHSet(int cmp, int axis, PositionSources source, bool logic,
           int time)
        {
            bool isOk = false;

            isOk = Client.HcmpSetConfig((ushort)cmp, (ushort)axis, (ushort)(source == PositionSources.Cmd ? 0 : 1), (ushort)(logic == false ? 0 : 1), time);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Reads back the configuration that CompareHSet writes and reverses its encoding. Source
        /// code 0 gives Cmd and any other code gives Real, and logic is true for any nonzero code.
        /// time is filled directly by the card call, while axis, source and logic are assigned only
        /// when the call succeeds.
        /// </summary>
        public override MotionControllerResult CompareHGet(int cmp, ref int axis, ref PositionSources source, ref bool logic,
            ref int time)
        {
            bool isOk = false;

            ushort a = 0, s = 0, l = 0;

            isOk = Client.HcmpGetConfig((ushort)cmp, ref a, ref s, ref l, ref time);
            if (isOk)
            {
                axis = a;
                if (s == 0)
                {
                    source = PositionSources.Cmd;
                }
                else { source = PositionSources.Real; }

                logic = l == 0 ? false : true;
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Adds one compare point to comparator cmp. The position is cast to int, which truncates
        /// toward zero: 100.9 becomes 100 and -3.7 becomes -3. Any fractional part is therefore
        /// lost before the value reaches the card.
        /// </summary>
        public override MotionControllerResult CompareHAdd(int cmp, double pos)
        {
            bool isOk = false;

            isOk = Client.HcmpAddPoint((ushort)cmp, (int)pos);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Sets the linear compare parameters, a step increment and a point count. The increment is
        /// truncated to int the same way as in CompareHAdd, so an increment of 2.5 is sent as 2.
        /// </summary>
        public override MotionControllerResult CompareHSetLiner(int cmp, double inc, int count)
        {
            bool isOk = false;

            isOk = Client.HcmpSetLiner((ushort)cmp, (int)inc, count);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// The card returns the increment as an int in a local. It is widened to double only after
        /// a successful call, so inc keeps its old value on Error.
        /// </summary>
        public override MotionControllerResult CompareHGetLiner(int cmp, ref double inc, ref int count)
        {
            bool isOk = false;
            int i = 0;

            isOk = Client.HcmpGetLiner((ushort)cmp, ref i, ref count);
            if (isOk)
            {
                inc = i;
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Reads the comparator's progress: the remaining points, the current compare position and
        /// the points already run. remaincount and runnedcount are filled straight by the card
        /// call. The position arrives as an int in a local and is copied into currentpos only on
        /// success.
        /// </summary>
        public override MotionControllerResult CompareHGetState(int cmp, ref int remaincount, ref double currentpos,
            ref int runnedcount)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isOk = false;
            int pos = 0;
            isOk = Client.HcmpGetCurrentState((ushort)cmp, ref remaincount, ref pos, ref runnedcount);
            if (isOk)
            {
                currentpos = pos;
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Clears comparator cmp's points. No connection check is made before the card call.
        /// </summary>
        public override MotionControllerResult CompareHClear(int cmp)
        {
            bool isOk = false;

            isOk = Client.HcmpClearPoints((ushort)cmp);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Reads the compare output pin level. Any nonzero card value reads as true, so 0 gives
        /// false and either 1 or -1 gives true.
        /// </summary>
        public override MotionControllerResult CompareHReadPin(int cmp, ref bool status)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isOk = false;
            short value = 0;
            isOk = Client.ReadCmpPin((ushort)cmp, ref value);
            if (isOk)
            {
                status = value == 0 ? false : true;
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Drives the compare output pin directly, sending 0 for false and 1 for true.
        /// </summary>
        public override MotionControllerResult CompareHWirtePin(int cmp, bool status)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isOk = false;
            isOk = Client.WriteCmpPin((ushort)cmp, (ushort)(status == false ? 0 : 1));
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }
        #endregion
        #region pvt

        /// <summary>
        /// Sends a position-time table for one axis. Each position is copied into an int array and
        /// truncated toward zero, so 12.8 becomes 12, while the times are passed as they are. The
        /// point count given to the card is time.Length, and ps is sized from pos, so time and pos
        /// are expected to have the same length.
        /// </summary>
        public override MotionControllerResult PttTable(int axis, double[] time, double[] pos)
        {
            bool isOk = false;
            int[] ps = new int[pos.Length];
            for (int i = 0; i < ps.Length; i++)
            {
                ps[i] = (int)pos[i];
            }

            isOk = Client.PttTable((ushort)axis, (uint)time.Length, time, ps);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Builds the table the same way as PttTable, with an extra percent array passed through
        /// unchanged next to the truncated positions. The count again comes from time.Length.
        /// </summary>
        public override MotionControllerResult PtsTable(int axis, double[] time, double[] pos, double[] percent)
        {
            bool isOk = false;
            int[] ps = new int[pos.Length];
            for (int i = 0; i < ps.Length; i++)
            {
                ps[i] = (int)pos[i];
            }
            isOk = Client.PtsTable((ushort)axis, (uint)time.Length, time, ps, percent);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Position-velocity-time table: the positions are truncated to int as in PttTable, and the
        /// speed array goes to the card untouched. The count comes from time.Length, so pos and
        /// speed are expected to match it.
        /// </summary>
        public override MotionControllerResult PvtTable(int axis, double[] time, double[] pos, double[] speed)
        {
            bool isOk = false;
            int[] ps = new int[pos.Length];
            for (int i = 0; i < ps.Length; i++)
            {
                ps[i] = (int)pos[i];
            }
            isOk = Client.PvtTable((ushort)axis, (uint)time.Length, time, ps, speed);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Works like PvtTable, but a single start speed and end speed are given for the whole
        /// table instead of a speed for each point.
        /// </summary>
        public override MotionControllerResult PvtsTable(int axis, double[] time, double[] pos, double startspeed, double endspeed)
        {
            bool isOk = false;
            int[] ps = new int[pos.Length];
            for (int i = 0; i < ps.Length; i++)
            {
                ps[i] = (int)pos[i];
            }
            isOk = Client.PvtsTable((ushort)axis, (uint)time.Length, time, ps, startspeed, endspeed);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Copies the axis numbers into a ushort array and sends them with the count taken from
        /// axis.Length, so {0, 2} is sent as count 2 with the array {0, 2}. This is the only PVT
        /// method here that takes several axes; each table method addresses a single axis.
        /// </summary>
        public override MotionControllerResult PvtMove(int[] axis)
        {
            bool isOk = false;
            ushort[] ax = new ushort[axis.Length];
            for (int i = 0; i < ax.Length; i++)
            {
                ax[i] = (ushort)axis[i];
            }
            isOk = Client.PvtMove((ushort)axis.Length, ax);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        #endregion
        #region home latch

        /// <summary>
        /// Configures home latching for an axis. enabled and logic become 1 for true and 0 for
        /// false, and source becomes 0 for Cmd and 1 for anything else.
        /// </summary>
        public override MotionControllerResult HomeLatchSetMode(int axis, bool enabled, bool logic, PositionSources source)
        {
            bool isOk = false;
            isOk = Client.SetHomelatchMode((ushort)axis, (ushort)(enabled == false ? 0 : 1),
                (ushort)(logic == false ? 0 : 1),(ushort)(source == PositionSources.Cmd?0:1));
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else { return MotionControllerResult.Error; }
        }

        /// <summary>
        /// Reverses the HomeLatchSetMode encoding. Any nonzero enabled or logic code gives true,
        /// and source code 0 gives Cmd while any other code gives Real. The outputs are assigned
        /// only when the card call succeeds.
        /// </summary>
        public override MotionControllerResult HomeLatchGetMode(int axis, ref bool enabled, ref bool logic, ref PositionSources source)
        {
            bool isOk = false;
            ushort en = 0;
            ushort lo = 0;
            ushort so = 0;
            isOk = Client.GetHomelatchMode((ushort)axis, ref en, ref lo, ref so);
            if (isOk)
            {
                enabled = (en == 0 ? false : true);
                logic = (lo == 0 ? false : true);
                source = so == 0 ? PositionSources.Cmd : PositionSources.Real;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Clears the axis's home latch flag. There is no connection check before the call.
        /// </summary>
        public override MotionControllerResult HomeLatchResetFlag(int axis)
        {
            bool isOk = false;
            isOk = Client.ResetHomelatchFlag((ushort)axis);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Reports whether the home latch flag is set. Any nonzero state from the card counts as
        /// latched.
        /// </summary>
        public override MotionControllerResult HomeLatchGetFlag(int axis, ref bool latch)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool isOk = false;
            short state = 0;
            isOk = Client.GetHomelatchFlag((ushort)axis, ref state);
            if (isOk)
            {
                latch = state == 0 ? false : true;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The latched position comes back as an int and is widened to double, so the value is
        /// always a whole number.
        /// </summary>
        public override MotionControllerResult HomeLatchGetValue(int axis, ref double value)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool isOk = false;
            int i = 0;
            isOk = Client.GetHomelatchValue((ushort)axis, ref i);
            if (isOk)
            {
                value = i;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        #endregion
        #region latch
        /// <summary>
        /// This is computed locally with no card call, so it succeeds even while disconnected. The
        /// latch number is axis / 4: axis 5 gives 1 and axis 8 gives 2. A negative axis yields zero
        /// or a negative number, because C# / truncates toward zero.
        /// </summary>
        public override MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            int l = (axis / 4);
            ltc = l;
            return MotionControllerResult.Success;
        }

        /// <summary>
        /// Returns the four axis numbers that belong to latch ltc, with no card call, which
        /// reverses the axis / 4 mapping in LatchGetLTC. The loop runs i from ltc * 4 up to but not
        /// including (ltc + 1) * 4 and stores each i at index i - ltc * 4, so ltc 2 gives {8, 9,
        /// 10, 11}. A new array always replaces whatever axises referred to before.
        /// </summary>
        public override MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            axises = new int[4];
            for (int i = ltc * 4; i < (ltc + 1) * 4; i++)
            {
                axises[i - ltc * 4] = i;
            }
            return MotionControllerResult.Success;
        }

        /// <summary>
        /// Sets only the trigger logic of the axis's latch input. The two further card parameters
        /// are always sent as 0.
        /// </summary>
        public override MotionControllerResult LatchSetLTCMode(int axis, bool logic)
        {
            bool isOk = false;
            isOk = Client.SetLtcMode((ushort)axis, (ushort)(logic == false ? 0 : 1), 0, 0);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Only the logic code is returned to the caller. The other two values the card call fills,
        /// held in f and d, are discarded.
        /// </summary>
        public override MotionControllerResult LatchGetLTCMode(int axis, ref bool logic)
        {
            bool isOk = false;
            ushort l = 0;
            ushort f = 0;
            double d = 0;
            isOk = Client.GetLtcMode((ushort)axis, ref l, ref f, ref d);
            if (isOk)
            {
                logic = l == 0 ? false : true;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The mode is converted by LatchModeToInt, and the source becomes 0 for Cmd and 1
        /// otherwise. The final card parameter is fixed at 0.
        /// </summary>
        public override MotionControllerResult LatchSetMode(int axis, LatchModes mode, PositionSources source)
        {
            bool isOk = false;
            ushort m = (ushort)LatchModeToInt(mode);

            isOk = Client.SetLatchMode((ushort)axis, m, (ushort)(source == PositionSources.Cmd ? 0 : 1), 0);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }


        /// <summary>
        /// Decodes the card's mode through LatchModeFromInt, and decodes the source as Cmd for code
        /// 0 and Real for anything else. The third value, held in f, is read but not used.
        /// </summary>
        public override MotionControllerResult LatchGetMode(int axis, ref LatchModes mode, ref PositionSources source)
        {
            bool isOk = false;
            ushort m = 0;
            ushort s = 0;
            ushort f = 0;
            isOk = Client.GetLatchMode((ushort)axis, ref m, ref s, ref f);
            if (isOk)
            {
                mode = LatchModeFromInt(m);
                source = s == 0 ? PositionSources.Cmd : PositionSources.Real;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Passes the stop time through unchanged. This method does no conversion and no range
        /// check.
        /// </summary>
        public override MotionControllerResult LatchSetStopTime(int axis, int time)
        {
            bool isOk = false;
            isOk = Client.SetLatchStopTime((ushort)axis, time);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// time is filled directly by the card call, and this method only translates the bool
        /// result.
        /// </summary>
        public override MotionControllerResult LatchGetStopTime(int axis, ref int time)
        {
            bool isOk = false;
            isOk = Client.GetLatchStopTime((ushort)axis, ref time);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Configures the latch output. enabled becomes 1 or 0, and io is cast to ushort.
        /// </summary>
        public override MotionControllerResult LatchSetOutMode(int axis, bool enabled, int io)
        {
            bool isOk = false;
            isOk = Client.SetLtcOutMode((ushort)axis, (ushort)(enabled == false ? 0 : 1), (ushort)io);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The card call returns the enable code first and the io number second. So l maps to
        /// enabled and i maps to io, even though the locals are declared in the opposite order.
        /// </summary>
        public override MotionControllerResult LatchGetOutMode(int axis, ref bool enabled, ref int io)
        {
            bool isOk = false;
            ushort i = 0;
            ushort l = 0;
            isOk = Client.GetLtcOutMode((ushort)axis, ref l, ref i);
            if (isOk)
            {
                enabled = l == 0 ? false : true;
                io = i;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Clears the axis's latch flag. Unlike LatchGetFlag, it does not check the connection
        /// first.
        /// </summary>
        public override MotionControllerResult LatchResetFlag(int axis)
        {
            bool isOk = false;
            isOk = Client.ResetLatchFlag((ushort)axis);
            if (isOk)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Returns the raw short flag widened to int rather than a bool, so callers see whatever
        /// value the card reports.
        /// </summary>
        public override MotionControllerResult LatchGetFlag(int axis, ref int flag)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool isOk = false;
            short value = 0;
            isOk = Client.GetLatchFlag((ushort)axis, ref value);
            if (isOk)
            {
                flag = value;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Reads the latched position as an int and widens it to double after a successful call.
        /// </summary>
        public override MotionControllerResult LatchGetValue(int axis, ref double value)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isOk = false;
            int i = 0;
            isOk = Client.GetLatchValue((ushort)axis, ref i);
            if (isOk)
            {
                value = i;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Reports a latch count for the axis. The value is read through the card's extended flag
        /// call and widened from short to int.
        /// </summary>
        public override MotionControllerResult LatchGetNum(int axis, ref int latchnum)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool isOk = false;
            short value = 0;
            isOk = Client.GetLatchFlagExtern((ushort)axis, ref value);
            if (isOk)
            {
                latchnum = value;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Reads one latched value selected by index. The index is cast to ushort, and the int
        /// result is widened to double only on success.
        /// </summary>
        public override MotionControllerResult LatchGetValue(int axis, int index, ref double value)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool isOk = false;
            int i = 0;
            isOk = Client.GetLatchValueExtern((ushort)axis, (ushort)index, ref i);
            if (isOk)
            {
                value = i;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        #endregion

        #region gantry latch
        /// <summary>
        /// Configures a latch unit, addressed by ltc rather than by axis, with a mode, an edge
        /// logic and a filter. Single maps to 0 and Continuous to 1, while Down, Up and Both map to
        /// 0, 1 and 2, so Continuous with Both sends m = 1 and l = 2. Any other enum value matches
        /// no case and is sent as 0. ltc is passed as an int without a ushort cast, and filter goes
        /// through unchanged.
        /// </summary>
        public override MotionControllerResult LatchSetLTCMode(int ltc, LatchModes mode, LatchLogics logic, double filter)
        {
            int m = 0;
            switch(mode)
            {
                case LatchModes.Single:
                    m = 0;
                    break;
                case LatchModes.Continuous:
                    m = 1;
                    break;
            }

            int l = 0;

            switch(logic)
            {
                case LatchLogics.Down:
                    l = 0;
                    break;
                case LatchLogics.Up:
                    l = 1;
                    break;
                case LatchLogics.Both:
                    l = 2;
                    break;
            }

            bool isok =  Client.LatchSetMode(ltc, m, l, filter);
            if(isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Reverses the LatchSetLTCMode encoding: mode codes 0 and 1 give Single and Continuous,
        /// and logic codes 0, 1 and 2 give Down, Up and Both. A code outside those ranges leaves
        /// the caller's value as it was, while the method still returns Success. filter is written
        /// directly by the card call.
        /// </summary>
        public override MotionControllerResult LatchGetLTCMode(int ltc, ref LatchModes mode, ref LatchLogics logic, ref double filter)
        {
            int m = 0; 
            int l = 0;
            bool isok = Client.LatchGetMode(ltc, ref m, ref l,ref filter);
            if(isok)
            {
                switch(m)
                {
                    case 0:
                        mode = LatchModes.Single;
                        break;
                    case 1:
                        mode = LatchModes.Continuous;
                        break;
                }

                switch(l)
                {
                    case 0:
                        logic = LatchLogics.Down;
                        break;
                    case 1:
                        logic = LatchLogics.Up;
                        break;
                    case 2:
                        logic = LatchLogics.Both;
                        break;
                }
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Chooses which axis feeds latch ltc and which position source is captured. The source is
        /// converted by PositionSourceToInt rather than by the inline 0/1 test that the per-axis
        /// methods use.
        /// </summary>
        public override MotionControllerResult LatchSetSource(int ltc, int axis, PositionSources source)
        {
            bool isok = Client.LatchSetSource(ltc,  axis,  PositionSourceToInt(source));
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Decodes the source code with PositionSourceFromInt, only after a successful call.
        /// </summary>
        public override MotionControllerResult LatchGetSource(int ltc, int axis, ref PositionSources source)
        {
            int s = 0;
            bool isok = Client.LatchGetSource(ltc,axis,ref s);
            if (isok)
            {
                source = PositionSourceFromInt(s);
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Resets latch unit ltc. There is no connection check first.
        /// </summary>
        public override MotionControllerResult LatchReset(int ltc)
        {
            bool isok = Client.LatchReset(ltc);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// num is filled by the card call for the given latch unit and axis. This method adds only
        /// the connection check and the result translation.
        /// </summary>
        public override MotionControllerResult LatchGetAxisValueNum(int ltc, int axis, ref int num)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isok = Client.LatchGetNumber(ltc,axis,ref num);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Unlike the per-axis LatchGetValue, the card call writes a double straight into value, so
        /// no int-to-double widening is done here.
        /// </summary>
        public override MotionControllerResult LatchGetAxisValue(int ltc, int axis, ref double value)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isok = Client.LatchGetValue(ltc,axis,ref value);

            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

      
        #endregion

        #region gantry softlatch
        /// <summary>
        /// Soft-latch counterpart of LatchSetLTCMode, with two extra inputs: an enable flag passed
        /// as a bool and the input number ioin. Mode and logic use the same codes (Single 0,
        /// Continuous 1, Down 0, Up 1, Both 2), and unmatched values fall back to 0.
        /// </summary>
        public override MotionControllerResult SoftLatchSetLTCMode(int ltc, bool enable, LatchModes mode, int ioin, LatchLogics logic, double filter)
        {
            int m = 0;
            switch(mode)
            {
                case LatchModes.Single:
                    m = 0;
                    break;
                case LatchModes.Continuous:
                    m = 1;
                    break;
            }

            int l = 0;

            switch(logic)
            {
                case LatchLogics.Down:
                    l = 0;
                    break;
                case LatchLogics.Up:
                    l = 1;
                    break;
                case LatchLogics.Both:
                    l = 2;
                    break;
            }

            bool isok =  Client.SoftLatchSetMode(ltc, enable, m, ioin,l, filter);
            if(isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// enable, ioin and filter are written directly by the card call. Only the mode and logic
        /// codes are decoded, using the same tables as LatchGetLTCMode, and unknown codes leave
        /// those two outputs unchanged.
        /// </summary>
        public override MotionControllerResult SoftLatchGetLTCMode(int ltc, ref bool enable,ref LatchModes mode, ref int ioin, ref LatchLogics logic, ref double filter)
        {
            int m = 0; 
            int l = 0;
            bool isok = Client.SoftLatchGetMode(ltc,ref enable, ref m,ref ioin,ref l,ref filter);
            if(isok)
            {
                switch(m)
                {
                    case 0:
                        mode = LatchModes.Single;
                        break;
                    case 1:
                        mode = LatchModes.Continuous;
                        break;
                }

                switch(l)
                {
                    case 0:
                        logic = LatchLogics.Down;
                        break;
                    case 1:
                        logic = LatchLogics.Up;
                        break;
                    case 2:
                        logic = LatchLogics.Both;
                        break;
                }
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Works like LatchSetSource but for soft latch unit ltc, with the source converted by
        /// PositionSourceToInt.
        /// </summary>
        public override MotionControllerResult SoftLatchSetSource(int ltc, int axis, PositionSources source)
        {
            bool isok = Client.SoftLatchSetSource(ltc,  axis,  PositionSourceToInt(source));
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Decodes the returned source code with PositionSourceFromInt after a successful call.
        /// </summary>
        public override MotionControllerResult SoftLatchGetSource(int ltc, int axis, ref PositionSources source)
        {
            int s = 0;
            bool isok = Client.SoftLatchGetSource(ltc,axis,ref s);
            if (isok)
            {
                source = PositionSourceFromInt(s);
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Resets soft latch unit ltc, with no prior connection check.
        /// </summary>
        public override MotionControllerResult SoftLatchReset(int ltc)
        {
            bool isok = Client.SoftLatchReset(ltc);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Gets the count of soft-latched values for one axis, which the card call writes directly
        /// into num.
        /// </summary>
        public override MotionControllerResult SoftLatchGetAxisValueNum(int ltc, int axis, ref int num)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isok = Client.SoftLatchGetNumber(ltc,axis,ref num);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The soft-latched value arrives as a double that the card call writes straight into
        /// value.
        /// </summary>
        public override MotionControllerResult SoftLatchGetAxisValue(int ltc, int axis, ref double value)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isok = Client.SoftLatchGetValue(ltc,axis,ref value);

            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        #endregion

        #region handwheel
        /// <summary>
        /// High is sent as 0 and Low as 1. Any other enum value matches neither case and is sent as
        /// 0.
        /// </summary>
        public override MotionControllerResult HandwheelSetChannel(HandwheelChannelTypes type)
        {
            bool isok = false;
            ushort t = 0;
            switch(type)
            {
                case HandwheelChannelTypes.High:
                    t = 0;
                    break;
                case HandwheelChannelTypes.Low:
                    t = 1;
                    break;
            }
            isok = Client.SetHandwheelChannel(t);
            if(isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        public override MotionControllerResult HandwheelGetChannel(ref HandwheelChannelTypes type)
        {  
            if(!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isok = false;
            
            ushort t = 0;
            isok = Client.GetHandwheelChannel(ref t);
            if(isok)
            {
                // This is a numeric enum cast, not a name lookup: card code 0 becomes the member
                // whose value is 1, and any nonzero code becomes the member whose value is 0. The
                // outcome therefore depends on how HandwheelChannelTypes is numbered, not on the
                // High and Low names that HandwheelSetChannel switches on.
                type = (HandwheelChannelTypes)(t!=0?0:1);
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Sets the handwheel mode and multiplier for one axis. The mode goes through
        /// HandwheelModeToInt, and the last card parameter is fixed at 0.
        /// </summary>
        public override MotionControllerResult HandwheelSetMode(int axis, HandwheelModes mode, int multi)
        {
            bool isok = false;
            ushort m = (ushort)HandwheelModeToInt(mode);
            isok = Client.SetHandwheelInmode((ushort)axis, m, multi, 0);
            if(isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// multi is filled directly by the card call, and the extra double returned in f is
        /// ignored. The mode is decoded with HandwheelModeFromInt only on success.
        /// </summary>
        public override MotionControllerResult HandwheelGetMode(int axis, ref HandwheelModes mode, ref int multi)
        {
            if(!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool isok = false;
            ushort m = 0;
            double f = 0.0;
            isok = Client.GetHandwheelInmode((ushort)axis,ref m, ref multi, ref f);
            if(isok)
            {
                mode = HandwheelModeFromInt(m);
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Multi-axis form. The axis numbers are copied into a ushort array and sent with count
        /// axis.Length, while multi is passed as it is, so it is expected to hold at least one
        /// multiplier per axis. For axes {0, 1} and multipliers {10, 100}, count 2 is sent with
        /// those two arrays.
        /// </summary>
        public override MotionControllerResult HandwheelSetMode(HandwheelModes mode, int[] axis, int[] multi)
        {
            bool isok = false;
            ushort m = (ushort)HandwheelModeToInt(mode);
            ushort[] aa = new ushort[axis.Length];
            for(int i=0;i<axis.Length;i++)
            {
                aa[i] = (ushort)axis[i];
            }
            isok = Client.SetHandwheelInmodeExtern(m, (ushort)aa.Length, aa, multi);
            if(isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        public override MotionControllerResult HandwheelGetMode(ref HandwheelModes mode, ref int[] axis, ref int[] multi)
        {
            if(!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            
            bool isok = false;
            ushort m = 0;
            // num starts as the buffer size, 16, and is passed by ref so the card call can replace
            // it with the count it filled. n and mul are allocated with that starting size.
            ushort num = 16;
            ushort[] n = new ushort[num];
            int[] mul = new int[num];
            isok = Client.GetHandwheelInmodeExtern(ref m,ref  num, n, mul);
            if(isok)
            {
                // The output arrays are sized from the returned num, so a card report of 3 axes
                // yields 3-element axis and multi arrays rather than 16-element ones. Only the
                // first num entries of the buffers are copied.
                axis = new int[num];
                multi = new int[num];
                for (int i = 0; i < num; i++)
                {
                    axis[i] = n[i];
                    multi[i] = mul[i];
                }
                mode = HandwheelModeFromInt(m);
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Starts handwheel motion on one axis. The connection is not checked first.
        /// </summary>
        public override MotionControllerResult HandwheelMove(int axis)
        {
            bool isok = false;
            isok = Client.HandwheelMove((ushort)axis);
            if(isok)
            {
                return MotionControllerResult.Success;
            }
            else 
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Encoder access goes through SetEncoderPositionEx with ch as its first argument, and that
        /// method's result is returned unchanged.
        /// </summary>
        public override MotionControllerResult HandwheelSetEncoder(int ch, int pos)
        {
            return SetEncoderPositionEx(ch, pos);
        }

        /// <summary>
        /// Likewise returns GetEncoderPositionEx's result unchanged, with pos filled by that
        /// method.
        /// </summary>
        public override MotionControllerResult HandwheelGetEncoder(int ch, ref int pos)
        {
            return GetEncoderPositionEx(ch,ref pos);
        }
        #endregion

        #region pwm
        /// <summary>
        /// Turns PWM output on or off, sending 1 for true and 0 for false.
        /// </summary>
        public override MotionControllerResult PWMSetEnable(bool enanble)
        {
            bool isok = false;
            isok = Client.SetPwmEnable((ushort)(enanble == false ? 0 : 1));
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Any nonzero enable code from the card reads as true.
        /// </summary>
        public override MotionControllerResult PWMGetEnable(ref bool enable)
        {
            if (!IsConnected) { return MotionControllerResult.NoConnect; }

            bool isok = false;
            ushort c = 0;
            isok = Client.GetPwmEnable(ref c);
            if (isok)
            {
                enable = c == 0 ? false : true;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The channel is cast to ushort, and duty and frequency are passed unchanged, with no
        /// range check in this method.
        /// </summary>
        public override MotionControllerResult PWMSetOutput(int channel, double duty, double freq)
        {
            bool isok = false;
            isok = Client.SetPwmOutput((ushort)channel, duty, freq);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// duty and freq are written directly by the card call. On NoConnect they keep the caller's
        /// values.
        /// </summary>
        public override MotionControllerResult PWMGetOutput(int channel, ref double duty, ref double freq)
        {
            if (!IsConnected) { return MotionControllerResult.NoConnect; }

            bool isok = false;
            isok = Client.GetPwmOutput((ushort)channel, ref duty, ref freq);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        #endregion

        #region da

        /// <summary>
        /// Enables or disables analog output, sending 1 for true and 0 for false.
        /// </summary>
        public override MotionControllerResult DASetEnable(bool enable)
        {
            bool isok = false;
            isok = Client.SetDaEnable((ushort)(enable == false ? 0 : 1));
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Any nonzero code from the card reads as enabled.
        /// </summary>
        public override MotionControllerResult DAGetEnable(ref bool enable)
        {
            if (!IsConnected) { return MotionControllerResult.NoConnect; }

            bool isok = false;
            ushort f = 0;
            isok = Client.GetDaEnable(ref f);
            if (isok)
            {
                enable = f == 0 ? false : true;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The channel is cast to ushort, and the output voltage is passed unchanged.
        /// </summary>
        public override MotionControllerResult DASetOutput(int channel, double vout)
        {
            bool isok = false;
            isok = Client.SetDaOutput((ushort)channel, vout);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// vout is written directly by the card call, and on NoConnect it keeps the caller's value.
        /// </summary>
        public override MotionControllerResult DAGetOutput(int channel, ref double vout)
        {
            if (!IsConnected) { return MotionControllerResult.NoConnect; }

            bool isok = false;
            isok = Client.GetDaOutput((ushort)channel, ref vout);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Reads analog input channel into vout, which the card call writes directly. On NoConnect
        /// it keeps the caller's value.
        /// </summary>
        public override MotionControllerResult ADGetInput(int channel, ref double vout)
        {
            if (!IsConnected) { return MotionControllerResult.NoConnect; }

            bool isok = false;
            isok = Client.GetADInput((ushort)channel, ref vout);
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        #endregion

        #region tracefile
        /// <summary>
        /// Starts trace recording for the given axes. It first requires a connection, then
        /// TraceFeature.Enabled, and returns NoSupport without touching the card if tracing is off.
        /// When EtherCATFeature is enabled it refreshes _TraceIntervalus from the cycle time; if
        /// that read fails, the previous interval stays. The axis count and source are stored only
        /// after the card accepts the start.
        /// </summary>
        public override MotionControllerResult TraceFileStart(List<int> axises, TraceFileSources source)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;

            bool isok = false;
            if (!TraceFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }

            if (EtherCATFeature.Enabled)
            {
                int val = 0;
                MotionControllerResult res = EtherCATGetCycleTime(ref val);
                if (res == MotionControllerResult.Success)
                {
                    _TraceIntervalus = val;
                }
            }

            // Builds the channel list: Cmd adds the axis number, Enc adds the axis number with bit
            // 0x8000 set, and Both adds both, axis by axis. For axes {0, 3} with Both the list is
            // {0, 32768, 3, 32771}. A source outside these three adds nothing, so an empty array
            // is sent. A null axises list throws at the Count access.
            List<int> ax = new List<int>();
            for (int i = 0; i < axises.Count; i++)
            {
                if (source == TraceFileSources.Cmd)
                {
                    ax.Add(axises[i]);
                }
                else if (source == TraceFileSources.Enc)
                {
                    ax.Add(axises[i] | 0x8000);
                }
                else if (source == TraceFileSources.Both)
                {
                    ax.Add(axises[i]);
                    ax.Add(axises[i] | 0x8000);
                }
            }

            isok = Client.TraceStart(ax.ToArray());
            if (isok)
            {
                // Stores the number of axes, not the number of channels, so Both with two axes
                // records 2 even though four channels were sent.
                _TraceFileAxisNum = axises.Count;
                _TraceFileSource = source;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Stops tracing with the same connection and feature checks as TraceFileStart. It leaves
        /// the stored axis count, source and interval as they were.
        /// </summary>
        public override MotionControllerResult TraceFileStop()
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;

            bool isok = false;
            if (!TraceFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }
            isok = Client.TraceStop();
            if (isok)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        #endregion

    }
}
