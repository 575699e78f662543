/*
 * Immutable event data for one log line: the message text and whether it is an error, both fixed
 * by the constructor.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 输出消息事件参数
    /// </summary>
    public class MessageOutputEventArgs : EventArgs
    {
        private readonly string _Message = null;
        /// <summary>
        /// 消息内容
        /// </summary>
        public string Message
        {
            get { return _Message; }
        }

        private readonly bool _IsError = false;
        /// <summary>
        /// 是否为错误消息
        /// </summary>
        public bool IsError
        {
            get { return _IsError; }
        }

        public MessageOutputEventArgs(string message, bool iserror)
        {
            _Message = message;
            _IsError = iserror;
        }
    }
}
