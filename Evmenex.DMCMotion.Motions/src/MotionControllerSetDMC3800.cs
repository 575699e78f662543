/*
 * Settings object for a DMC3800 card, inheriting all its behaviour from
 * MotionControllerSetDMC3x00.
 */
using System;
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    [Serializable]
    public class MotionControllerSetDMC3800 : MotionControllerSetDMC3x00
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerDMC3800 MotionController
        {
            // Re-types the base reference with as, giving null if it holds another controller
            // type.
            get { return base.MotionController as MotionControllerDMC3800; }
        }

        public MotionControllerSetDMC3800(MotionControllerDMC3800 motion)
            : base(motion)
        {

        }
    }
}
