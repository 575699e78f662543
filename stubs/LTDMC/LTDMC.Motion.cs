// Stand-in for the LTDMC motion-card driver: simulated motion. Every move is a path that the axes
// follow in real time; positions and speeds are worked out from the time elapsed since it began,
// with a trapezoid speed profile (the profile's top speed, acceleration and deceleration times).
using System;
using System.Collections.Generic;

namespace DMC
{
    public static partial class LTDMC
    {
        // Run modes as the card reports them.
        private const ushort RunIdle = 0, RunPmove = 1, RunVmove = 2, RunHome = 3, RunHandwheel = 4, RunPt = 5, RunPvt = 6, RunLine = 9, RunConti = 10;
        // Stop reasons kept per axis: 0 ran to the end, 1 stopped by command, 2 emergency stop.
        private const int StopByCommand = 1, StopByEmergency = 2;
        private const int ListCapacity = 5000;

        private sealed class Axis
        {
            public double Pos;
            public double EncOffset;
            public Path Path;
            public int Index;
            public double Target;
            public int StopReason;
            public ushort HomeResult;
            public double Prev;
            public Dictionary<string, object> Pvt;
        }

        /// <summary>
        /// A move of one or more axes: Shape gives the positions (pulses) after a distance d along
        /// the path (in the move's own units); the profile turns elapsed time into distance.
        /// </summary>
        private sealed class Path
        {
            public ushort[] Axes;
            public Func<double, double[]> Shape;
            public double Length;
            public double Vel;
            public double Tacc;
            public double Tdec;
            public double Cruise;
            public double T0;
            public ushort RunMode;
            public double Target = double.NaN;
            public int Dir;
            public Action OnDone;
            public double Frozen = double.NaN;

            public double Duration
            {
                get { return double.IsInfinity(Length) ? double.PositiveInfinity : Tacc + Cruise + Tdec; }
            }

            public double End
            {
                get { return double.IsNaN(Frozen) ? T0 + Duration : double.PositiveInfinity; }
            }

            /// <summary>
            /// Distance covered at time t; a paused path stays where it was when it was paused.
            /// </summary>
            public double Distance(double t)
            {
                if (!double.IsNaN(Frozen)) t = Frozen;
                t -= T0;
                if (t <= 0) return 0;
                if (t < Tacc) return 0.5 * Vel / Tacc * t * t;
                double d = Vel * Tacc / 2;
                if (double.IsInfinity(Length) || t < Tacc + Cruise) return d + Vel * (t - Tacc);
                double left = Duration - t;
                if (left > 0) return Length - 0.5 * Vel / Tdec * left * left;
                return Length;
            }

            public double[] At(double t)
            {
                return Shape(Distance(t));
            }
        }

        /// <summary>
        /// A coordinate system: its last interpolation move and its continuous list.
        /// </summary>
        private sealed class Crd
        {
            public Path Move;
            public ushort[] ListAxes = new ushort[0];
            public Queue<Segment> Queue = new Queue<Segment>();
            public Path Current;
            public int State = 4;
            public bool Closed = true;
            public double Clock;
            public int Mark;
            public double Ratio = 1.0;
            public List<Segment> Ahead = new List<Segment>();
        }

        /// <summary>
        /// One item of a continuous list: a move built when it starts (from where the axes are
        /// then), or an action done when it is reached.
        /// </summary>
        private sealed class Segment
        {
            public int Mark;
            public Func<Card, Crd, Path> Build;
            public Action<Card> Act;
            public double Before;
        }

        private static Path Plan(ushort[] axes, Func<double, double[]> shape, double length, double vel, double tacc, double tdec, ushort runMode)
        {
            var path = new Path { Axes = axes, Shape = shape, Length = length, RunMode = runMode };
            vel = Math.Abs(vel);
            if (vel <= 0) vel = 1;
            tacc = Math.Max(0, tacc);
            tdec = Math.Max(0, tdec);
            if (!double.IsInfinity(length))
            {
                double ramp = vel * (tacc + tdec) / 2;
                if (length < ramp)
                {
                    double k = Math.Sqrt(length / ramp);
                    vel *= k;
                    tacc *= k;
                    tdec *= k;
                    ramp = length;
                }
                // A move of length 0 has no ramp and no cruise: it ends as it starts.
                path.Cruise = length > ramp ? (length - ramp) / vel : 0;
            }
            path.Vel = vel;
            path.Tacc = tacc;
            path.Tdec = tdec;
            path.T0 = Now;
            return path;
        }

        private static double PosOf(Card card, int axis, double now)
        {
            Axis a = card.Axes[axis];
            return a.Path != null ? a.Path.At(now)[a.Index] : a.Pos;
        }

        private static double SpeedOf(Card card, int axis, double now)
        {
            Axis a = card.Axes[axis];
            if (a.Path == null) return 0;
            const double dt = 0.001;
            double t = Math.Max(now, a.Path.T0 + dt);
            return (a.Path.At(t)[a.Index] - a.Path.At(t - dt)[a.Index]) / dt;
        }

        /// <summary>
        /// Brings the card up to now: finishes paths whose time is over, moves lists on, and
        /// counts what the axes passed (latches, compare points).
        /// </summary>
        private static void Update(Card card)
        {
            double now = Now;
            TraceFill(card, now);
            foreach (Crd crd in card.Crds.Values)
            {
                AdvanceList(card, crd, now);
            }
            foreach (Axis a in card.Axes)
            {
                if (a.Path != null && a.Path.End <= now)
                {
                    FinishPath(card, a.Path, a.Path.End);
                }
            }
            Sense(card, now);
        }

