/*
 * Upgrades a motion card's firmware from a chosen file without freezing the window. The update
 * button disables all three buttons, starts timer1 and launches a background thread that calls
 * FirmwareUpdate, while each timer tick asks the card for its progress. When the download returns,
 * the thread hands the outcome back to the UI thread, which stops the timer, reports success or
 * failure and re-enables the buttons. _IsUpdating is raised on the click and cleared in that
 * hand-back, and FormClosing reads it to refuse closing in between.
 */
using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 固件升级窗口
    /// </summary>
    public partial class MotionFirmwareUpdateForm : Form
    {
        /// <summary>
        /// Stays null if the form was built without a controller; then the title keeps its plain
        /// text and the update button does nothing.
        /// </summary>
        private MotionControllerBase _Motion = null;

        /// <summary>
        /// 是否正在升级
        /// </summary>
        private bool _IsUpdating = false;

        public MotionFirmwareUpdateForm(MotionControllerBase motion)
        {
            InitializeComponent();
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_7", "固件文件:");
            this.button_browse.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_8", "浏览...");
            this.button_update.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_9", "升级");
            this.button_close.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_10", "关闭");
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_11", "固件升级");
            _Motion = motion;
        }

        private void MotionFirmwareUpdateForm_Load(object sender, EventArgs e)
        {
            if (_Motion != null)
            {
                // The card's name is filled into the localized title, replacing the plain title
                // set in the constructor.
                this.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_1", "固件升级 {0}"), _Motion.Name);
            }
        }

        private void button_browse_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_2", "固件文件|*.*");
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                textBox_file.Text = dlg.FileName;
            }
        }

        /// <summary>
        /// 开始升级, 在工作线程中下载固件, 定时器读取进度
        /// </summary>
        private void button_update_Click(object sender, EventArgs e)
        {
            if (_Motion == null) return;
            // A blank or missing path only shows a prompt; no button is disabled and no thread
            // starts.
            string path = textBox_file.Text.Trim();
            if (!File.Exists(path))
            {
                label_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_3", "请选择固件文件!");
                return;
            }

            // The flag is raised before the thread starts, so closing is refused from the first
            // moment the download can run.
            _IsUpdating = true;
            button_update.Enabled = false;
            button_browse.Enabled = false;
            button_close.Enabled = false;
            progressBar1.Value = 0;
            label_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_4", "正在升级固件,请勿断电...");
            timer1.Start();

            Thread thread = new Thread(new ThreadStart(() =>
            {
                MotionControllerResult result = _Motion.FirmwareUpdate(path);
                try
                {
                    // Controls and the timer belong to the UI thread, so the outcome is applied
                    // through Invoke; if the form's handle is gone by then, Invoke throws and the
                    // exception is dropped, ending the thread quietly.
                    this.Invoke(new MethodInvoker(() =>
                    {
                        timer1.Stop();
                        _IsUpdating = false;
                        if (result == MotionControllerResult.Success)
                        {
                            progressBar1.Value = progressBar1.Maximum;
                            label_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_5", "固件升级成功,请重启控制卡!");
                        }
                        else
                        {
                            label_state.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionFirmwareUpdateForm_6", "固件升级失败:{0}"), result);
                        }
                        button_update.Enabled = true;
                        button_browse.Enabled = true;
                        button_close.Enabled = true;
                    }));
                }
                catch (Exception)
                {

                }
            }));
            // A background thread does not keep the process alive when the application exits.
            thread.IsBackground = true;
            thread.Start();
        }

        /// <summary>
        /// 读取升级进度
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            double progress = 0;
            // Runs on the UI thread while FirmwareUpdate is still running on the worker. The
            // reading is truncated and clamped to the bar's range: with a Maximum of 100, 103.6
            // shows as 100 and -2 as 0.
            if (_Motion.GetProgress(ref progress) == MotionControllerResult.Success)
            {
                progressBar1.Value = Math.Max(0, Math.Min(progressBar1.Maximum, (int)progress));
            }
        }

        private void button_close_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void MotionFirmwareUpdateForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The card must not be left half-written, so the window stays open until the download ends.
            e.Cancel = _IsUpdating;
        }
    }
}
