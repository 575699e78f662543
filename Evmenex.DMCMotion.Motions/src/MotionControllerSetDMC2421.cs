/*
 * Reuses everything from MotionControllerSetDMC3x00 for the DMC2421 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC2421 : MotionControllerSetDMC3x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC2421 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC2421.
            get { return base.MotionController as MotionControllerDMC2421; }
        }

        public MotionControllerSetDMC2421(MotionControllerDMC2421 motion)
            : base(motion)
        {

        }
    }
}
