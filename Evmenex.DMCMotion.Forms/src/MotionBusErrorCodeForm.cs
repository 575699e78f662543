/*
 * Shows a bus error message and lets the user clear that error on the card. The caller sets
 * ErrorString, Motion, BusType and BusPort before showing the dialog. Load copies ErrorString into
 * the read-only box. The clear button sends the clear command for the chosen bus and port, and the
 * dialog closes with OK only when that command succeeds. The close button, or Esc, returns Cancel.
 */
using System;
using System.Windows.Forms;
using DY.Core.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 总线错误码窗口
    /// </summary>
    public partial class MotionBusErrorCodeForm : Form
    {
        /// <summary>
        /// 错误信息
        /// </summary>
        public string ErrorString { get; set; }

        /// <summary>
        /// 控制卡
        /// </summary>
        public MotionControllerBase Motion { get; set; }

        /// <summary>
        /// 总线类型
        /// </summary>
        public BusTypes BusType { get; set; }

        /// <summary>
        /// 总线端口
        /// </summary>
        public int BusPort { get; set; }

        public MotionBusErrorCodeForm()
        {
            InitializeComponent();
            // Replaces the designer's button and title texts with the strings looked up under
            // these keys.
            this.button_clear.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionBusErrorCodeForm_2", "清除错误");
            this.button_close.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionBusErrorCodeForm_3", "关闭");
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionBusErrorCodeForm_4", "总线错误");
        }

        private void MotionBusErrorCodeForm_Load(object sender, EventArgs e)
        {
            // ErrorString is read only here, so it must be set before the dialog is shown, and
            // later changes are not displayed.
            textBox_error.Text = ErrorString;
        }

        /// <summary>
        /// 清除总线错误
        /// </summary>
        private void button_clear_Click(object sender, EventArgs e)
        {
            // Without a card the button does nothing and the dialog stays open.
            if (Motion == null) return;
            MotionControllerResult result;
            // Any BusType other than RTEX is sent to the EtherCAT clear command.
            if (BusType == BusTypes.RTEX)
            {
                result = Motion.RTEXClearErrorCode(BusPort);
            }
            else
            {
                result = Motion.EtherCATClearErrorCode(BusPort);
            }
            // On failure the dialog stays open, so the user can retry or close it.
            if (result != MotionControllerResult.Success)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionBusErrorCodeForm_1", "清除总线错误失败!"));
                return;
            }
            // OK tells the caller that the bus error was cleared.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void button_close_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
