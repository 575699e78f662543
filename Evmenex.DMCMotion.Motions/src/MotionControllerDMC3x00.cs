/*
 * Sets up the feature defaults shared by the DMC3x00 pulse-output cards and maps handwheel encoder
 * channels onto the encoder numbers that follow the axis encoders. Derived model constructors run
 * after this one and override what differs, such as axis count and appearance. The handwheel
 * methods read AxisFeature.AxisNum at call time, so they use the count the derived model set.
 */
using Evmenex.DMCMotion.Motions.Properties;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// <para>DMC3-0-XXX</para>
    /// <para>2016-09-06: V1.2.0</para>
    /// </summary>
    public class MotionControllerDMC3x00 : MotionControllerLTDMC
    {
        /// <summary>
        /// Protected, so only model classes such as the DMC3800 construct it. The input-status
        /// flags are combined with bitwise OR, so AxisIOInStatusType advertises all eight listed
        /// types at once.
        /// </summary>
        protected MotionControllerDMC3x00(int id) : base(id)
        {
            ControllerFeature.Appearance = Resources.DMC3800;

            AxisFeature.SupportPositionMode = MotionControllerPositionModes.Pulse;
            AxisFeature.AxisIOInStatusType = MotionControllerAxisIOInStatusTypes.ALM
                                             | MotionControllerAxisIOInStatusTypes.PEL
                                             | MotionControllerAxisIOInStatusTypes.MEL
                                             | MotionControllerAxisIOInStatusTypes.ORG
                                             | MotionControllerAxisIOInStatusTypes.EZ
                                             | MotionControllerAxisIOInStatusTypes.INP
                                             | MotionControllerAxisIOInStatusTypes.ERC
                                             | MotionControllerAxisIOInStatusTypes.LTC;

            LinerFeature.LinerModes = LinerModes.Single;
            LinerFeature.LinerSingleTypes = LinerTypes.Line
                                            | LinerTypes.END;

            // PWM, AD and DA stay disabled here, yet their channel counts and voltage ranges are
            // still filled in.
            PWMFeature.Enabled = false;
            PWMFeature.Num = 2;

            IOFeature.InNum = 16;
            IOFeature.OutNum = 16;

            ADFeature.Enabled = false;
            ADFeature.Num = 2;
            ADFeature.Max = 10.0;
            ADFeature.Min = -10.0;

            DAFeature.Enabled = false;
            DAFeature.Num = 2;
            DAFeature.Max = 10.0;
            DAFeature.Min = -10.0;

            LTCFeature.Enabled = true;
            LTCFeature.LTCNum = 2;

            SoftLTCFeature.Enabled = false;
            SoftLTCFeature.LTCNum = 16;

            HomeLatchFeature.Enabled = true;

            EZLatchFeature.Enabled = false;

            // 一定要打开，不打开会导致值问题
            CompareFeature.Enabled = true;
            Compare2DFeature.Enabled = true;
            CompareHFeature.Enabled = true;

            HandwheelFeature.Enabled = true;
            HandwheelFeature.HandwheelEncoderVisible = true;

            TraceFeature.Enabled = true;
            TraceFeature.TraceFileFeedbackDataEnabled = true;
            // Trace files size themselves by axis count, and compare positions are traced while
            // the trace source is left off.
            TraceFeature.TraceFileType = FeatureTrace.TraceFileTypes.AxisNumDynamic;
            TraceFeature.TracePositionCompareEnabled = true;
            TraceFeature.TraceSourceEnabled = false;
        }

        #region Handerwheel regions

        public override MotionControllerResult HandwheelSetEncoder(int ch, int pos)
        {
            // Handwheel channels follow the model's axis encoders: on an eight-axis card channel 0
            // is encoder 8, on a four-axis card encoder 4.
            return SetEncoderPosition(AxisFeature.AxisNum + ch, pos);
        }

        /// <summary>
        /// Reads the position as a double through the axis encoder path, then casts to int, which
        /// truncates toward zero: 12.7 becomes 12 and -12.7 becomes -12. pos is assigned even when
        /// r reports a failure.
        /// </summary>
        public override MotionControllerResult HandwheelGetEncoder(int ch, ref int pos)
        {
            double @out = 0;
            MotionControllerResult r = GetEncoderPosition(AxisFeature.AxisNum + ch, ref @out);
            pos = (int) (@out);
            return r;
        }

        #endregion
    }
}
