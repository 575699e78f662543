/*
 * Runs one bus scan on the connected controller and rebuilds the current device from the result.
 * OnShown queues Scan through BeginInvoke, so it runs after the Shown handling returns. On success
 * the form closes itself with OK. On failure, Fail shows the reason and enables the close button,
 * and the dialog stays open until the user closes it with Cancel. Both the controller and the
 * device come from EtherCATContext, and after an import its address, default and change
 * notifications are triggered.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using EcCore;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 扫描总线: the card scans its bus and returns the slaves found as ENI text (scan data);
    /// the current device is rebuilt from it. The form scans as soon as it is shown and closes
    /// with OK on success.
    /// </summary>
    public class ScanDeviceForm : Form
    {
        private Label label_state;
        private Button button_close;

        public ScanDeviceForm()
        {
            InitializeComponent();
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            this.BeginInvoke(new MethodInvoker(() =>
            {
                if (Scan())
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }));
        }

        /// <summary>
        /// Runs the scan; false (with the reason shown in the form and the error output) when the
        /// card fails or returns no bus.
        /// </summary>
        private bool Scan()
        {
            MotionControllerBase mc = EtherCATContext.Motion;
            EcDevice dev = EtherCATContext.Device;
            if (mc == null || dev == null)
            {
                return Fail(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_1", "控制卡未连接!"));
            }

            // Begin, read, count and end run in this order, and EndScan is reached even when the
            // read has failed, before any failure is reported.
            MotionControllerResult ret = mc.EtherCATBeginScan();
            if (ret != MotionControllerResult.Success)
            {
                return Fail(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_2", "启动扫描失败!"));
            }

            byte[] data = null;
            ret = mc.EtherCATReadScanData(ref data);
            int total = 0;
            // The return value is ignored; total is used only in the summary message, beside the
            // count of slaves actually imported.
            mc.EtherCATGetTotalSlaves(0, ref total);
            mc.EtherCATEndScan();

            // A null or empty buffer is handled like a failed read.
            if (ret != MotionControllerResult.Success || data == null || data.Length <= 0)
            {
                return Fail(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_3", "读取扫描数据失败!"));
            }

            // The engine imports ENI files, so the scan data goes through a temporary file.
            string file = Path.Combine(Path.GetTempPath(), string.Format("ecscan_{0}.xml", Guid.NewGuid().ToString("N")));
            // The finally block deletes the temporary file on success, on invalid data, and also
            // when writing or importing throws.
            try
            {
                File.WriteAllBytes(file, data);
                if (!dev.ImportEni(file))
                {
                    return Fail(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_4", "扫描数据无效!"));
                }
            }
            finally
            {
                File.Delete(file);
            }

            // These run only after a successful import; OnSlaveChanged is raised after the address
            // and default updates.
            EtherCATContext.UpdateAddress();
            EtherCATContext.UpdateDefault();
            EtherCATContext.OnSlaveChanged();
            EtherCATContext.OnMessageOutput(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_5", "扫描到从站{0}个(控制卡报告{1}个)"), dev.Slaves.Count, total));
            return true;
        }

        /// <summary>
        /// Common failure path. It returns false so callers can write return Fail(...), and it
        /// enables the close button, which the designer leaves disabled while scanning.
        /// </summary>
        private bool Fail(string msg)
        {
            label_state.Text = msg;
            button_close.Enabled = true;
            EtherCATContext.OnErrorOutput(msg);
            return false;
        }

        private void button_close_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void InitializeComponent()
        {
            this.label_state = new Label();
            this.button_close = new Button();
            this.SuspendLayout();
            this.label_state.Location = new Point(12, 15);
            this.label_state.Size = new Size(300, 40);
            this.label_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_6", "正在扫描总线,请等待...");
            this.label_state.Name = "label_state";
            this.button_close.Location = new Point(237, 62);
            this.button_close.Size = new Size(75, 25);
            this.button_close.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_7", "关闭");
            this.button_close.Name = "button_close";
            this.button_close.Enabled = false;
            this.button_close.Click += new EventHandler(this.button_close_Click);
            this.ClientSize = new Size(324, 99);
            this.Controls.AddRange(new Control[] { this.label_state, this.button_close });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.ScanDeviceForm_8", "扫描设备");
            this.ResumeLayout(false);
        }
    }
}
