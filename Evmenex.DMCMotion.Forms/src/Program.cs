using System;
using System.Globalization;
using System.Windows.Forms;
using DY.Core.Localization;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms
{
    static class Program
    {
        /// <summary>
        /// 应用程序的主入口点
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            MotionContext.Init();
            SetCulture();

            Application.Run(new MainForm());
        }

        /// <summary>
        /// The language chosen in MotionLanguageForm takes effect from the next start; none chosen is Chinese.
        /// </summary>
        static void SetCulture()
        {
            AppGlobalBase.AppCulture = new CultureInfo(MotionContext.IsLanguageCN ? "zh-CN" : MotionContext.Config.CultureName);
            AppGlobalBase.SetCurrentCulture();
        }
    }
}
