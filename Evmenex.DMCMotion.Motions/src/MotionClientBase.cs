using System;
using System.Text;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 运动控制卡通讯客户端基类: logs every driver call to MotionControllerContext and tells the
    /// controller through ErrorDisconnect when a call has lost the link to the card.
    /// </summary>
    public abstract class MotionClientBase
    {
        /// <summary>
        /// 通讯断开事件, raised when a call returned a timeout code and the link probe confirms it.
        /// </summary>
        public event EventHandler ErrorDisconnect;

        protected void OnErrorDisconnect()
        {
            if (ErrorDisconnect != null)
                ErrorDisconnect(this, EventArgs.Empty);
        }

        private bool _IsConnected = false;
        /// <summary>
        /// 连接状态, kept in step by MotionControllerBase.IsConnected.
        /// </summary>
        public bool IsConnected
        {
            get { return _IsConnected; }
            set { _IsConnected = value; }
        }

        /// <summary>
        /// 是否为超时错误码
        /// </summary>
        protected virtual bool IsTimeoutCode(int code)
        {
            return false;
        }

        /// <summary>
        /// 检查通讯是否超时, true when the link is lost.
        /// </summary>
        public virtual bool CheckTimeout()
        {
            return !IsConnected;
        }

        /// <summary>
        /// 检查连接
        /// </summary>
        protected bool CheckConnect()
        {
            return IsConnected;
        }

        /// <summary>
        /// 0 means the call succeeded. A timeout code on a connected client is checked with
        /// CheckTimeout, and a lost link raises ErrorDisconnect.
        /// </summary>
        protected bool IsOk(int result)
        {
            if (result == 0)
                return true;

            if (IsConnected && IsTimeoutCode(result) && CheckTimeout())
                OnErrorDisconnect();
            return false;
        }

        /// <summary>
        /// 输出函数调用记录: "name(arg1,arg2,...)=result", flagged as an error when result is not 0.
        /// </summary>
        protected void OutputMethodCall(string func, short result, object[] args)
        {
            MotionControllerContext.OutputMessage(FormatMethodCall(func, result, args), result != 0);
        }

        /// <summary>
        /// 输出函数调用记录, for calls whose return value is data rather than a status: never
        /// flagged as an error.
        /// </summary>
        protected void OutputMethodCallNoReuslt(string func, short result, object[] args)
        {
            MotionControllerContext.OutputMessage(FormatMethodCall(func, result, args), false);
        }

        private static string FormatMethodCall(string func, short result, object[] args)
        {
            StringBuilder builder = new StringBuilder();
            builder.Append(func);
            builder.Append("(");
            if (args != null)
            {
                for (int i = 0; i < args.Length; i++)
                {
                    if (i > 0)
                        builder.Append(",");
                    builder.Append(ArgToString(args[i]));
                }
            }
            builder.AppendFormat(")={0}", result);
            return builder.ToString();
        }

        private static string ArgToString(object arg)
        {
            if (arg == null)
                return "null";
            Array array = arg as Array;
            if (array == null)
                return arg.ToString();

            // Large buffers (memory-file uploads hold megabytes) show their first elements only.
            StringBuilder builder = new StringBuilder("[");
            for (int i = 0; i < Math.Min(array.Length, 16); i++)
            {
                if (i > 0)
                    builder.Append(",");
                builder.Append(array.GetValue(i));
            }
            if (array.Length > 16)
                builder.AppendFormat(",...({0})", array.Length);
            builder.Append("]");
            return builder.ToString();
        }
    }
}
