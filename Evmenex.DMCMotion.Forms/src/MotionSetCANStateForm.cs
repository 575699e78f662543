/*
 * Lets the user read and change the CAN link of a motion controller: node count, connect or
 * disconnect, and baud rate. On Load the state list and the six baud rates are filled. Then, if
 * the controller is present and connected, CANGetState fills in the node count and state. The OK
 * button sends the chosen values through CANSetState and, on success, copies node count and state
 * into CANFeature. With no connected controller OK only closes the dialog; Cancel closes it with
 * Cancel.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DY.Core.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// CAN通讯控制窗口
    /// </summary>
    public class MotionSetCANStateForm : Form
    {
        private GroupBox groupBox1;
        private ComboBox comboBox_baud;
        private ComboBox comboBox_state;
        private Label label3;
        private NumericUpDown numericUpDown_num;
        private Label label2;
        private Label label1;
        private Button button_cancel;
        private Button button_ok;
        private Label label4;
        private TextBox textBox_state;

        /// <summary>
        /// components is disposed only when it has been set; base.Dispose releases the child
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout and text come from the form's resources; Enter triggers button_ok and Esc
        /// button_cancel through AcceptButton and CancelButton, and the Load handler is attached
        /// here.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(MotionSetCANStateForm));
            this.groupBox1 = new GroupBox();
            this.textBox_state = new TextBox();
            this.button_cancel = new Button();
            this.button_ok = new Button();
            this.comboBox_baud = new ComboBox();
            this.comboBox_state = new ComboBox();
            this.label3 = new Label();
            this.numericUpDown_num = new NumericUpDown();
            this.label4 = new Label();
            this.label2 = new Label();
            this.label1 = new Label();
            this.groupBox1.SuspendLayout();
            ((ISupportInitialize)(this.numericUpDown_num)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.textBox_state);
            this.groupBox1.Controls.Add(this.button_cancel);
            this.groupBox1.Controls.Add(this.button_ok);
            this.groupBox1.Controls.Add(this.comboBox_baud);
            this.groupBox1.Controls.Add(this.comboBox_state);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.numericUpDown_num);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // textBox_state
            // 
            resources.ApplyResources(this.textBox_state, "textBox_state");
            this.textBox_state.Name = "textBox_state";
            this.textBox_state.ReadOnly = true;
            // 
            // button_cancel
            // 
            resources.ApplyResources(this.button_cancel, "button_cancel");
            this.button_cancel.DialogResult = DialogResult.Cancel;
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.UseVisualStyleBackColor = true;
            this.button_cancel.Click += new EventHandler(this.button_cancel_Click);
            // 
            // button_ok
            // 
            resources.ApplyResources(this.button_ok, "button_ok");
            this.button_ok.Name = "button_ok";
            this.button_ok.UseVisualStyleBackColor = true;
            this.button_ok.Click += new EventHandler(this.button_ok_Click);
            // 
            // comboBox_baud
            // 
            resources.ApplyResources(this.comboBox_baud, "comboBox_baud");
            this.comboBox_baud.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_baud.FormattingEnabled = true;
            this.comboBox_baud.Name = "comboBox_baud";
            // 
            // comboBox_state
            // 
            resources.ApplyResources(this.comboBox_state, "comboBox_state");
            this.comboBox_state.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_state.FormattingEnabled = true;
            this.comboBox_state.Name = "comboBox_state";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // numericUpDown_num
            // 
            resources.ApplyResources(this.numericUpDown_num, "numericUpDown_num");
            this.numericUpDown_num.Name = "numericUpDown_num";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // MotionSetCANStateForm
            // 
            this.AcceptButton = this.button_ok;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.button_cancel;
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.Name = "MotionSetCANStateForm";
            this.ShowInTaskbar = false;
            this.Load += new EventHandler(this.MotionSetCANStateForm_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((ISupportInitialize)(this.numericUpDown_num)).EndInit();
            this.ResumeLayout(false);
        }

        private IContainer components = null;

        /// <summary>
        /// Controller to talk to; it may be null, and every use checks null and IsConnected first.
        /// </summary>
        private MotionControllerBase _Motion = null;

        public MotionSetCANStateForm(MotionControllerBase motion)
        {
            InitializeComponent();

            this._Motion = motion;
        }

        private void MotionSetCANStateForm_Load(object sender, EventArgs e)
        {
            //通讯状态
            comboBox_state.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_1", "断开"));
            comboBox_state.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_2", "连接"));
            // Index 0 means disconnect and index 1 connect; button_ok_Click relies on this order.
            comboBox_state.SelectedIndex = 0;

            //波特率
            this.comboBox_baud.Items.Add(new ComboBoxBaudItem(CANBaudRates.BaudRate_1000Kbps));
            this.comboBox_baud.Items.Add(new ComboBoxBaudItem(CANBaudRates.BaudRate_800Kbps));
            this.comboBox_baud.Items.Add(new ComboBoxBaudItem(CANBaudRates.BaudRate_500Kbps));
            this.comboBox_baud.Items.Add(new ComboBoxBaudItem(CANBaudRates.BaudRate_250Kbps));
            this.comboBox_baud.Items.Add(new ComboBoxBaudItem(CANBaudRates.BaudRate_125Kbps));
            this.comboBox_baud.Items.Add(new ComboBoxBaudItem(CANBaudRates.BaudRate_100Kbps));
            // The baud list starts at 1000Kbps; CANGetState returns no baud rate, so the shown
            // rate is not read back from the controller.
            this.comboBox_baud.SelectedIndex = 0;

            //通讯状态
            if (null != this._Motion && this._Motion.IsConnected)
            {
                int canNodeNum = 0;
                CANStates canState = CANStates.Disconnect;
                // Both values are passed by ref and filled by the controller; they are only used
                // when the result is Success.
                MotionControllerResult canMotionRet = this._Motion.CANGetState(ref canNodeNum, ref canState);
                if (canMotionRet == MotionControllerResult.Success)
                {
                    this.numericUpDown_num.Value = canNodeNum;
                    // An abnormal state selects index 0 (disconnect) in the list, while the text
                    // box below still shows it as abnormal.
                    if (canState == CANStates.Disconnect || canState == CANStates.Abormal)
                    {
                        this.comboBox_state.SelectedIndex = 0;
                    }
                    else
                    {
                        this.comboBox_state.SelectedIndex = 1;
                    }

                    switch (canState)
                    {
                        case CANStates.Disconnect:
                        {
                            this.textBox_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_1", "断开");
                            break;
                        }

                        case CANStates.Connect:
                        {
                            this.textBox_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_2", "连接");
                            break;
                        }

                        case CANStates.Abormal:
                        {
                            this.textBox_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_3", "异常");
                            break;
                        }
                    }
                }
                else
                {
                    // The query failed, so the state is shown as unknown and the node count keeps
                    // its initial value.
                    this.textBox_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_4", "未知");
                }
            }
            else
            {
                this.textBox_state.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_4", "未知");
            }
        }

        /// <summary>
        /// 设置CAN通讯状态
        /// </summary>
        private void button_ok_Click(object sender, EventArgs e)
        {
            if (null != this._Motion && this._Motion.IsConnected)
            {
                int canNodeNum = decimal.ToInt32(this.numericUpDown_num.Value);
                // Only disconnect or connect can be requested; the abnormal state has no list
                // entry.
                CANStates canState = (this.comboBox_state.SelectedIndex == 0) ? CANStates.Disconnect : CANStates.Connect;
                CANBaudRates canBaud = (this.comboBox_baud.SelectedItem as ComboBoxBaudItem).BaudRate;
                MotionControllerResult canMotionRet = this._Motion.CANSetState(canNodeNum, canState, canBaud);
                // On failure the error is shown and the dialog stays open, so the user can change
                // the values and retry.
                if (canMotionRet != MotionControllerResult.Success)
                {
                    MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_5", "设置CAN通讯失败!"));
                    return;
                }

                // Only node count and state are stored in CANFeature; the baud rate is sent but
                // not kept here.
                this._Motion.CANFeature.NodeNum = canNodeNum;
                this._Motion.CANFeature.State = canState;
            }

            // Also reached when no controller is connected, in which case nothing is sent.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Wraps a baud rate so the list shows its text through ToString while SelectedItem hands
        /// the enum back to button_ok_Click.
        /// </summary>
        private class ComboBoxBaudItem
        {
            public CANBaudRates BaudRate
            {
                get { return this._BaudRate; }
            }
            private CANBaudRates _BaudRate = CANBaudRates.BaudRate_100Kbps;

            public ComboBoxBaudItem(CANBaudRates baudrate)
            {
                this._BaudRate = baudrate;
            }

            public override string ToString()
            {
                switch (this._BaudRate)
                {
                    case CANBaudRates.BaudRate_1000Kbps:
                    {
                        return "1000Kbps";
                    }
                    case CANBaudRates.BaudRate_800Kbps:
                    {
                        return "800Kbps";
                    }
                    case CANBaudRates.BaudRate_500Kbps:
                    {
                        return "500Kbps";
                    }
                    case CANBaudRates.BaudRate_250Kbps:
                    {
                        return "250Kbps";
                    }
                    case CANBaudRates.BaudRate_125Kbps:
                    {
                        return "125Kbps";
                    }
                    case CANBaudRates.BaudRate_100Kbps:
                    {
                        return "100Kbps";
                    }
                    // Any rate outside the six listed cases shows the localized unknown text.
                    default:
                    {
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionSetCANStateForm_4", "未知");
                    }
                }
            }
        }
    }
}
