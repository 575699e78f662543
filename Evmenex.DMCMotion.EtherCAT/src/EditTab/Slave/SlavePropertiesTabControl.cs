/*
 * Shows one slave's name and its stored model information, and lets the user change the device
 * type and the axis count. SetSlave reads the EtherCATSlaveInfo that EtherCATContext.SlaveConfig
 * holds for the slave and fills the controls from it. When no record exists, the controls fall
 * back to a servo driver with one axis. The apply button writes the choices back, creating the
 * record from the slave's ESI file when needed. It then saves the configuration, calls
 * EtherCATContext.UpdateDefault and reruns SetSlave, so the page shows the values as stored.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// 从站属性: the per-model information (device type, axes, IO points) that the device map is
    /// built from. It is stored for the slave's ESI file and identity.
    /// </summary>
    public class SlavePropertiesTabControl : SlaveTabPageControl
    {
        private Label label1;
        private TextBox textBox_name;
        private Label label2;
        private ComboBox comboBox_devicetype;
        private Label label3;
        private NumericUpDown numericUpDown_axisnum;
        private Label label_io;
        private Button button_apply;

        /// <summary>
        /// Set while SetSlave fills the controls; button_apply_Click returns without storing
        /// anything while it is set.
        /// </summary>
        private bool _IsInit = false;

        public SlavePropertiesTabControl()
        {
            InitializeComponent();
            // The combo holds the boxed enum values themselves, so SetSlave can select one by
            // value and the apply handler can cast SelectedItem straight back to the enum.
            foreach (EtherCATDeviceTypes t in Enum.GetValues(typeof(EtherCATDeviceTypes)))
            {
                comboBox_devicetype.Items.Add(t);
            }
        }

        internal override void SetSlave(EcSlave slave)
        {
            base.SetSlave(slave);
            _IsInit = true;
            EtherCATSlaveInfo info = Slave == null ? null : EtherCATContext.SlaveConfig.SlaveInfos.GetItem(Slave);
            textBox_name.Text = Slave == null ? "" : Slave.DisplayName;
            comboBox_devicetype.SelectedItem = info == null ? EtherCATDeviceTypes.ServoDriver : info.DeviceType;
            // Clamped into the control's 0..64 range, because assigning a value outside
            // Minimum..Maximum throws: a stored 100 shows as 64, and -1 as 0.
            numericUpDown_axisnum.Value = info == null ? 1 : Math.Max(0, Math.Min(info.AxisNum, (int)numericUpDown_axisnum.Maximum));
            label_io.Text = info == null ? "" : string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePropertiesTabControl_1", "IO输入:{0}点 IO输出:{1}点"), info.IOInNum, info.IOOutNum);
            // A slave without an ESI file has no model to store information for.
            button_apply.Enabled = Slave != null && EtherCATContext.GetDeviceEsiFile(Slave) != null;
            _IsInit = false;
        }

        /// <summary>
        /// Stores the model information; an IO module takes every assigned PDO entry as its IO.
        /// The device map is then rebuilt.
        /// </summary>
        private void button_apply_Click(object sender, EventArgs e)
        {
            if (Slave == null || _IsInit)
            {
                return;
            }

            EtherCATSlaveConfig cfg = EtherCATContext.SlaveConfig;
            EtherCATSlaveInfo info = cfg.SlaveInfos.GetItem(Slave);
            // With no record yet, one is made only when the slave has an ESI file. It is keyed by
            // the file name and the slave's vendor id, product code and revision, and it is added
            // to the configuration before its fields are set.
            if (info == null)
            {
                EcEniEngine.EcEsiManager.EsiFile esi = EtherCATContext.GetDeviceEsiFile(Slave);
                if (esi == null)
                {
                    return;
                }
                info = new EtherCATSlaveInfo
                {
                    EsiFileName = esi.FileName,
                    VendorId = Slave.VendorId,
                    ProductCode = Slave.ProductCode,
                    RevisionNo = Slave.RevisionNo
                };
                cfg.SlaveInfos.Add(info);
            }

            info.DeviceType = (EtherCATDeviceTypes)comboBox_devicetype.SelectedItem;
            info.AxisNum = decimal.ToInt32(numericUpDown_axisnum.Value);
            // Lists and counts are reset for every device type, so a slave changed away from IO
            // module keeps no IO points.
            info.IOInPDO.Clear();
            info.IOOutPDO.Clear();
            info.IOInNum = 0;
            info.IOOutNum = 0;
            if (info.DeviceType == EtherCATDeviceTypes.IOModule)
            {
                // Alignment entries are skipped, as on the variables page. Each remaining variable
                // adds its size to the count for its direction: two 8-bit inputs and one 16-bit
                // output give 16 input points and 16 output points.
                foreach (EcSlaveCfgVariables.Variable var in Slave.VariablesData.Variables.Where(v => !v.IsAlignmentEntry))
                {
                    EtherCATSlavePDOItem item = new EtherCATSlavePDOItem
                    {
                        Name = var.Name,
                        PDOIndex = var.PdoIndex,
                        PDOEntityIndex = var.PdoEntryIndex,
                        PDOEntitySubIndex = var.PdoEntrySubIndex,
                        DataSize = var.Size
                    };
                    if (var.IsOutput)
                    {
                        info.IOOutPDO.Add(item);
                        info.IOOutNum += (int)var.Size;
                    }
                    else
                    {
                        info.IOInPDO.Add(item);
                        info.IOInNum += (int)var.Size;
                    }
                }
            }

            cfg.Save();
            EtherCATContext.UpdateDefault();
            // Rereads the stored record, so the IO label shows the counts just computed.
            SetSlave(Slave);
        }

        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.textBox_name = new TextBox();
            this.label2 = new Label();
            this.comboBox_devicetype = new ComboBox();
            this.label3 = new Label();
            this.numericUpDown_axisnum = new NumericUpDown();
            this.label_io = new Label();
            this.button_apply = new Button();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_axisnum)).BeginInit();
            this.SuspendLayout();
            this.label1.Location = new Point(12, 15);
            this.label1.Size = new Size(80, 20);
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePropertiesTabControl_2", "名称:");
            this.textBox_name.Location = new Point(98, 12);
            this.textBox_name.Size = new Size(260, 21);
            this.textBox_name.ReadOnly = true;
            this.textBox_name.Name = "textBox_name";
            this.label2.Location = new Point(12, 45);
            this.label2.Size = new Size(80, 20);
            this.label2.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePropertiesTabControl_3", "设备类型:");
            this.comboBox_devicetype.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_devicetype.Location = new Point(98, 42);
            this.comboBox_devicetype.Size = new Size(160, 21);
            this.comboBox_devicetype.Name = "comboBox_devicetype";
            this.label3.Location = new Point(12, 75);
            this.label3.Size = new Size(80, 20);
            this.label3.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePropertiesTabControl_4", "轴数:");
            this.numericUpDown_axisnum.Location = new Point(98, 72);
            this.numericUpDown_axisnum.Size = new Size(80, 21);
            this.numericUpDown_axisnum.Maximum = 64;
            this.numericUpDown_axisnum.Name = "numericUpDown_axisnum";
            this.label_io.Location = new Point(12, 105);
            this.label_io.Size = new Size(346, 20);
            this.label_io.Name = "label_io";
            this.button_apply.Location = new Point(98, 132);
            this.button_apply.Size = new Size(75, 25);
            this.button_apply.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePropertiesTabControl_5", "应用");
            this.button_apply.Name = "button_apply";
            this.button_apply.Click += new EventHandler(this.button_apply_Click);
            this.Controls.AddRange(new Control[] { this.label1, this.textBox_name, this.label2, this.comboBox_devicetype, this.label3, this.numericUpDown_axisnum, this.label_io, this.button_apply });
            this.Name = "SlavePropertiesTabControl";
            this.Size = new Size(600, 400);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_axisnum)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
