/*
 * Sets up the DMC-R3032 as a MotionControllerLTDMC with no local axes, 8 local inputs, 4 local
 * outputs and unit positioning. It has six coordinate systems in single mode, two latch and two
 * hardware-compare channels with their extended flags, a handwheel, gearing, trace and one RTEX
 * channel. AD, DA, PWM, PVT, CAN, EtherCAT, soft latch, home and EZ latch, and 2D compare are
 * switched off. The constructor fills the inherited feature objects and ends by attaching a
 * MotionControllerSetDMCR3032. The handwheel overrides convert between HandwheelModes and
 * integers, defaulting to AB.
 */
using System;
using System.Text;
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    public class MotionControllerDMCR3032 : MotionControllerLTDMC
    {
        public MotionControllerDMCR3032(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "";
            ControllerFeature.ModelName = "DMC-R3032";
            ControllerFeature.ModelId = (int)MotionControllerType.DMCR3032;
            // Uses the DMCR3032 resource, which the DMC-R5032 also shares.
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMCR3032;
            ControllerFeature.CardVersionDisplay = 16;
            ControllerFeature.LocalAxisNum = 0;                                     //本卡轴数
            ControllerFeature.LocalIOInNum = 8;                                    //本卡输入端口数
            ControllerFeature.LocalIOOutNum = 4;                                    //本卡输出端口数
            SystemFeature.ProgressEnabled = true;
            AxisFeature.SupportPositionMode = MotionControllerPositionModes.Unit;
            // Assignment replaces whatever property set the base stored. Only the OR of the listed
            // values remains, so offering another capability means adding it to this list.
            AxisFeature.AxisProperty =
            (
                  MotionControllerAxisProperty.CanModifyAcc
                | MotionControllerAxisProperty.CanModifyAcc2
                | MotionControllerAxisProperty.CanModifyDec
                | MotionControllerAxisProperty.CanModifyFactor
                | MotionControllerAxisProperty.CanModifyModulus
                | MotionControllerAxisProperty.CanModifyOffset
                | MotionControllerAxisProperty.CanModifyRevers
                | MotionControllerAxisProperty.IsAngle
            );

            // Likewise replaces the base value with exactly these input status types OR-ed
            // together.
            AxisFeature.AxisIOInStatusType =
            (
                MotionControllerAxisIOInStatusTypes.IORevers
                | MotionControllerAxisIOInStatusTypes.IOReversEnabled
                | MotionControllerAxisIOInStatusTypes.IOLimitElEnabled
                | MotionControllerAxisIOInStatusTypes.IOLimitELInPolarity
                | MotionControllerAxisIOInStatusTypes.IOLimitELReversEnabled
                | MotionControllerAxisIOInStatusTypes.IOLimitElStopping
                | MotionControllerAxisIOInStatusTypes.IOLimitELTips
                | MotionControllerAxisIOInStatusTypes.IOLimitSLEnabled
                | MotionControllerAxisIOInStatusTypes.IOLimitSLInPolarity
                | MotionControllerAxisIOInStatusTypes.IOLimitSLReversEnabled
                | MotionControllerAxisIOInStatusTypes.IOLimitSLStopping
                | MotionControllerAxisIOInStatusTypes.IOLimitSLTips
                | MotionControllerAxisIOInStatusTypes.IOOriginEnabled
                | MotionControllerAxisIOInStatusTypes.IOStop
                | MotionControllerAxisIOInStatusTypes.IOStopInPolarity
                | MotionControllerAxisIOInStatusTypes.IOStopReversEnabled
                | MotionControllerAxisIOInStatusTypes.IOStopTips

            );

            // The advertised homing modes are only those OR-ed here, and any other HomeModes value
            // is left out.
            HomeFeature.HomeModes =
            (
                HomeModes.SELF
                | HomeModes.Encoder
                | HomeModes.Singal
                | HomeModes.HomeSwitch
                | HomeModes.Negative
                | HomeModes.Positive
                | HomeModes.IndexMobil
                | HomeModes.ELIndex
                | HomeModes.SLIndex
                | HomeModes.IORising
                | HomeModes.IOFalling
            );

            EncoderFeature.AxisEncNum = -1;
            // EncExNum is 2 here, whereas DMC-R5032 sets 1.
            EncoderFeature.EncExNum = 2;

            LinerFeature.CoordinateNum = 6;
            // Only Single mode is offered across the six coordinate systems, while DMC-R5032 adds
            // Circle.
            LinerFeature.LinerModes = LinerModes.Single;

            // Lists the buffered actions accepted for this card as one OR-ed value: moves, delays,
            // bit and sync output, and the parameter setters.
            LinerFeature.LinerBufferActions =
            (
                LinerActions.MoveLin
                | LinerActions.MoveCirR
                | LinerActions.MoveArc
                | LinerActions.MoveCirCenter
                | LinerActions.MoveConti
                | LinerActions.DelayPulse
                | LinerActions.DelayTime
                | LinerActions.IOBitOut
                | LinerActions.OutputSync
                | LinerActions.SetCrc
                | LinerActions.SetDec
                | LinerActions.SetEquiv
                | LinerActions.SetEsr
                | LinerActions.SetOp
                | LinerActions.SetSmooth
                | LinerActions.SetVel
            );

            //PWM
            PWMFeature.Enabled = false;
            //IO
            IOFeature.InNum = 8;
            // These match LocalIOInNum and LocalIOOutNum above. MotionControllerManager.Init may
            // later overwrite both pairs with counts read from the card.
            IOFeature.OutNum = 4;
            //AD
            ADFeature.Enabled = false;
            // AD keeps a count of 2 and a -10 to 10 range even with the feature disabled, and DA
            // below does the same.
            ADFeature.Num = 2;
            ADFeature.Max = 10;
            ADFeature.Min = -10;

            //DA
            DAFeature.Enabled = false;
            DAFeature.Num = 2;
            DAFeature.Max = 10;
            DAFeature.Min = -10;
            //HardwareTiming
            LTCFeature.Enabled = true;
            LTCFeature.LTCNum = 2;
            LTCFeature.LTCExEnabled = true;
            //SoftwareTiming
            SoftLTCFeature.Enabled = false;
            // Software latch stays disabled, though its count is set to 4.
            SoftLTCFeature.LTCNum = 4;
            //HardwareLatch
            HomeLatchFeature.Enabled = false;
            EZLatchFeature.Enabled = false;
            //CompareOne
            CompareFeature.Enabled = true;
            //Compare2D
            Compare2DFeature.Enabled = false;
            //CompareHardware
            CompareHFeature.Enabled = true;
            CompareHFeature.CompareHNum = 2;
            // Two hardware comparators are configured with the extended compare flag set. Single
            // compare is on and 2D compare is off.
            CompareHFeature.CompareExEnabled = true;
            //PVI
            PVTFeature.Enabled = false;
            //Handwheel
            HandwheelFeature.Enabled = true;
            HandwheelFeature.HandwheelEncoderVisible = true;
            //Gear
            GearFeature.Enabled = true;
            //CAN
            CANFeature.Enabled = false;
            //Trace
            TraceFeature.Enabled = true;
            TraceFeature.TraceFileFeedbackDataEnabled = true;
            // Trace files use the AxisNumDynamic type, with feedback data and position-compare
            // tracing on and source tracing off.
            TraceFeature.TraceFileType = MotionControllerBase.FeatureTrace.TraceFileTypes.AxisNumDynamic;
            TraceFeature.TracePositionCompareEnabled = true;
            TraceFeature.TraceSourceEnabled = false;
            //EtherCAT
            EtherCATFeature.Enabled = false;
            //RTEX
            RTEXFeature.Enabled = true;
            // RTEX is enabled with one channel, while EtherCAT and CAN stay off.
            RTEXFeature.ChannelNum = 1;
            // Created after every feature value above is set, so it is built against the finished
            // configuration.
            MotionControllerSet = new MotionControllerSetDMCR3032(this);
        }

        /// <summary>
        /// 手轮模式到整数值
        /// </summary>
        public override int HandwheelModeToInt(HandwheelModes mode)
        {
            // PulseDir stores 0 and AB stores 1. Any other mode also falls through to 1, so it is
            // saved as AB.
            switch (mode)
            {
                case HandwheelModes.PulseDir:
                    return 0;
                case HandwheelModes.AB:
                    return 1;
            }
            return 1;
        }

        /// <summary>
        /// 整数形式到手轮枚举
        /// </summary>
        public override HandwheelModes HandwheelModeFromInt(int n)
        {
            // Inverse of HandwheelModeToInt: 0 gives PulseDir, and every other integer (such as 2
            // or -1) gives AB. A round trip therefore keeps PulseDir and AB unchanged.
            switch (n)
            {
                case 0:
                    return HandwheelModes.PulseDir;
                case 1:
                    return HandwheelModes.AB;
                default:
                    return HandwheelModes.AB;
            }
        }
    }
}
