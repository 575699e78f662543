/*
 * Dialog that changes only the data bytes of an existing CoE init command. The constructor looks
 * up the command's object entry, shows a header with index, sub-index and name, and fills the text
 * box with the current value. OK looks the entry up again and converts the text using the entry's
 * type, or as raw bytes when there is no entry. If conversion throws, an error is shown, the
 * command is left unchanged and the dialog stays open.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// 修改启动参数的值
    /// </summary>
    public class SlaveInitCommandsEditValueForm : Form
    {
        private Label label1;
        private TextBox textBox_value;
        private Button button_ok;
        private Button button_cancel;

        private EcSlave _Slave = null;
        private EcSlaveCfgCoe.InitCmd _Cmd = null;

        public SlaveInitCommandsEditValueForm(EcSlave slave, EcSlaveCfgCoe.InitCmd cmd)
        {
            InitializeComponent();
            _Slave = slave;
            _Cmd = cmd;
            EcSlaveCfgCoe.OdSubEntry sub = SlaveInitCommandsTabControl.GetOdSubEntity(slave, cmd);
            // For example, index 0x2000, sub-index 5 and name "Gain" give "0x2000:05 Gain"; the
            // command's comment stands in for the name when no entry is found.
            label1.Text = string.Format("0x{0:X4}:{1:00} {2}", cmd.Index, cmd.SubIndex, sub == null ? cmd.Comment : sub.Name);
            // This overload takes the looked-up entry, which may be null, instead of the slave.
            textBox_value.Text = SlaveInitCommandsTabControl.GetCoeInitCmdValueString(sub, cmd);
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // The entry is looked up again on OK rather than kept from the constructor.
            EcSlaveCfgCoe.OdSubEntry sub = SlaveInitCommandsTabControl.GetOdSubEntity(_Slave, _Cmd);
            try
            {
                // Data is assigned only after the conversion succeeds, so a parse failure keeps
                // the old bytes.
                _Cmd.Data = sub != null ? sub.StringToByteArray(textBox_value.Text) : EcTypeConverter.ConvertStringToByteArray(textBox_value.Text);
            }
            catch (Exception)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandsEditValueForm_1", "数值格式错误!"));
                return;
            }

            DialogResult = DialogResult.OK;
            Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// AcceptButton lets Enter trigger OK.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.textBox_value = new TextBox();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            this.SuspendLayout();
            this.label1.Location = new Point(12, 12);
            this.label1.Size = new Size(300, 20);
            this.textBox_value.Location = new Point(12, 36);
            this.textBox_value.Size = new Size(300, 21);
            this.textBox_value.Name = "textBox_value";
            this.button_ok.Location = new Point(156, 70);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandsEditValueForm_2", "确定");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(237, 70);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandsEditValueForm_3", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.AcceptButton = this.button_ok;
            this.ClientSize = new Size(324, 107);
            this.Controls.AddRange(new Control[] { this.label1, this.textBox_value, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveInitCommandsEditValueForm_4", "修改值");
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
