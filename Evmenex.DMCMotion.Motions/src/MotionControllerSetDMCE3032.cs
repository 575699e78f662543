using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMCE3032 : MotionControllerSetLTDMC
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMCE3032 MotionController
        {
            // Cast with as, so this returns null if the base holds a controller of another type.
            get { return base.MotionController as MotionControllerDMCE3032; }
        }

        public MotionControllerSetDMCE3032(MotionControllerDMCE3032 motion)
            : base(motion)
        {

        }
    }
}
