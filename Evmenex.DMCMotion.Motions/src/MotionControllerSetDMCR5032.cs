using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMCR5032 : MotionControllerSetLTDMC
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMCR5032 MotionController
        {
            // Cast with as, so this returns null if the base holds a controller of another type.
            get { return base.MotionController as MotionControllerDMCR5032; }
        }

        public MotionControllerSetDMCR5032(MotionControllerDMCR5032 motion)
            : base(motion)
        {

        }
    }
}
