namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// EtherCAT bus card. The card itself carries no axes (LocalAxisNum 0); Init adds the bus axes
    /// and IO, and the EtherCAT flag turns firmware update, cold reset and homing to the bus calls.
    /// </summary>
    public class MotionControllerDMCE2032 : MotionControllerLTDMC
    {
        public MotionControllerDMCE2032(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "";
            ControllerFeature.ModelName = "DMC-E2032";
            ControllerFeature.ModelId = 0x2032;
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMCR3032;
            ControllerFeature.CardVersionDisplay = 16;
            ControllerFeature.LocalAxisNum = 0;                                     //本卡轴数
            ControllerFeature.LocalIOInNum = 16;                                    //本卡输入端口数
            ControllerFeature.LocalIOOutNum = 16;                                   //本卡输出端口数
            SystemFeature.ProgressEnabled = true;
            AxisFeature.SupportPositionMode = MotionControllerPositionModes.Unit;
            //IO
            IOFeature.InNum = 16;
            IOFeature.OutNum = 16;
            //HardwareTiming
            LTCFeature.Enabled = true;
            LTCFeature.LTCNum = 2;
            //CompareHardware
            CompareHFeature.Enabled = true;
            CompareHFeature.CompareHNum = 2;
            //Gear
            GearFeature.Enabled = true;
            //Trace
            TraceFeature.Enabled = true;
            TraceFeature.TraceFileFeedbackDataEnabled = true;
            TraceFeature.TraceFileType = MotionControllerBase.FeatureTrace.TraceFileTypes.AxisNumDynamic;
            TraceFeature.TracePositionCompareEnabled = true;
            TraceFeature.TraceSourceEnabled = false;
            //EtherCAT
            EtherCATFeature.Enabled = true;
            //RTEX
            RTEXFeature.Enabled = false;
            MotionControllerSet = new MotionControllerSetDMCE2032(this);
        }
    }
}
