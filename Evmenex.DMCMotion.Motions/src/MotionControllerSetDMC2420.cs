/*
 * Reuses everything from MotionControllerSetDMC3x00 for the DMC2420 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC2420 : MotionControllerSetDMC3x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC2420 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC2420.
            get { return base.MotionController as MotionControllerDMC2420; }
        }

        public MotionControllerSetDMC2420(MotionControllerDMC2420 motion)
            : base(motion)
        {

        }
    }
}
