/*
 * Reuses everything from MotionControllerSetDMC5x00 for the DMC5800 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC5800 : MotionControllerSetDMC5x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC5800 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC5800.
            get { return base.MotionController as MotionControllerDMC5800; }
        }

        public MotionControllerSetDMC5800(MotionControllerDMC5800 motion)
            : base(motion)
        {

        }
    }
}
