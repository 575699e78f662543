/*
 * Settings object for a DMC5400 card, taking all its behaviour from MotionControllerSetDMC5x00.
 */
using System;
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC5400 : MotionControllerSetDMC5x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC5400 MotionController
        {
            // Narrows the base reference with as, yielding null if the stored controller is not a
            // DMC5400.
            get { return base.MotionController as MotionControllerDMC5400; }
        }

        public MotionControllerSetDMC5400(MotionControllerDMC5400 motion)
            : base(motion)
        {

        }
    }
}
