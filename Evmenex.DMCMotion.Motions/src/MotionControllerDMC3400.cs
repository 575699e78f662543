/*
 * Builds on MotionControllerDMC3x00 to present a DMC3400 card with four axes and 16 inputs and
 * outputs. It has eight AD and two DA channels, each spanning -10 to 10, and a single latch
 * channel shared by all axes. Of its four hardware comparators, only two report as usable.
 */
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    public class MotionControllerDMC3400 : MotionControllerDMC3x00
    {
        public MotionControllerDMC3400(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "E4D0412E86F34A6E85408E7B5CB8A786";
            ControllerFeature.ModelName = "DMC3400";
            ControllerFeature.ModelId = (int)MotionControllerType.DMC3400;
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
            //Set
            MotionControllerSet = new MotionControllerSetDMC3400(this);

        }

        override public MotionControllerResult CompareHIsEnable(int cmp, ref bool enable)
        {
            // Indices are zero-based, so 2 and 3 are the third and fourth comparators. Values 0,
            // 1, negatives and anything from 4 up report false, and Success is returned
            // regardless.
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
            // With LTCNum set to 1 only channel 0 exists, so every axis value maps to it.
            ltc = 0;
            return MotionControllerResult.Success;
        }

        override public MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            // Lists all four axes whatever ltc is passed.
            axises = new int[] { 0, 1, 2, 3 };
            return MotionControllerResult.Success;
        }
        #endregion
    }
}
