/*
 * Presents a DMC5400 card as a MotionControllerDMC5x00 with four axes and 16 inputs and outputs.
 * It has eight AD and two DA channels spanning -10 to 10, and one latch channel shared by all
 * axes. Of its four hardware comparators, only the last two report enabled. The encoder counts are
 * 4 and 0, and there are two PWM channels. A MotionControllerSetDMC5400 is attached last, once
 * every feature value is in place.
 */
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    public class MotionControllerDMC5400 : MotionControllerDMC5x00
    {
        public MotionControllerDMC5400(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "9140FBC55E1248D8B20CE2474BD9A163";
            ControllerFeature.ModelName = "DMC5400";
            ControllerFeature.ModelId = (int)MotionControllerType.DMC5400;
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMC3800;
            AxisFeature.AxisNum = 4;
            //IO
            IOFeature.Enabled = true;
            IOFeature.InNum = 16;
            IOFeature.OutNum = 16;
            //AD
            ADFeature.Enabled = true;
            ADFeature.Num = 8;
            ADFeature.Max = 10;
            ADFeature.Min = -10;
            //DA
            DAFeature.Enabled = true;
            DAFeature.Num = 2;
            DAFeature.Max = 10;
            DAFeature.Min = -10;
            //LTC
            LTCFeature.Enabled = true;
            LTCFeature.LTCNum = 1;
            //CompareHardware
            CompareHFeature.Enabled = true;
            CompareHFeature.CompareHNum = 4;
            //EncNum
            EncoderFeature.AxisEncNum = 4;
            EncoderFeature.EncExNum = 0;
            //PWMNum
            PWMFeature.Num = 2;
            //Set
            MotionControllerSet = new MotionControllerSetDMC5400(this);
        }

        override public MotionControllerResult CompareHIsEnable(int cmp, ref bool enable)
        {
            // Indices are zero-based, so only 2 and 3 report true. Values 0, 1, negatives and 4 or
            // higher report false, with Success in every case.
            if (cmp >= 2 && cmp < 4)    //比较器3、4才起作用
            {
                enable = true;
            }
            else
            {
                enable = false;
            }

            return MotionControllerResult.Success;
        }

        #region LTC接口

        override public MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            // There is one latch channel (LTCNum 1), so any axis maps to channel 0.
            ltc = 0;
            return MotionControllerResult.Success;
        }

        override public MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            // All four axes share the single channel, whatever ltc is given.
            axises = new int[] { 0, 1, 2, 3 };
            return MotionControllerResult.Success;
        }
        #endregion


    }

}
