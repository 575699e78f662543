using System;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 运动控制上下文: holds the one card manager of the program and passes every log line of the
    /// cards and the driver calls on to the MessageOutput subscribers.
    /// </summary>
    public static class MotionControllerContext
    {
        private static MotionControllerManager _Manager = new MotionControllerManager();
        /// <summary>
        /// 控制卡管理器
        /// </summary>
        public static MotionControllerManager Manager
        {
            get { return _Manager; }
        }

        /// <summary>
        /// 输出消息事件, raised with a MessageOutputEventArgs.
        /// </summary>
        public static event EventHandler MessageOutput;

        /// <summary>
        /// 触发输出消息事件
        /// </summary>
        public static void OnMessageOutput(string msg, bool iserror)
        {
            EventHandler handler = MessageOutput;
            if (handler != null)
                handler(null, new MessageOutputEventArgs(msg, iserror));
        }

        /// <summary>
        /// 输出消息
        /// </summary>
        public static void OutputMessage(string msg, bool iserror)
        {
            OnMessageOutput(msg, iserror);
        }
    }
}
