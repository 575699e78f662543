/*
 * Static wrappers that show fixed message boxes through MessageBoxEx. Failure texts go through
 * ShowErrorMessage and success texts go through ShowSystemMessage, so each canned dialog uses one
 * of these two styles.
 */
using DY.Core.Forms;

namespace Evmenex.DMCMotion.Util
{
    public class FormHelper
    {
        public static void ShowErrorMessage(string msg)
        {
            MessageBoxEx.ShowErrorMessage(msg);
        }
        public static void ShowSystemMessage(string msg)
        {
            MessageBoxEx.ShowSystemMessage(msg);
        }

        /// <summary>
        /// Shown as an error when an action needs a control card but none is selected.
        /// </summary>
        public static void ShowNeedConnectDialog()
        {
            ShowErrorMessage("请选择控制卡!");
        }

        public static void ShowUnsupportDialog()
        {
            ShowErrorMessage("当前控制卡不支持该功能!");
        }

        /// <summary>
        /// Success notices use the system message style rather than the error style.
        /// </summary>
        public static void ShowDownloadSuccessDialog()
        {
            ShowSystemMessage("下载成功!");
        }

        public static void ShowDownloadFailedDialog()
        {
            ShowErrorMessage("下载失败!");
        }

        public static void ShowUploadSuccessDialog()
        {
            ShowSystemMessage("上传成功!");
        }

        public static void ShowUploadFailedDialog()
        {
            ShowErrorMessage("上传失败!");
        }
    }
}
