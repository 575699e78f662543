/*
 * Reuses everything from MotionControllerSetDMC3x00 for the DMC3400 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC3400 : MotionControllerSetDMC3x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC3400 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC3400.
            get { return base.MotionController as MotionControllerDMC3400; }
        }

        public MotionControllerSetDMC3400(MotionControllerDMC3400 motion)
            : base(motion)
        {

        }
    }
}
