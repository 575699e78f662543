/*
 * Shared settings base for the 3x00 family. It narrows the controller reference to
 * MotionControllerDMC3x00, and in Init it switches off a group of axis, homing, limit and velocity
 * settings after the LTDMC base has prepared them.
 */
using System;
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC3x00 : MotionControllerSetLTDMC
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC3x00 MotionController
        {
            get { return base.MotionController as MotionControllerDMC3x00; }
        }

        /// <summary>
        /// Protected, so only model-specific settings classes can construct it.
        /// </summary>
        protected MotionControllerSetDMC3x00(MotionControllerDMC3x00 motion)
            : base(motion)
        {

        }

        public override void Init()
        {
            // Base initialisation comes first so the Enabled values below override anything it
            // assigns; calling it last could switch them back.
            base.Init();
            //轴属性
            SetEquiv.Enabled = false;
            SetBacklash.Enabled = false;
            //HOME
            SetHomeSpeedMode.Enabled = true;
            // Among the homing settings, only the speed mode stays enabled.
            SetHomeSpeed.Enabled = false;
            SetHomeLowSpeed.Enabled = false;
            SetHomeHighSpeed.Enabled = false;
            SetHomeAcc.Enabled = false;
            SetHomeDec.Enabled = false;
            SetHomeLatchSource.Enabled = false;
            //EL
            SetSoftELEncode.Enabled = false;
            SetEncodeReverse.Enabled = false;
            //VAction
            SetVStartSpeed.Enabled = false;
            SetVSpeed.Enabled = false;
            SetVEndSpeed.Enabled = false;
            SetVAcc.Enabled = false;
            SetVDec.Enabled = false;
            SetVSCurve.Enabled = false;
            SetVSCurveEnabled.Enabled = false;
            SetVDec.Enabled = false;
            SetDecStopTime.Enabled = false;
        }
    }
}
