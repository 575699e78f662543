/*
 * Fills in the capability defaults for the DMC5-0 family inside a protected constructor that runs
 * after the LTDMC base constructor, so each model subclass inherits them and may overwrite any of
 * them afterwards. The LTDMC axis and liner methods read these features to choose which card call
 * to make, so a change here changes their branches for every model in the family.
 */
using Evmenex.DMCMotion.Motions.Properties;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// <para>DMC5-0-XXX</para>
    /// </summary>
    public class MotionControllerDMC5x00 : MotionControllerLTDMC
    {
        /// <summary>
        /// Protected, so only model subclasses construct it. These are family defaults that a model
        /// may overwrite after base() returns, as DMC5400 does for the AD, DA and latch counts. The
        /// family differs from DMC3x00 in its encoder inputs and PWM outputs.
        /// </summary>
        protected MotionControllerDMC5x00(int id) : base(id)
        {
            ControllerFeature.Appearance = Resources.DMC3800;

            // With Pulse alone, the LTDMC axis methods take their pulse calls and cast positions
            // to whole pulses, so a target of 10.5 is sent as 10.
            AxisFeature.SupportPositionMode = MotionControllerPositionModes.Pulse;
            AxisFeature.AxisIOInStatusType = MotionControllerAxisIOInStatusTypes.ALM
                                             | MotionControllerAxisIOInStatusTypes.PEL
                                             | MotionControllerAxisIOInStatusTypes.MEL
                                             | MotionControllerAxisIOInStatusTypes.ORG
                                             | MotionControllerAxisIOInStatusTypes.EZ
                                             | MotionControllerAxisIOInStatusTypes.INP
                                             | MotionControllerAxisIOInStatusTypes.ERC
                                             | MotionControllerAxisIOInStatusTypes.LTC;

            // Single makes LinerPause and LinerStop issue the coordinated stop call rather than
            // the buffered list calls, and GetLinerProfile skips its Buffer-only reads.
            LinerFeature.LinerModes = LinerModes.Single;
            LinerFeature.LinerSingleTypes = LinerTypes.Line
                                            | LinerTypes.END;

            EncoderFeature.Enabled = true;

            PWMFeature.Enabled = true;
            PWMFeature.Num = 2;

            IOFeature.InNum = 16;
            IOFeature.OutNum = 16;

            // The channel count and the -10 to 10 range are set even though AD is off, so a model
            // that only switches Enabled on gets two channels with this range.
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

            CompareFeature.Enabled = true;
            Compare2DFeature.Enabled = true;
            CompareHFeature.Enabled = true;

            HandwheelFeature.Enabled = true;
            HandwheelFeature.HandwheelEncoderVisible = true;

            TraceFeature.Enabled = true;
            TraceFeature.TraceFileFeedbackDataEnabled = true;
            TraceFeature.TraceFileType = FeatureTrace.TraceFileTypes.AxisNumDynamic;
            TraceFeature.TracePositionCompareEnabled = true;
            TraceFeature.TraceSourceEnabled = false;
        }
    }
}
