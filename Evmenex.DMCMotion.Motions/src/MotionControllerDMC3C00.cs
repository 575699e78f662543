/*
 * Describes a 12-axis card of the 3x00 family. The constructor fills the inherited feature records
 * and attaches a matching settings object. The latch methods split the axes into two halves, one
 * per latch channel. Handwheel channels are served through the ordinary encoder calls, placed
 * after the axis encoders.
 */
namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 12-axis model with two latches: axes 0 to 5 on latch 0, axes 6 to 11 on latch 1.
    /// </summary>
    public class MotionControllerDMC3C00 : MotionControllerDMC3x00
    {
        public MotionControllerDMC3C00(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "";
            ControllerFeature.ModelName = "DMC3C00";
            // GetItem in MotionControllerCollection matches the card type against this id.
            ControllerFeature.ModelId = 0x3C00;
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMC3800;
            AxisFeature.Enabled = true;
            AxisFeature.AxisNum = 12;
            //IO
            IOFeature.Enabled = true;
            IOFeature.InNum = 16;
            IOFeature.OutNum = 16;
            //LTC
            LTCFeature.Enabled = true;
            LTCFeature.LTCNum = 2;
            //CompareHardware
            CompareHFeature.Enabled = true;
            CompareHFeature.CompareHNum = 4;

            //Set
            MotionControllerSet = new MotionControllerSetDMC3C00(this);
        }

        #region LTC接口

        override public MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            // There is no range check. Axis 3 gives latch 0 and axis 8 gives latch 1, and any axis
            // of 6 or more also gives 1.
            if (axis < 6)
            {
                ltc = 0;
            }
            else
            {
                ltc = 1;
            }
            return MotionControllerResult.Success;
        }

        override public MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            // Any ltc other than 0 or 1 leaves axises as passed in and still returns Success.
            if (ltc == 0)
            {
                // These arrays must match the axis < 6 split in LatchGetLTC.
                axises = new int[] { 0, 1, 2, 3, 4, 5 };
            }
            else if (ltc == 1)
            {
                axises = new int[] { 6, 7, 8, 9, 10, 11 };
            }
            return MotionControllerResult.Success;
        }
        #endregion

        #region Handerwheel regions

        public override MotionControllerResult HandwheelSetEncoder(int ch, int pos)
        {
            // Handwheel channels follow the twelve axis encoders.
            return SetEncoderPosition(12 + ch, pos);
        }

        public override MotionControllerResult HandwheelGetEncoder(int ch, ref int pos)
        {
            double @out = 0;
            // Handwheel channel 0 reads encoder 12. The double position is truncated toward zero,
            // so 1234.9 becomes 1234 and -2.5 becomes -2. pos is assigned even when r reports a
            // failure.
            MotionControllerResult r = GetEncoderPosition(12 + ch, ref @out);
            pos = (int) (@out);
            return r;
        }

        #endregion
    }
}
