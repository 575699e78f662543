/*
 * Yes/no dialog shown after a bus scan. OK closes it with DialogResult.OK and the cancel button
 * closes it with Cancel; the caller acts on that result, and the form itself downloads nothing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 扫描完成后询问是否立即下载配置
    /// </summary>
    public class ScanDeviceDownloadForm : Form
    {
        private Label label1;
        private Button button_ok;
        private Button button_cancel;

        public ScanDeviceDownloadForm()
        {
            InitializeComponent();
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
            Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            this.SuspendLayout();
            this.label1.Location = new Point(12, 15);
            this.label1.Size = new Size(300, 40);
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceDownloadForm_1", "扫描完成,是否立即下载配置到控制卡?");
            this.button_ok.Location = new Point(156, 62);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceDownloadForm_2", "下载");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(237, 62);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceDownloadForm_3", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.ClientSize = new Size(324, 99);
            this.Controls.AddRange(new Control[] { this.label1, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceDownloadForm_4", "下载配置");
            this.ResumeLayout(false);
        }
    }
}
