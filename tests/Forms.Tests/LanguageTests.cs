using System;
using System.Globalization;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DY.Core.Localization;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms;
using Evmenex.DMCMotion.Motions;
using Xunit;

namespace Forms.Tests
{
    /// <summary>
    /// The language choice (其他 → 语言): the main window started under the culture the program takes
    /// from the saved choice.
    /// </summary>
    [Collection("SimulatedCards")]
    public class LanguageTests
    {
        [Fact]
        public void EnglishChosenGivesEnglishTexts_NoneChosenGivesChinese()
        {
            if (MotionContext.Config == null) MotionContext.Init();
            string saved = MotionContext.Config.CultureName;
            CultureInfo ui = Thread.CurrentThread.CurrentUICulture, current = Thread.CurrentThread.CurrentCulture;
            try
            {
                MotionContext.Config.CultureName = "";
                // As on an English machine: none chosen must not fall back to the machine's language.
                Thread.CurrentThread.CurrentCulture = Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US");
                Assert.Equal(new[] { "刷新", "控制卡数:4" }, MainWindowTexts());
                // What the language window saves for English.
                MotionContext.Config.CultureName = "en-US";
                Assert.Equal(new[] { "Refresh", "Cards: 4" }, MainWindowTexts());
            }
            finally
            {
                MotionContext.Config.CultureName = saved;
                AppGlobalBase.AppCulture = null;
                Thread.CurrentThread.CurrentUICulture = ui;
                Thread.CurrentThread.CurrentCulture = current;
            }
        }

        /// <summary>
        /// Starts the main window as Program.Main does and returns a designer text (refresh button)
        /// and a GetString text (card count in the status bar) once it has scanned the cards.
        /// </summary>
        private static string[] MainWindowTexts()
        {
            typeof(MainForm).Assembly.GetType("Evmenex.DMCMotion.Forms.Program")
                .GetMethod("SetCulture", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            MotionContext.Config.OutputFormShow = false;
            MainForm main = new MainForm();
            try
            {
                main.Show();
                Button refresh = (Button)main.Controls.Find("button_refresh", true)[0];
                ListView list = (ListView)main.Controls.Find("listView_dev", true)[0];
                DateTime end = DateTime.Now.AddSeconds(20);
                while (list.Items.Count == 0 || !refresh.Enabled)
                {
                    Assert.True(DateTime.Now < end, "timed out");
                    Application.DoEvents();
                    Thread.Sleep(20);
                }
                StatusStrip status = (StatusStrip)main.Controls.Find("statusStrip1", true)[0];
                return new[] { refresh.Text, status.Items["toolStripStatusLabel_num"].Text };
            }
            finally
            {
                main.Close();
                main.Dispose();
                MotionControllerContext.Manager.Init();
            }
        }
    }
}
