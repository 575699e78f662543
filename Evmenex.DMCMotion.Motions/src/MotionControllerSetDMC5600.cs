/*
 * Reuses everything from MotionControllerSetDMC5x00 for the DMC5600 card, only retyping
 * MotionController.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC5600 : MotionControllerSetDMC5x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC5600 MotionController
        {
            // as gives null, not an exception, if the stored card isn't a DMC5600.
            get { return base.MotionController as MotionControllerDMC5600; }
        }

        public MotionControllerSetDMC5600(MotionControllerDMC5600 motion)
            : base(motion)
        {

        }
    }
}
