/*
 * Describes an 8-axis card of the 5x00 family. The constructor fills the inherited feature
 * records, including the encoder counts, and attaches its own settings object. The latch methods
 * assign axes 0 to 3 to latch 0 and the rest to latch 1, and each method must mirror the other.
 */
namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 8-axis model with two latches: axes 0 to 3 on latch 0, axes 4 to 7 on latch 1.
    /// </summary>
    public class MotionControllerDMC5800 : MotionControllerDMC5x00
    {
        public MotionControllerDMC5800(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "";
            ControllerFeature.ModelName = "DMC5800";
            // MotionControllerCollection.GetItem looks cards up by this id together with the card
            // id.
            ControllerFeature.ModelId = 0x5800;
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMC3800;
            AxisFeature.Enabled = true;
            AxisFeature.AxisNum = 8;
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
            //EncNum
            EncoderFeature.AxisEncNum = 8;
            EncoderFeature.EncExNum = 0;
            //Set
            MotionControllerSet = new MotionControllerSetDMC5800(this);
        }

        #region LTC接口

        override public MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            // Any axis of 4 or more maps to latch 1, including axes beyond 7. A negative axis maps
            // to latch 0.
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

        override public MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            // Any ltc other than 0 or 1 leaves axises as passed in and still returns Success.
            if (ltc == 0)
            {
                // These must agree with the axis < 4 test in LatchGetLTC.
                axises = new int[] { 0, 1, 2, 3 };
            }
            else if (ltc == 1)
            {
                axises = new int[] { 4, 5, 6, 7 };
            }
            return MotionControllerResult.Success;
        }
        #endregion

    }
}
