/*
 * Dialog that lists the engine's master descriptions in their list order and fills the name box
 * with the chosen description. On OK it returns the chosen master and the trimmed name through Emi
 * and EmiName, which stay null after Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 添加主站: pick a master description and a name.
    /// </summary>
    public class MasterAddForm : Form
    {
        private Label label1;
        private ComboBox comboBox_emi;
        private Label label2;
        private TextBox textBox_name;
        private Button button_ok;
        private Button button_cancel;

        private EcAppInstance _AppInstance = null;

        /// <summary>
        /// 选择的主站描述
        /// </summary>
        public EcEmi Emi { get; private set; }

        /// <summary>
        /// 主站名称
        /// </summary>
        public string EmiName { get; private set; }

        public MasterAddForm(EcAppInstance app)
        {
            InitializeComponent();
            _AppInstance = app;
            foreach (EcEmi emi in _AppInstance.EmiManager.Emis)
            {
                comboBox_emi.Items.Add(emi.Description);
            }
            if (comboBox_emi.Items.Count > 0)
            {
                // Setting the index raises SelectedIndexChanged, which InitializeComponent has
                // already wired, so the name box starts with the first description.
                comboBox_emi.SelectedIndex = 0;
            }
        }

        private void comboBox_emi_SelectedIndexChanged(object sender, EventArgs e)
        {
            textBox_name.Text = comboBox_emi.SelectedItem as string;
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // This holds only when there are no masters to choose from, since the drop-down list
            // style allows no typed text.
            if (comboBox_emi.SelectedIndex < 0)
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.MasterAddForm_1", "请选择主站!"));
                return;
            }

            // Combo positions match the Emis list because the items were added in that order, so
            // the index picks the same master.
            Emi = _AppInstance.EmiManager.Emis[comboBox_emi.SelectedIndex];
            EmiName = textBox_name.Text.Trim();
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
            this.comboBox_emi = new ComboBox();
            this.label2 = new Label();
            this.textBox_name = new TextBox();
            this.button_ok = new Button();
            this.button_cancel = new Button();
            this.SuspendLayout();
            this.label1.Location = new Point(12, 15);
            this.label1.Size = new Size(70, 20);
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.MasterAddForm_2", "主站类型:");
            this.comboBox_emi.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_emi.Location = new Point(88, 12);
            this.comboBox_emi.Size = new Size(220, 21);
            this.comboBox_emi.Name = "comboBox_emi";
            this.comboBox_emi.SelectedIndexChanged += new EventHandler(this.comboBox_emi_SelectedIndexChanged);
            this.label2.Location = new Point(12, 45);
            this.label2.Size = new Size(70, 20);
            this.label2.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.MasterAddForm_3", "名称:");
            this.textBox_name.Location = new Point(88, 42);
            this.textBox_name.Size = new Size(220, 21);
            this.textBox_name.Name = "textBox_name";
            this.button_ok.Location = new Point(152, 80);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.MasterAddForm_4", "确定");
            this.button_ok.Name = "button_ok";
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            this.button_cancel.Location = new Point(233, 80);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.MasterAddForm_5", "取消");
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            this.ClientSize = new Size(324, 117);
            this.Controls.AddRange(new Control[] { this.label1, this.comboBox_emi, this.label2, this.textBox_name, this.button_ok, this.button_cancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.MasterAddForm_6", "添加主站");
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
