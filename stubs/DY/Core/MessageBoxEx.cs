// Stand-in for the DY.Core library's message boxes: plain Windows Forms message boxes.
using System.Windows.Forms;

namespace DY.Core.Forms
{
    public static class MessageBoxEx
    {
        public static void ShowErrorMessage(string msg)
        {
            MessageBox.Show(msg, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        public static void ShowSystemMessage(string msg)
        {
            MessageBox.Show(msg, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public static bool ShowSystemQuestion(string msg)
        {
            return MessageBox.Show(msg, "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }
    }
}