        private static void FinishPath(Card card, Path path, double at)
        {
            // A path run to its end stands on its end point, not a rounding short of it.
            double[] final = at >= path.End ? path.Shape(path.Length) : path.At(at);
            for (int j = 0; j < path.Axes.Length; j++)
            {
                Axis a = card.Axes[path.Axes[j]];
                if (a.Path == path)
                {
                    a.Pos = final[j];
                    a.Path = null;
                }
            }
            if (path.OnDone != null && at >= path.End)
            {
                path.OnDone();
            }
        }

        /// <summary>
        /// Ends the path of an axis where it is now (a stop), for all axes of that path.
        /// </summary>
        private static void Halt(Card card, Axis a, int reason)
        {
            if (a.Path == null) return;
            Path path = a.Path;
            double now = Now;
            foreach (ushort i in path.Axes)
            {
                card.Axes[i].StopReason = reason;
            }
            FinishPath(card, path, Math.Min(now, path.End));
        }

        private static void Start(Card card, Path path)
        {
            for (int j = 0; j < path.Axes.Length; j++)
            {
                Axis a = card.Axes[path.Axes[j]];
                if (a.Path != null && a.Path != path)
                {
                    FinishPath(card, a.Path, Math.Min(path.T0, a.Path.End));
                }
                a.Path = path;
                a.Index = j;
                a.StopReason = 0;
            }
        }

        private static bool ValidAxes(Card card, ushort[] axes, int count)
        {
            if (axes == null || count <= 0 || axes.Length < count) return false;
            for (int i = 0; i < count; i++)
            {
                if (axes[i] >= card.Axes.Length) return false;
            }
            return true;
        }

        #region shapes

        /// <summary>
        /// Straight line from one point to another (pulses), over the given length in move units.
        /// </summary>
        private static Func<double, double[]> LineShape(double[] from, double[] to, double length)
        {
            return d =>
            {
                double f = length > 0 ? Math.Min(1, d / length) : 1;
                var p = new double[from.Length];
                for (int i = 0; i < p.Length; i++) p[i] = from[i] + (to[i] - from[i]) * f;
                return p;
            };
        }

        private static double Norm(double[] a, double[] b)
        {
            double s = 0;
            for (int i = 0; i < a.Length; i++) s += (b[i] - a[i]) * (b[i] - a[i]);
            return Math.Sqrt(s);
        }

        /// <summary>
        /// Arc in the plane of the first two axes around a centre (move units), further axes moving
        /// linearly (a helix). dir 0 turns clockwise, 1 counter-clockwise; circle adds whole turns;
        /// an arc back to its start is a full circle.
        /// </summary>
        private static Func<double, double[]> ArcShape(double[] from, double[] to, double cx, double cy, int dir, int circle, double[] scale, out double length)
        {
            double r = Math.Sqrt((from[0] - cx) * (from[0] - cx) + (from[1] - cy) * (from[1] - cy));
            double a0 = Math.Atan2(from[1] - cy, from[0] - cx);
            double a1 = Math.Atan2(to[1] - cy, to[0] - cx);
            double sweep = a1 - a0;
            if (dir == 0)
            {
                while (sweep >= 0) sweep -= 2 * Math.PI;
                sweep -= 2 * Math.PI * Math.Max(0, circle);
            }
            else
            {
                while (sweep <= 0) sweep += 2 * Math.PI;
                sweep += 2 * Math.PI * Math.Max(0, circle);
            }
            double helix = 0;
            for (int i = 2; i < from.Length; i++) helix += (to[i] - from[i]) * (to[i] - from[i]);
            double len = Math.Sqrt(r * r * sweep * sweep + helix);
            length = len;
            return d =>
            {
                double f = len > 0 ? Math.Min(1, d / len) : 1;
                var p = new double[from.Length];
                double a = a0 + sweep * f;
                p[0] = (cx + r * Math.Cos(a)) * scale[0];
                p[1] = (cy + r * Math.Sin(a)) * scale[1];
                if (f >= 1)
                {
                    p[0] = to[0] * scale[0];
                    p[1] = to[1] * scale[1];
                }
                for (int i = 2; i < p.Length; i++) p[i] = (from[i] + (to[i] - from[i]) * f) * scale[i];
                return p;
            };
        }

        /// <summary>
        /// Centre of an arc of the given radius from a to b; a negative radius takes the long way.
        /// </summary>
        private static void RadiusCentre(double[] a, double[] b, double radius, int dir, out double cx, out double cy)
        {
            double mx = (a[0] + b[0]) / 2, my = (a[1] + b[1]) / 2;
            double dx = b[0] - a[0], dy = b[1] - a[1];
            double chord = Math.Sqrt(dx * dx + dy * dy);
            double r = Math.Max(Math.Abs(radius), chord / 2);
            double h = chord > 0 ? Math.Sqrt(Math.Max(0, r * r - chord * chord / 4)) / chord : 0;
            // For a short counter-clockwise arc the centre lies left of the chord.
            double side = (dir == 1 ? 1 : -1) * (radius < 0 ? -1 : 1);
            cx = mx - dy * h * side;
            cy = my + dx * h * side;
        }

