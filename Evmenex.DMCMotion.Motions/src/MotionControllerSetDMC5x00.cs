using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC5x00 : MotionControllerSetLTDMC
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC5x00 MotionController
        {
            // Cast with as, so this returns null if the base holds a controller of another type.
            get { return base.MotionController as MotionControllerDMC5x00; }
        }

        protected MotionControllerSetDMC5x00(MotionControllerDMC5x00 motion)
            : base(motion)
        {

        }
    }
}
