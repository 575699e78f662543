/*
 * Reuses everything from MotionControllerSetDMC3x00 for the DMC3C00 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC3C00 : MotionControllerSetDMC3x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC3C00 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC3C00.
            get { return base.MotionController as MotionControllerDMC3C00; }
        }

        public MotionControllerSetDMC3C00(MotionControllerDMC3C00 motion)
            : base(motion)
        {

        }
    }
}
