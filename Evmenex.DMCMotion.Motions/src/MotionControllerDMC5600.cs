/*
 * Sets up a six-axis DMC5600 card as a MotionControllerDMC5x00, with 16 inputs, 16 outputs and
 * four hardware comparators. Its two latch channels are split by axis: axes 0–3 use channel 0 and
 * axes 4–5 use channel 1.
 */
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    public class MotionControllerDMC5600 : MotionControllerDMC5x00
    {
        public MotionControllerDMC5600(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "61BB801CA4CF4B4D9ABEF5C10132BC21";
            ControllerFeature.ModelName = "DMC5600";
            ControllerFeature.ModelId = (int)MotionControllerType.DMC5600;
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMC3800;
            AxisFeature.AxisNum = 6;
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
            MotionControllerSet = new MotionControllerSetDMC5600(this);
        }

        #region LTC接口

        override public MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            // Any axis below 4, negatives included, maps to channel 0. Axes 4 and up, such as 5 or
            // 9, map to channel 1.
            if (axis < 4)    //轴0~3
            {
                ltc = 0;
            }
            else//轴4~5
            {
                ltc = 1;
            }
            return MotionControllerResult.Success;
        }

        override public MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            // For an ltc other than 0 or 1 neither branch runs, so axises keeps whatever the
            // caller passed in, yet Success is still returned.
            if (ltc == 0)
            {
                axises = new int[] { 0, 1, 2, 3 };
            }
            else if (ltc == 1)
            {
                axises = new int[] { 4, 5 };
            }
            return MotionControllerResult.Success;
        }
        #endregion
    }

}
