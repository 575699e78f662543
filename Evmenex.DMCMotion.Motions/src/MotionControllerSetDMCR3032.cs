using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMCR3032 : MotionControllerSetLTDMC
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMCR3032 MotionController
        {
            // Cast with as, so this returns null if the base holds a controller of another type.
            get { return base.MotionController as MotionControllerDMCR3032; }
        }

        public MotionControllerSetDMCR3032(MotionControllerDMCR3032 motion)
            : base(motion)
        {

        }
    }
}
