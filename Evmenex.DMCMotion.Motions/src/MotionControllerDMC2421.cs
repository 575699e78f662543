/*
 * Models a DMC2421 card as a variant of MotionControllerDMC3x00. The constructor replaces the
 * inherited feature values with four axes, 24 inputs, 20 outputs and four latch channels, leaves
 * hardware compare switched off and attaches a MotionControllerSetDMC2421. The latch lookups map
 * axis n to channel n and back.
 */
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    public class MotionControllerDMC2421 : MotionControllerDMC3x00
    {
        public MotionControllerDMC2421(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "7FED9C3460E84E87A4C0E149BE4500F2";
            ControllerFeature.ModelName = "DMC2421";
            ControllerFeature.ModelId = (int)MotionControllerType.DMC2421;
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMC3800;
            AxisFeature.AxisNum = 4;
            //IO
            IOFeature.Enabled = true;
            IOFeature.InNum = 24;
            IOFeature.OutNum = 20;
            //LTC
            LTCFeature.Enabled = true;
            LTCFeature.LTCNum = 4;
            //CompareHardware
            CompareHFeature.Enabled = true;
            CompareHFeature.CompareHNum = 4;
            // This later assignment wins, so the card reports hardware compare as disabled while
            // CompareHNum still reads 4.
            CompareHFeature.Enabled = false;
            //Set
            MotionControllerSet = new MotionControllerSetDMC2421(this);
        }


        #region LTC接口

        override public MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            // Axis 0, 1 or 2 maps to the channel of the same number. Every other value ends in
            // channel 3 (axis 9 gives 3), and Success is returned in all cases.
            if (axis == 0)
            {
                ltc = 0;
            }
            else if (axis == 1)
            {
                ltc = 1;
            }
            else if (axis == 2)
            {
                ltc = 2;
            }
            else
            {
                ltc = 3;
            }
            return MotionControllerResult.Success;
        }

        override public MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            // Writes a fresh single-element array into axises: ltc 0–2 give that axis, and
            // anything else gives axis 3.
            if (ltc == 0)
            {
                axises = new int[] { 0 };
            }
            else if (ltc == 1)
            {
                axises = new int[] { 1 };
            }
            else if (ltc == 2)
            {
                axises = new int[] { 2 };
            }
            else
            {
                axises = new int[] { 3 };
            }
            return MotionControllerResult.Success;
        }
        #endregion

    }

}