        private static bool Circumcentre(double[] a, double[] m, double[] b, out double cx, out double cy)
        {
            double d = 2 * (a[0] * (m[1] - b[1]) + m[0] * (b[1] - a[1]) + b[0] * (a[1] - m[1]));
            cx = cy = 0;
            if (Math.Abs(d) < 1e-12) return false;
            double a2 = a[0] * a[0] + a[1] * a[1], m2 = m[0] * m[0] + m[1] * m[1], b2 = b[0] * b[0] + b[1] * b[1];
            cx = (a2 * (m[1] - b[1]) + m2 * (b[1] - a[1]) + b2 * (a[1] - m[1])) / d;
            cy = (a2 * (b[0] - m[0]) + m2 * (a[0] - b[0]) + b2 * (m[0] - a[0])) / d;
            return true;
        }

        #endregion

        #region building moves

        private static double[] Scales(Card card, ushort[] axes, bool unit)
        {
            var s = new double[axes.Length];
            for (int i = 0; i < s.Length; i++) s[i] = unit ? Equiv(card, axes[i]) : 1.0;
            return s;
        }

        /// <summary>
        /// Start point of a move in move units, and the target from the given values.
        /// </summary>
        private static void Ends(Card card, ushort[] axes, double[] values, ushort posiMode, double[] scale, double[] fromPulses, out double[] from, out double[] to)
        {
            from = new double[axes.Length];
            to = new double[axes.Length];
            for (int i = 0; i < axes.Length; i++)
            {
                from[i] = fromPulses[i] / scale[i];
                to[i] = posiMode == 1 ? values[i] : from[i] + values[i];
            }
        }

        private static double[] Here(Card card, ushort[] axes)
        {
            double now = Now;
            var p = new double[axes.Length];
            for (int i = 0; i < axes.Length; i++) p[i] = PosOf(card, axes[i], now);
            return p;
        }

        private static Path VectorPath(Card card, ushort crd, Func<double, double[]> shape, ushort[] axes, double length)
        {
            string key = Key(crd);
            // The list's override applies to the moves the list runs.
            Crd c = card.Crd(crd);
            double ratio = c.State == 0 ? c.Ratio : 1.0;
            return Plan(axes, shape, length,
                Param(card, "dmc_get_vector_profile_multicoor", key, 1, 10000.0) * ratio,
                Param(card, "dmc_get_vector_profile_multicoor", key, 2, 0.1),
                Param(card, "dmc_get_vector_profile_multicoor", key, 3, 0.1), RunLine);
        }

        private static Path LinePath(Card card, ushort crd, ushort[] axes, double[] values, ushort posiMode, bool unit, double[] fromPulses)
        {
            double[] scale = Scales(card, axes, unit), from, to;
            Ends(card, axes, values, posiMode, scale, fromPulses, out from, out to);
            double length = Norm(from, to);
            var fp = new double[axes.Length];
            var tp = new double[axes.Length];
            for (int i = 0; i < axes.Length; i++)
            {
                fp[i] = fromPulses[i];
                tp[i] = to[i] * scale[i];
            }
            return VectorPath(card, crd, LineShape(fp, tp, length), axes, length);
        }

        /// <summary>
        /// Arc from the axes' position to the target. kind: 0 centre given, 1 radius, 2 mid point.
        /// </summary>
        private static Path ArcPath(Card card, ushort crd, ushort[] axes, double[] target, double[] centre, double radius, double[] mid, int kind, ushort dir, int circle, ushort posiMode, bool unit, double[] fromPulses)
        {
            if (axes.Length < 2) return null;
            double[] scale = Scales(card, axes, unit), from, to;
            Ends(card, axes, target, posiMode, scale, fromPulses, out from, out to);
            double cx, cy;
            if (kind == 0)
            {
                cx = posiMode == 1 ? centre[0] : from[0] + centre[0];
                cy = posiMode == 1 ? centre[1] : from[1] + centre[1];
            }
            else if (kind == 1)
            {
                RadiusCentre(from, to, radius, dir, out cx, out cy);
            }
            else
            {
                var m = new[] { posiMode == 1 ? mid[0] : from[0] + mid[0], posiMode == 1 ? mid[1] : from[1] + mid[1] };
                if (!Circumcentre(from, m, to, out cx, out cy)) return LinePath(card, crd, axes, target, posiMode, unit, fromPulses);
                // The turn that passes the mid point: counter-clockwise when the end lies left of
                // the way from the start to the mid point.
                double cross = (m[0] - from[0]) * (to[1] - from[1]) - (m[1] - from[1]) * (to[0] - from[0]);
                dir = (ushort)(cross > 0 ? 1 : 0);
            }
            double length;
            Func<double, double[]> shape = ArcShape(from, to, cx, cy, dir, circle, scale, out length);
            return VectorPath(card, crd, shape, axes, length);
        }

