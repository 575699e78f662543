/*
 * Dialog listing the slaves of the current device in EtherCATContext. The caller may set Slave to
 * preselect one, and after OK reads the chosen slave back from the same property.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// 选择映射从站
    /// </summary>
    public class DeviceMapSelectSlaveForm : Form
    {
        private ListBox listBox_slaves;
        private Button button_ok;
        private Button button_cancel;

        private class SlaveItem
        {
            public EcSlave Slave;

            public override string ToString()
            {
                // The list box shows this text for each entry.
                return string.Format("[{0}] {1}", Slave.Address, Slave.DisplayName);
            }
        }

        /// <summary>
        /// 选择的从站; set before showing to preselect it.
        /// </summary>
        public EcSlave Slave { get; set; }

        public DeviceMapSelectSlaveForm()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            EcDevice dev = EtherCATContext.Device;
            // With no current device the list stays empty, and OK then returns a null Slave.
            if (dev == null)
            {
                return;
            }

            foreach (EcSlave slave in dev.Slaves)
            {
                int i = listBox_slaves.Items.Add(new SlaveItem { Slave = slave });
                // Matched by reference, so only the same slave object is preselected.
                if (slave == Slave)
                {
                    listBox_slaves.SelectedIndex = i;
                }
            }
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            SlaveItem item = listBox_slaves.SelectedItem as SlaveItem;
            // With nothing selected, OK clears Slave to null; Cancel leaves it as it was set.
            Slave = item == null ? null : item.Slave;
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
            this.listBox_slaves = new ListBox();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            this.SuspendLayout();
            this.listBox_slaves.Location = new Point(12, 12);
            this.listBox_slaves.Size = new Size(300, 200);
            this.listBox_slaves.Name = "listBox_slaves";
            this.button_ok.Location = new Point(156, 222);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapSelectSlaveForm_1", "确定");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(237, 222);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapSelectSlaveForm_2", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.ClientSize = new Size(324, 259);
            this.Controls.AddRange(new Control[] { this.listBox_slaves, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapSelectSlaveForm_3", "选择从站");
            this.ResumeLayout(false);
        }
    }
}
