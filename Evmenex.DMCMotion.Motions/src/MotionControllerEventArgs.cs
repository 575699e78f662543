/*
 * Event data carrying one motion controller, fixed at construction and read-only afterwards, as
 * passed with ConnectStateChanged.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    public class MotionControllerEventArgs : EventArgs
    {
        private readonly MotionControllerBase _Motion = null;
        public MotionControllerBase Motion
        {
            get { return _Motion; }
        }

        public MotionControllerEventArgs(MotionControllerBase motion)
        {
            _Motion = motion;
        }
    }
}
