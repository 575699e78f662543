/*
 * Reuses everything from MotionControllerSetDMC3x00 for the DMC3410 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC3410 : MotionControllerSetDMC3x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC3410 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC3410.
            get { return base.MotionController as MotionControllerDMC3410; }
        }

        public MotionControllerSetDMC3410(MotionControllerDMC3410 motion)
            : base(motion)
        {

        }
    }
}
