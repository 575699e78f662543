using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMCE5016 : MotionControllerSetLTDMC
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMCE5016 MotionController
        {
            // Cast with as, so this returns null if the base holds a controller of another type.
            get { return base.MotionController as MotionControllerDMCE5016; }
        }

        public MotionControllerSetDMCE5016(MotionControllerDMCE5016 motion)
            : base(motion)
        {

        }
    }
}
