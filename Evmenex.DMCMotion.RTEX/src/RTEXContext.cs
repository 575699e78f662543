/*
 * Holds static state shared by the RTEX configuration code: the controller and window that
 * RTEXConfigForm sets, the configuration loaded on first use from a fixed path, and two events the
 * form raises around a download. Access is not synchronised.
 */
using System;
using System.IO;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.RTEX.Env;

namespace Evmenex.DMCMotion.RTEX
{
    /// <summary>
    /// RTEX总线配置的共享状态.RTEXConfigForm打开时设置Motion和ConfigForm.
    /// </summary>
    public static class RTEXContext
    {
        /// <summary>
        /// 请求热复位控制卡(配置下载之后)
        /// </summary>
        public static event EventHandler SystemReset;
        /// <summary>
        /// 配置下载之前,用于关闭使用控制卡的窗口
        /// </summary>
        public static event EventHandler ConfigDownloadBefore;

        /// <summary>
        /// 正在配置的控制卡
        /// </summary>
        public static MotionControllerBase Motion
        {
            get { return _Motion; }
            internal set { _Motion = value; }
        }
        /// <summary>
        /// 当前打开的配置窗口
        /// </summary>
        public static RTEXConfigForm ConfigForm
        {
            get { return _ConfigForm; }
            internal set { _ConfigForm = value; }
        }
        /// <summary>
        /// 总线配置,第一次使用时从ConfigPath加载
        /// </summary>
        public static RTEXConfig Config
        {
            get
            {
                // The loaded object is cached; if RTEXConfig.Load returns null, the next access
                // tries the file again.
                if (_Config == null)
                {
                    _Config = RTEXConfig.Load(ConfigPath);
                }
                return _Config;
            }
        }
        /// <summary>
        /// 配置文件路径:程序目录下RTEX\RTEXConfig.xml
        /// </summary>
        public static string ConfigPath
        {
            // Rebuilt from the application base directory on every call: a base directory D gives
            // D\RTEX\RTEXConfig.xml.
            get { return Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RTEX"), "RTEXConfig.xml"); }
        }
        private static MotionControllerBase _Motion = null;
        private static RTEXConfigForm _ConfigForm = null;
        private static RTEXConfig _Config = null;

        /// <summary>
        /// 保存配置
        /// </summary>
        public static bool SaveConfig()
        {
            // Goes through Config, so saving before any access first loads the file and then
            // writes that object back.
            return Config.Save(ConfigPath);
        }

        internal static void OnSystemReset(object sender)
        {
            // The null check skips raising with no subscribers; handlers run synchronously on the
            // caller's thread, before the caller continues.
            if (SystemReset != null)
                SystemReset(sender, EventArgs.Empty);
        }

        internal static void OnConfigDownloadBefore(object sender)
        {
            if (ConfigDownloadBefore != null)
                ConfigDownloadBefore(sender, EventArgs.Empty);
        }
    }
}