        /// <summary>
        /// Path along two edges of the rectangle spanned by the start point and the target, Count
        /// times round the outline before ending at the target.
        /// </summary>
        private static Path RectanglePath(Card card, ushort crd, ushort[] axes, double[] target, int count, ushort posiMode, bool unit, double[] fromPulses)
        {
            if (axes.Length < 2) return LinePath(card, crd, axes, target, posiMode, unit, fromPulses);
            double[] scale = Scales(card, axes, unit), from, to;
            Ends(card, axes, target, posiMode, scale, fromPulses, out from, out to);
            var corners = new List<double[]> { from };
            for (int n = 0; n < Math.Max(0, count - 1); n++)
            {
                corners.Add(new[] { to[0], from[1] });
                corners.Add(new[] { to[0], to[1] });
                corners.Add(new[] { from[0], to[1] });
                corners.Add(new[] { from[0], from[1] });
            }
            corners.Add(new[] { to[0], from[1] });
            corners.Add(new[] { to[0], to[1] });
            double length = 0;
            for (int i = 1; i < corners.Count; i++) length += Norm(new[] { corners[i - 1][0], corners[i - 1][1] }, new[] { corners[i][0], corners[i][1] });
            Func<double, double[]> shape = d =>
            {
                var p = new double[axes.Length];
                double left = d;
                double[] at = corners[corners.Count - 1];
                for (int i = 1; i < corners.Count; i++)
                {
                    double seg = Norm(corners[i - 1], corners[i]);
                    if (left <= seg && seg > 0)
                    {
                        at = new[] { corners[i - 1][0] + (corners[i][0] - corners[i - 1][0]) * left / seg, corners[i - 1][1] + (corners[i][1] - corners[i - 1][1]) * left / seg };
                        break;
                    }
                    left -= seg;
                }
                double f = length > 0 ? Math.Min(1, d / length) : 1;
                p[0] = at[0] * scale[0];
                p[1] = at[1] * scale[1];
                for (int i = 2; i < p.Length; i++) p[i] = (from[i] + (to[i] - from[i]) * f) * scale[i];
                return p;
            };
            return VectorPath(card, crd, shape, axes, length);
        }

        /// <summary>
        /// Single-axis move at the axis profile: to a target (pulses) or, with no target, a jog.
        /// </summary>
        private static Path AxisPath(Card card, ushort axis, double target, int dir, double vel, ushort runMode)
        {
            string key = Key(axis);
            double from = PosOf(card, axis, Now);
            if (vel <= 0) vel = Param(card, "dmc_get_profile", key, 1, 10000.0);
            double tacc = Param(card, "dmc_get_profile", key, 2, 0.1);
            double tdec = Param(card, "dmc_get_profile", key, 3, 0.1);
            Path path;
            if (double.IsNaN(target))
            {
                path = Plan(new[] { axis }, d => new[] { from + dir * d }, double.PositiveInfinity, vel, tacc, tdec, runMode);
            }
            else
            {
                double length = Math.Abs(target - from);
                path = Plan(new[] { axis }, d => new[] { length > 0 ? from + (target - from) * Math.Min(1, d / length) : target }, length, vel, tacc, tdec, runMode);
            }
            path.Target = target;
            path.Dir = dir;
            card.Axes[axis].Target = double.IsNaN(target) ? from : target;
            return path;
        }

