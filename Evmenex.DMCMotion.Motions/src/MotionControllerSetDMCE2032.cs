using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMCE2032 : MotionControllerSetLTDMC
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMCE2032 MotionController
        {
            // Cast with as, so this returns null if the base holds a controller of another type.
            get { return base.MotionController as MotionControllerDMCE2032; }
        }

        public MotionControllerSetDMCE2032(MotionControllerDMCE2032 motion)
            : base(motion)
        {

        }
    }
}
