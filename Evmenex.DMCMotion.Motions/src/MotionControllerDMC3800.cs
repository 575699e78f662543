/*
 * Describes the eight-axis member of the DMC3x00 family. Its constructor overwrites the family
 * defaults with this model's identity and counts, and its two latch overrides fix a mapping
 * between axes and the two latch inputs.
 */
using Evmenex.DMCMotion.Util;
// ReSharper disable PossibleMultipleEnumeration

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// <para>2016-09-06: V1.2.0</para>
    /// </summary>
    public class MotionControllerDMC3800 : MotionControllerDMC3x00
    {
        /// <summary>
        /// The base constructor runs first, so values assigned here replace the family defaults,
        /// for example Appearance and the I/O, latch and compare counts.
        /// </summary>
        public MotionControllerDMC3800(int id) : base(id)
        {
            ControllerFeature.ModelGuid = "0EFB666604914B3BB53B7FB60A260841";
            ControllerFeature.ModelName = "DMC3800";
            ControllerFeature.ModelId = 0x3800;
            ControllerFeature.Appearance = Properties.Resources.DMC3800;

            AxisFeature.Enabled = true;
            AxisFeature.AxisNum = 8;

            IOFeature.Enabled = true;
            IOFeature.InNum = 16;
            IOFeature.OutNum = 16;

            LTCFeature.Enabled = true;
            LTCFeature.LTCNum = 2;

            CompareHFeature.Enabled = true;
            CompareHFeature.CompareHNum = 4;

            MotionControllerSet = new MotionControllerSetDMC3800(this);
        }

        #region LTC反射

        public override MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            // Axes 0 to 3, and any negative axis, share latch 0. Every higher axis, including ones
            // beyond 7, gets latch 1.
            if (axis < 4)
            {
                ltc = 0;
            }
            else
            {
                ltc = 1;
            }
            return MotionControllerResult.Success;
        }

        public override MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            // Inverse of LatchGetLTC. An ltc other than 0 or 1 leaves axises as the caller passed
            // it and still reports Success.
            if (ltc == 0)
            {
                axises = new[]
                         {
                                 0, 1, 2, 3
                         };
            }
            else if (ltc == 1)
            {
                axises = new[]
                         {
                                 4, 5, 6, 7
                         };
            }
            return MotionControllerResult.Success;
        }

        #endregion
    }
}
