/*
 * Reuses everything from MotionControllerSetDMC3x00 for the DMC3600 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC3600 : MotionControllerSetDMC3x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC3600 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC3600.
            get { return base.MotionController as MotionControllerDMC3600; }
        }

        public MotionControllerSetDMC3600(MotionControllerDMC3600 motion)
            : base(motion)
        {

        }
    }
}
