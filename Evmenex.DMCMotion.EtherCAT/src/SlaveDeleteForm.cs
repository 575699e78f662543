/*
 * Confirmation dialog for deleting slaves: it only lists what would be removed and returns OK or
 * Cancel, and the deletion itself is left to the caller. With a null slave it lists every slave of
 * the current device; otherwise it lists the set returned by GetSlaveToRemove for that slave.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 删除从站确认: lists the slaves that go with the selected one, or every slave of the
    /// current device when no slave is given.
    /// </summary>
    public class SlaveDeleteForm : Form
    {
        private Label label1;
        private ListBox listBox_slaves;
        private Button button_ok;
        private Button button_cancel;

        public SlaveDeleteForm(EcSlave slave)
        {
            InitializeComponent();

            IEnumerable<EcSlave> slaves = null;
            if (slave == null)
            {
                label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveDeleteForm_1", "是否删除全部从站?");
                EcDevice dev = EtherCATContext.Device;
                // With no current device the list stays empty, though the label still asks about
                // deleting all slaves.
                if (dev != null)
                {
                    slaves = dev.Slaves;
                }
            }
            else
            {
                label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveDeleteForm_2", "是否删除以下从站?");
                slaves = slave.GetSlaveToRemove();
            }

            if (slaves != null)
            {
                foreach (EcSlave s in slaves)
                {
                    // Each entry is the slave's Address in square brackets, followed by its
                    // DisplayName.
                    listBox_slaves.Items.Add(string.Format("[{0}] {1}", s.Address, s.DisplayName));
                }
            }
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
            this.listBox_slaves = new ListBox();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            this.SuspendLayout();
            this.label1.Location = new Point(12, 9);
            this.label1.Size = new Size(300, 20);
            this.listBox_slaves.Location = new Point(12, 32);
            this.listBox_slaves.Size = new Size(300, 160);
            this.listBox_slaves.Name = "listBox_slaves";
            this.button_ok.Location = new Point(156, 202);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveDeleteForm_3", "确定");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(237, 202);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveDeleteForm_4", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.ClientSize = new Size(324, 239);
            this.Controls.AddRange(new Control[] { this.label1, this.listBox_slaves, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.SlaveDeleteForm_5", "删除从站");
            this.ResumeLayout(false);
        }
    }
}