        private static short MoveAxis(ushort cardNo, ushort axis, double dist, ushort posiMode, bool unit)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                if (card == null || card.Axis(axis) == null) return ERR;
                Update(card);
                double scale = unit ? Equiv(card, axis) : 1.0;
                double target = posiMode == 1 ? dist * scale : PosOf(card, axis, Now) + dist * scale;
                Start(card, AxisPath(card, axis, target, 0, 0, RunPmove));
                return OK;
            }
        }

        /// <summary>
        /// Goes on from where the axis is to a new target, or at a new speed, keeping the rest.
        /// </summary>
        private static short Redirect(ushort cardNo, ushort axis, double target, double vel, bool unit)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                double scale = unit ? Equiv(card, axis) : 1.0;
                Path old = a.Path;
                if (double.IsNaN(target) && old == null) return OK;
                if (double.IsNaN(target) && old.Axes.Length > 1) return ERR;
                double t = double.IsNaN(target) ? old.Target : target * scale;
                double v = double.IsNaN(vel) ? (old != null ? old.Vel : 0) : vel * scale;
                ushort mode = old != null ? old.RunMode : RunPmove;
                Start(card, AxisPath(card, axis, t, old != null ? old.Dir : 0, v, mode));
                return OK;
            }
        }

        private static short MoveCrd(ushort cardNo, ushort crd, ushort axisNum, ushort[] axisList, Func<Card, ushort[], double[], Path> build)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                if (card == null || !ValidAxes(card, axisList, axisNum)) return ERR;
                Update(card);
                var axes = new ushort[axisNum];
                Array.Copy(axisList, axes, axisNum);
                Path path = build(card, axes, Here(card, axes));
                if (path == null) return ERR;
                for (int i = 0; i < axes.Length; i++) card.Axes[axes[i]].Target = path.At(double.PositiveInfinity)[i];
                card.Crd(crd).Move = path;
                Start(card, path);
                return OK;
            }
        }

        private static double[] Doubles(int[] values, int count)
        {
            var d = new double[count];
            for (int i = 0; i < count; i++) d[i] = values[i];
            return d;
        }

        #endregion

        #region positions, speed, state

        public static short dmc_set_position(ushort CardNo, ushort axis, int current_position)
        {
            return SetPosition(CardNo, axis, current_position, false);
        }

        public static short dmc_set_position_unit(ushort CardNo, ushort axis, double pos)
        {
            return SetPosition(CardNo, axis, pos, true);
        }

        private static short SetPosition(ushort cardNo, ushort axis, double pos, bool unit)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                double p = unit ? pos * Equiv(card, axis) : pos;
                if (a.Path != null) return ERR;
                double encoder = a.Pos + a.EncOffset;
                a.Pos = p;
                a.Prev = p;
                a.Target = p;
                a.EncOffset = encoder - p;
                return OK;
            }
        }

        public static int dmc_get_position(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(axis) == null) return 0;
                Update(card);
                return (int)Math.Round(PosOf(card, axis, Now));
            }
        }

        public static short dmc_get_position_unit(ushort CardNo, ushort axis, ref double pos)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(axis) == null) return ERR;
                Update(card);
                pos = PosOf(card, axis, Now) / Equiv(card, axis);
                return OK;
            }
        }

        public static short dmc_set_encoder(ushort CardNo, ushort axis, int encoder_value)
        {
            return SetEncoder(CardNo, axis, encoder_value, false);
        }

        public static short dmc_set_encoder_unit(ushort CardNo, ushort axis, double pos)
        {
            return SetEncoder(CardNo, axis, pos, true);
        }

        private static short SetEncoder(ushort cardNo, ushort axis, double value, bool unit)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                a.EncOffset = (unit ? value * Equiv(card, axis) : value) - PosOf(card, axis, Now);
                return OK;
            }
        }

        /// <summary>
        /// The simulated encoder follows the command position, shifted by what set_encoder set.
        /// </summary>
        private static double EncoderOf(Card card, ushort axis, double now)
        {
            return PosOf(card, axis, now) + card.Axes[axis].EncOffset;
        }

        public static int dmc_get_encoder(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(axis) == null) return 0;
                Update(card);
                return (int)Math.Round(EncoderOf(card, axis, Now));
            }
        }

        public static short dmc_get_encoder_unit(ushort CardNo, ushort axis, ref double pos)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(axis) == null) return ERR;
                Update(card);
                pos = EncoderOf(card, axis, Now) / Equiv(card, axis);
                return OK;
            }
        }

        public static int dmc_get_target_position(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return 0;
                Update(card);
                return (int)Math.Round(a.Path != null && double.IsInfinity(a.Path.Length) ? PosOf(card, axis, Now) : a.Target);
            }
        }

        public static double dmc_read_current_speed(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(axis) == null) return 0;
                Update(card);
                return SpeedOf(card, axis, Now);
            }
        }

        public static short dmc_read_current_speed_unit(ushort CardNo, ushort Axis, ref double current_speed)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(Axis) == null) return ERR;
                Update(card);
                current_speed = SpeedOf(card, Axis, Now) / Equiv(card, Axis);
                return OK;
            }
        }

        public static short dmc_check_done(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return 1;
                Update(card);
                return (short)(a.Path == null ? 1 : 0);
            }
        }

        public static short dmc_check_done_multicoor(ushort CardNo, ushort crd)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return 1;
                Update(card);
                Crd c = card.Crd(crd);
                bool moving = c.Move != null && Array.Exists(c.Move.Axes, i => card.Axes[i].Path == c.Move);
                return (short)(moving || c.Current != null ? 0 : 1);
            }
        }

        public static short dmc_get_axis_run_mode(ushort CardNo, ushort axis, ref ushort run_mode)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                run_mode = a.Path != null ? a.Path.RunMode : RunIdle;
                return OK;
            }
        }

        /// <summary>
        /// Status word: ORG when homed and standing at 0, soft-limit bits from dmc_set_softlimit, INP
        /// when at rest, RDY while the servo is on, EMG after an emergency stop.
        /// </summary>
        public static uint dmc_axis_io_status(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return 0;
                Update(card);
                double pos = PosOf(card, axis, Now);
                uint status = 0;
                if (a.StopReason == StopByEmergency) status |= 8u;
                if (a.HomeResult != 0 && a.Path == null && Math.Abs(pos) < 0.5) status |= 16u;
                string key = Key(axis);
                if (Param(card, "dmc_get_softlimit", key, 0, (ushort)0) != 0)
                {
                    if (pos >= Param(card, "dmc_get_softlimit", key, 4, int.MaxValue)) status |= 64u;
                    if (pos <= Param(card, "dmc_get_softlimit", key, 3, int.MinValue)) status |= 128u;
                }
                if (a.Path == null) status |= 256u;
                if (ServoOn(card, axis)) status |= 1024u;
                return status;
            }
        }

        /// <summary>
        /// 0 once every commanded pulse is out (the axis at rest), 1 while some are still to come.
        /// </summary>
        public static short dmc_check_success_pulse(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                return (short)(a.Path == null ? 0 : 1);
            }
        }

        /// <summary>
        /// 0 while the encoder agrees with the command position, 1 once it was shifted from it.
        /// </summary>
        public static short dmc_check_success_encoder(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                return (short)(Math.Abs(a.EncOffset) < 0.5 ? 0 : 1);
            }
        }

        public static short dmc_get_stop_reason(ushort CardNo, ushort axis, ref int StopReason)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                StopReason = a.StopReason;
                return OK;
            }
        }

        public static short dmc_clear_stop_reason(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                a.StopReason = 0;
                return OK;
            }
        }

        #endregion

        #region profiles in units

        // The axis profile is kept in pulses; the unit calls convert with the axis equivalent.
        public static short dmc_set_profile_unit(ushort CardNo, ushort Axis, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_Vel)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                double e = Equiv(card, Axis);
                return dmc_set_profile(CardNo, Axis, Min_Vel * e, Max_Vel * e, Tacc, Tdec, Stop_Vel * e);
            }
        }

        public static short dmc_get_profile_unit(ushort CardNo, ushort Axis, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_Vel)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                double e = Equiv(card, Axis);
                short result = dmc_get_profile(CardNo, Axis, ref Min_Vel, ref Max_Vel, ref Tacc, ref Tdec, ref Stop_Vel);
                Min_Vel /= e;
                Max_Vel /= e;
                Stop_Vel /= e;
                return result;
            }
        }

        // A coordinate system has one vector profile, in the units of the moves that use it.
        public static short dmc_set_vector_profile_unit(ushort CardNo, ushort Crd, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_Vel)
        {
            return dmc_set_vector_profile_multicoor(CardNo, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel);
        }

        public static short dmc_get_vector_profile_unit(ushort CardNo, ushort Crd, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_Vel)
        {
            return dmc_get_vector_profile_multicoor(CardNo, Crd, ref Min_Vel, ref Max_Vel, ref Tacc, ref Tdec, ref Stop_Vel);
        }

        #endregion

        #region point-to-point, jog, stops

        public static short dmc_pmove(ushort CardNo, ushort Axis, int Dist, ushort Posi_mode)
        {
            return MoveAxis(CardNo, Axis, Dist, Posi_mode, false);
        }

        public static short dmc_pmove_unit(ushort CardNo, ushort axis, double Dist, ushort posi_mode)
        {
            return MoveAxis(CardNo, axis, Dist, posi_mode, true);
        }

        // The S and extended variants run the same simulated profile as the plain move.
        public static short dmc_t_pmove_unit(ushort CardNo, ushort axis, double Dist, ushort posi_mode)
        {
            return MoveAxis(CardNo, axis, Dist, posi_mode, true);
        }

        public static short dmc_ex_t_pmove_unit(ushort CardNo, ushort axis, double Dist, ushort posi_mode)
        {
            return MoveAxis(CardNo, axis, Dist, posi_mode, true);
        }

        public static short dmc_s_pmove_unit(ushort CardNo, ushort axis, double Dist, ushort posi_mode)
        {
            return MoveAxis(CardNo, axis, Dist, posi_mode, true);
        }

        public static short dmc_ex_s_pmove_unit(ushort CardNo, ushort axis, double Dist, ushort posi_mode)
        {
            return MoveAxis(CardNo, axis, Dist, posi_mode, true);
        }

        public static short dmc_vmove(ushort CardNo, ushort Axis, ushort Dir)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(Axis) == null) return ERR;
                Update(card);
                Start(card, AxisPath(card, Axis, double.NaN, Dir == 0 ? -1 : 1, 0, RunVmove));
                return OK;
            }
        }

        // The value is the move's new end position: the caller hands the target itself with Posi_mode 0,
        // so the simulated card keeps Posi_mode only for the call's form.
        public static short dmc_reset_target_position(ushort CardNo, ushort Axis, int Dist, ushort Posi_mode)
        {
            return Redirect(CardNo, Axis, Dist, double.NaN, false);
        }

        public static short dmc_update_target_position(ushort CardNo, ushort Axis, int Dist, ushort Posi_mode)
        {
            return Redirect(CardNo, Axis, Dist, double.NaN, false);
        }

        public static short dmc_reset_target_position_unit(ushort CardNo, ushort Axis, double New_Pos)
        {
            return Redirect(CardNo, Axis, New_Pos, double.NaN, true);
        }

        public static short dmc_update_target_position_unit(ushort CardNo, ushort Axis, double New_Pos)
        {
            return Redirect(CardNo, Axis, New_Pos, double.NaN, true);
        }

        /// <summary>
        /// Taccdec is ignored in this stub: the new speed is reached with the axis profile's
        /// acceleration and deceleration times, whereas the card changes speed over the given time.
        /// </summary>
        public static short dmc_change_speed(ushort CardNo, ushort Axis, double Curr_Vel, double Taccdec)
        {
            return Redirect(CardNo, Axis, double.NaN, Curr_Vel, false);
        }

        public static short dmc_change_speed_unit(ushort CardNo, ushort Axis, double New_Vel, double Taccdec)
        {
            return Redirect(CardNo, Axis, double.NaN, New_Vel, true);
        }

        public static short dmc_stop(ushort CardNo, ushort axis, ushort stop_mode)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                foreach (Crd crd in card.Crds.Values)
                {
                    if (crd.Current != null && Array.IndexOf(crd.ListAxes, axis) >= 0) StopList(card, crd, StopByCommand);
                }
                // stop_mode is ignored in this stub: the axis stands at once where it is, with no
                // deceleration ramp, even where the card would make a decelerating stop.
                Halt(card, a, StopByCommand);
                return OK;
            }
        }

        public static short dmc_stop_multicoor(ushort CardNo, ushort crd, ushort stop_mode)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                Update(card);
                Crd c = card.Crd(crd);
                if (c.Move != null)
                {
                    foreach (ushort i in c.Move.Axes)
                    {
                        // As in dmc_stop, stop_mode is ignored in this stub, and every axis of the
                        // move stands at once without a deceleration ramp.
                        if (card.Axes[i].Path == c.Move) Halt(card, card.Axes[i], StopByCommand);
                    }
                }
                if (c.Current != null) StopList(card, c, StopByCommand);
                return OK;
            }
        }

        public static short dmc_emg_stop(ushort CardNo)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null) return ERR;
                Update(card);
                foreach (Crd crd in card.Crds.Values)
                {
                    if (crd.Current != null || crd.State == 0) StopList(card, crd, StopByEmergency);
                }
                foreach (Axis a in card.Axes)
                {
                    Halt(card, a, StopByEmergency);
                }
                return OK;
            }
        }

        #endregion

        #region homing

        public static short dmc_home_move(ushort CardNo, ushort Axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(Axis) == null) return ERR;
                Update(card);
                return Home(card, Axis, HomeVel(card, Axis));
            }
        }

        /// <summary>
        /// The home speed (pulses/s) as the program set it: a bus drive's nmc_set_home_profile high
        /// speed; else, by the speed mode of dmc_set_homemode (0 low, 1 high), the low or high
        /// speed of dmc_set_home_profile_unit or, that never set, of the axis profile.
        /// </summary>
        private static double HomeVel(Card card, ushort axis)
        {
            string key = Key(axis);
            double e = Equiv(card, axis);
            if (DriveOf(card, axis) != null && card.Params.ContainsKey("nmc_get_home_profile#" + key))
                return Param(card, "nmc_get_home_profile", key, 2, 0.0) * e;
            int high = Param(card, "dmc_get_homemode", key, 1, 1.0) != 0 ? 1 : 0;
            if (card.Params.ContainsKey("dmc_get_home_profile_unit#" + key))
                return Param(card, "dmc_get_home_profile_unit", key, high, 0.0) * e;
            return Param(card, "dmc_get_profile", key, high, 0.0);
        }

        public static short nmc_home_move(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(axis) == null) return ERR;
                Update(card);
                return Home(card, axis, HomeVel(card, axis));
            }
        }

        /// <summary>
        /// The simulated origin switch sits at position 0: homing runs there, zeroes position and
        /// encoder, and latches the home position when the home latch is enabled.
        /// </summary>
        private static short Home(Card card, ushort axis, double vel)
        {
            Axis a = card.Axes[axis];
            a.HomeResult = 0;
            Path path = AxisPath(card, axis, 0, 0, vel, RunHome);
            path.OnDone = () =>
            {
                double encoder = a.Pos + a.EncOffset;
                a.HomeResult = 1;
                a.EncOffset = 0;
                HomeLatch(card, axis, encoder);
            };
            Start(card, path);
            return OK;
        }

        public static short dmc_get_home_result(ushort CardNo, ushort axis, ref ushort state)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                Axis a = card == null ? null : card.Axis(axis);
                if (a == null) return ERR;
                Update(card);
                state = a.HomeResult;
                return OK;
            }
        }

        /// <summary>
        /// Handwheel mode holds the axis under the handwheel until it is stopped; the simulated
        /// handwheel is not turned, so the axis stands.
        /// </summary>
        public static short dmc_handwheel_move(ushort CardNo, ushort axis)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || card.Axis(axis) == null) return ERR;
                Update(card);
                double at = PosOf(card, axis, Now);
                Start(card, Plan(new[] { axis }, d => new[] { at }, double.PositiveInfinity, 1, 0, 0, RunHandwheel));
                return OK;
            }
        }

        #endregion

        #region interpolation

        public static short dmc_line_multicoor(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, int[] DistList, ushort Posi_mode)
        {
            if (DistList == null || DistList.Length < AxisNum) return ERR;
            return MoveCrd(CardNo, Crd, AxisNum, AxisList, (card, axes, from) => LinePath(card, Crd, axes, Doubles(DistList, AxisNum), Posi_mode, false, from));
        }

        public static short dmc_line_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, ushort posi_mode)
        {
            if (Target_Pos == null || Target_Pos.Length < AxisNum) return ERR;
            return MoveCrd(CardNo, Crd, AxisNum, AxisList, (card, axes, from) => LinePath(card, Crd, axes, Target_Pos, posi_mode, true, from));
        }

        public static short dmc_arc_move_multicoor(ushort CardNo, ushort Crd, ushort[] AxisList, int[] Target_Pos, int[] Cen_Pos, ushort Arc_Dir, ushort Posi_mode)
        {
            if (Target_Pos == null || Cen_Pos == null || Target_Pos.Length < 2 || Cen_Pos.Length < 2) return ERR;
            return MoveCrd(CardNo, Crd, 2, AxisList, (card, axes, from) => ArcPath(card, Crd, axes, Doubles(Target_Pos, 2), Doubles(Cen_Pos, 2), 0, null, 0, Arc_Dir, 0, Posi_mode, false, from));
        }

        public static short dmc_arc_move_center_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, double[] Cen_Pos, ushort Arc_Dir, int Circle, ushort posi_mode)
        {
            if (Target_Pos == null || Cen_Pos == null || Target_Pos.Length < AxisNum || Cen_Pos.Length < 2) return ERR;
            return MoveCrd(CardNo, Crd, AxisNum, AxisList, (card, axes, from) => ArcPath(card, Crd, axes, Target_Pos, Cen_Pos, 0, null, 0, Arc_Dir, Circle, posi_mode, true, from));
        }

        public static short dmc_arc_move_radius_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, double Arc_Radius, ushort Arc_Dir, int Circle, ushort posi_mode)
        {
            if (Target_Pos == null || Target_Pos.Length < AxisNum) return ERR;
            return MoveCrd(CardNo, Crd, AxisNum, AxisList, (card, axes, from) => ArcPath(card, Crd, axes, Target_Pos, null, Arc_Radius, null, 1, Arc_Dir, Circle, posi_mode, true, from));
        }

        public static short dmc_arc_move_3points_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, double[] Mid_Pos, int Circle, ushort posi_mode)
        {
            if (Target_Pos == null || Mid_Pos == null || Target_Pos.Length < AxisNum || Mid_Pos.Length < 2) return ERR;
            return MoveCrd(CardNo, Crd, AxisNum, AxisList, (card, axes, from) => ArcPath(card, Crd, axes, Target_Pos, null, 0, Mid_Pos, 2, 0, Circle, posi_mode, true, from));
        }

        public static short dmc_rectangle_move_unit(ushort CardNo, ushort Crd, ushort AxisNum, ushort[] AxisList, double[] TargetPos, double[] MaskPos, int Count, ushort rect_mode, ushort posi_mode)
        {
            if (TargetPos == null || TargetPos.Length < AxisNum) return ERR;
            return MoveCrd(CardNo, Crd, AxisNum, AxisList, (card, axes, from) => RectanglePath(card, Crd, axes, TargetPos, Count, posi_mode, true, from));
        }

        #endregion

        #region PVT

        public static short dmc_PvtTable(ushort CardNo, ushort Axis, uint Count, double[] pTime, int[] pPos, double[] pVel)
        {
            return PvtLoad(CardNo, Axis, Count, pTime, pPos, pVel, double.NaN, double.NaN, RunPvt);
        }

        /// <summary>
        /// pPercent is ignored in this stub, so the table runs on the same cubic interpolation as a
        /// PTT table, with no S-shaping of the segments as on the card.
        /// </summary>
        public static short dmc_PtsTable(ushort CardNo, ushort Axis, uint Count, double[] pTime, int[] pPos, double[] pPercent)
        {
            return PvtLoad(CardNo, Axis, Count, pTime, pPos, null, 0, 0, RunPt);
        }

        public static short dmc_PvtsTable(ushort CardNo, ushort Axis, uint Count, double[] pTime, int[] pPos, double velBegin, double velEnd)
        {
            return PvtLoad(CardNo, Axis, Count, pTime, pPos, null, velBegin, velEnd, RunPvt);
        }

        public static short dmc_PttTable(ushort CardNo, ushort Axis, uint Count, double[] pTime, int[] pPos)
        {
            return PvtLoad(CardNo, Axis, Count, pTime, pPos, null, 0, 0, RunPt);
        }

        /// <summary>
        /// Keeps a table of times (s), positions (pulses, from where the move starts) and
        /// velocities; where no velocities are given they are taken from the neighbouring points.
        /// </summary>
        private static short PvtLoad(ushort cardNo, ushort axis, uint count, double[] time, int[] pos, double[] vel, double velBegin, double velEnd, ushort runMode)
        {
            lock (Sync)
            {
                Card card = Find(cardNo);
                Axis a = card == null ? null : card.Axis(axis);
                int n = (int)count;
                if (a == null || n < 1 || time == null || pos == null || time.Length < n || pos.Length < n || (vel != null && vel.Length < n)) return ERR;
                var t = new double[n];
                var p = new double[n];
                var v = new double[n];
                for (int i = 0; i < n; i++)
                {
                    t[i] = time[i];
                    p[i] = pos[i];
                    if (i > 0 && t[i] <= t[i - 1]) return ERR;
                }
                for (int i = 0; i < n; i++)
                {
                    if (vel != null) v[i] = vel[i];
                    else if (i == 0) v[i] = double.IsNaN(velBegin) ? 0 : velBegin;
                    else if (i == n - 1) v[i] = double.IsNaN(velEnd) ? 0 : velEnd;
                    else v[i] = (p[i + 1] - p[i - 1]) / (t[i + 1] - t[i - 1]);
                }
                a.Pvt = new Dictionary<string, object> { { "t", t }, { "p", p }, { "v", v }, { "mode", runMode } };
                return OK;
            }
        }

        /// <summary>
        /// Starts the loaded tables of the listed axes together; between points the position
        /// follows a cubic through both points and their velocities.
        /// </summary>
        public static short dmc_PvtMove(ushort CardNo, ushort AxisNum, ushort[] AxisList)
        {
            lock (Sync)
            {
                Card card = Find(CardNo);
                if (card == null || !ValidAxes(card, AxisList, AxisNum)) return ERR;
                Update(card);
                for (int k = 0; k < AxisNum; k++)
                {
                    Axis a = card.Axes[AxisList[k]];
                    if (a.Pvt == null) return ERR;
                }
                for (int k = 0; k < AxisNum; k++)
                {
                    Axis a = card.Axes[AxisList[k]];
                    var t = (double[])a.Pvt["t"];
                    var p = (double[])a.Pvt["p"];
                    var v = (double[])a.Pvt["v"];
                    double from = PosOf(card, AxisList[k], Now);
                    Func<double, double[]> shape = d =>
                    {
                        double x = d + t[0];
                        if (x <= t[0]) return new[] { from + p[0] };
                        for (int i = 1; i < t.Length; i++)
                        {
                            if (x <= t[i])
                            {
                                double h = t[i] - t[i - 1], s = (x - t[i - 1]) / h;
                                double h00 = 2 * s * s * s - 3 * s * s + 1, h10 = s * s * s - 2 * s * s + s, h01 = -2 * s * s * s + 3 * s * s, h11 = s * s * s - s * s;
                                return new[] { from + h00 * p[i - 1] + h10 * h * v[i - 1] + h01 * p[i] + h11 * h * v[i] };
                            }
                        }
                        return new[] { from + p[p.Length - 1] };
                    };
                    Path path = Plan(new[] { AxisList[k] }, shape, t[t.Length - 1] - t[0], 1, 0, 0, (ushort)a.Pvt["mode"]);
                    a.Target = from + p[p.Length - 1];
                    Start(card, path);
                }
                return OK;
            }
        }

        #endregion
    }
}
