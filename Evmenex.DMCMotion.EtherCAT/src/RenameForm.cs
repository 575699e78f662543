/*
 * Dialog for renaming one slave: the text box starts with the slave's current name. OK writes the
 * trimmed text to that slave's Name and closes with OK, and Cancel closes without touching it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 从站重命名
    /// </summary>
    public class RenameForm : Form
    {
        private Label label1;
        private TextBox textBox_name;
        private Button button_ok;
        private Button button_cancel;

        /// <summary>
        /// Slave whose Name is written only when OK passes the empty check.
        /// </summary>
        private EcSlave _Slave = null;

        public RenameForm(EcSlave slave)
        {
            InitializeComponent();
            _Slave = slave;
            textBox_name.Text = slave.Name;
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // Surrounding spaces are trimmed first, so input of only spaces counts as empty; the
            // error is shown and the dialog stays open.
            string name = textBox_name.Text.Trim();
            if (string.IsNullOrEmpty(name))
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.RenameForm_1", "输入名称不能为空!"));
                return;
            }

            _Slave.Name = name;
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
            this.textBox_name = new TextBox();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            this.SuspendLayout();
            this.label1.Location = new Point(12, 15);
            this.label1.Size = new Size(50, 20);
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.RenameForm_2", "名称:");
            this.textBox_name.Location = new Point(68, 12);
            this.textBox_name.Size = new Size(240, 21);
            this.textBox_name.Name = "textBox_name";
            this.button_ok.Location = new Point(152, 48);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.RenameForm_3", "确定");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(233, 48);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.RenameForm_4", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.AcceptButton = this.button_ok;
            this.ClientSize = new Size(324, 85);
            this.Controls.AddRange(new Control[] { this.label1, this.textBox_name, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.RenameForm_5", "重命名");
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
