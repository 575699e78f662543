// Stand-in for the DY.Core library's message boxes: plain Windows Forms message boxes, titled in the
// chosen language (AppGlobalBase.AppCulture): Chinese for zh or none chosen, English for any other.
using System.Windows.Forms;
using DY.Core.Localization;

namespace DY.Core.Forms
{
    public static class MessageBoxEx
    {
        public static void ShowErrorMessage(string msg)
        {
            MessageBox.Show(msg, Title("错误", "Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        public static void ShowSystemMessage(string msg)
        {
            MessageBox.Show(msg, Title("提示", "Information"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public static bool ShowSystemQuestion(string msg)
        {
            return MessageBox.Show(msg, Title("提示", "Information"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        private static string Title(string zh, string en)
        {
            return AppGlobalBase.AppCulture == null || AppGlobalBase.AppCulture.TwoLetterISOLanguageName == "zh" ? zh : en;
        }
    }
}
