/*
 * Reuses everything from MotionControllerSetDMC5x00 for the DMC5C00 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC5C00 : MotionControllerSetDMC5x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC5C00 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC5C00.
            get { return base.MotionController as MotionControllerDMC5C00; }
        }

        public MotionControllerSetDMC5C00(MotionControllerDMC5C00 motion)
            : base(motion)
        {

        }
    }
}
