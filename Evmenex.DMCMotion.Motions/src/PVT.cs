/*
 * Declares static P/Invoke bindings into the native PVT.dll, each returning a short status. All
 * but get_PvtTable take a count with uint time and int position arrays.
 */
using System.Runtime.InteropServices;

namespace Evmenex.DMCMotion.Motions
{
    public class PVT
    {
        [DllImport("PVT.dll")]
        public static extern short PvtTableComplete(uint InCount, uint[] pTime, int[] pPos, double velBegin, double velEnd);

        [DllImport("PVT.dll")]
        public static extern short PvtTable(uint InCount, uint[] pTime, int[] pPos, double[] pvel);

        [DllImport("PVT.dll")]
        public static extern short PvtTablePercent(uint InCount, uint[] pTime, int[] pPos, double[] pPercent);

        [DllImport("PVT.dll")]
        public static extern short PtTable(uint InCount, uint[] pTime, int[] pPos);

        /// <summary>
        /// Takes double arrays for time, position, velocity and acceleration, plus a time window
        /// and a flag.
        /// </summary>
        [DllImport("PVT.dll")]
        public static extern short get_PvtTable(uint outcount, uint begin_time, uint end_time, double[] pTime, double[] pPos, double[] pvel, double[] pAcc, short flag);


    }
}
