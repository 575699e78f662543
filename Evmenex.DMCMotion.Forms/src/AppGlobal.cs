/*
 * A static instance is created with the type and handed out by Instance; string lookup comes from
 * the base class.
 */
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 窗体部分的全局对象, 字符串查找来自AppGlobalBase
    /// </summary>
    internal class AppGlobal : AppGlobalBase
    {
        private static AppGlobal _Instance = new AppGlobal();

        public static AppGlobal Instance
        {
            get
            {
                return _Instance;
            }
        }

        public AppGlobal()
        {

        }
    }
}
