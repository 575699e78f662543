/*
 * EtherCAT debug window. It shows slave count and cycle time, reads and writes slave
 * object-dictionary entries and process data, and shows and changes the state of one chosen axis.
 * With a controller present, the constructor fills the axis list, refreshes once, and starts a 300
 * ms timer that keeps redrawing the axis state. Each button parses its text boxes, calls one
 * controller method and reports the result on the bottom label through ShowResult. Axis actions
 * then refresh the axis state at once. Closing the form stops the timer.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// EtherCAT调试窗口：从站数与周期，读写从站对象字典(SDO)，读写RxPDO、读TxPDO，
    /// 轴的状态机、状态字与控制字，使能、清除报警与错误。
    /// </summary>
    public class MotionEtherCATDebugForm : Form
    {
        private IContainer components = null;
        private Timer timer1;
        private Label label_bus;
        private GroupBox groupBox_sdo;
        private Label label_node;
        private NumericUpDown numericUpDown_node;
        private Label label_index;
        private TextBox textBox_index;
        private Label label_subindex;
        private TextBox textBox_subindex;
        private Label label_size;
        private ComboBox comboBox_size;
        private Label label_value;
        private TextBox textBox_value;
        private Button button_sdoread;
        private Button button_sdowrite;
        private GroupBox groupBox_pdo;
        private Label label_addr;
        private TextBox textBox_addr;
        private Label label_len;
        private NumericUpDown numericUpDown_len;
        private Label label_pdovalue;
        private TextBox textBox_pdovalue;
        private Button button_rxread;
        private Button button_rxwrite;
        private Button button_txread;
        private GroupBox groupBox_axis;
        private ComboBox comboBox_axis;
        private Label label_axisstate;
        private Button button_enable;
        private Button button_disable;
        private Button button_clearalarm;
        private Button button_clearerror;
        private Label label_result;

        /// <summary>
        /// Controller every action talks to. When it is null, the axis list stays empty, nothing is
        /// read and the timer never starts.
        /// </summary>
        private MotionControllerBase _Motion = null;

        public MotionEtherCATDebugForm(MotionControllerBase motion)
        {
            _Motion = motion;
            // The controls must exist before the title and axis list below are set.
            InitializeComponent();
            if (_Motion != null)
            {
                this.Text = string.Format("{0} - {1}{2}", this.Text, _Motion.ControllerFeature.ModelName, _Motion.ControllerFeature.CardId);
                for (int axis = 0; axis < _Motion.AxisFeature.AxisNum; axis++)
                {
                    comboBox_axis.Items.Add(MotionContext.GetAxisName(axis));
                }
                // Selecting index 0 raises SelectedIndexChanged, so RefreshAxis has already run
                // once before the explicit call below.
                if (comboBox_axis.Items.Count > 0)
                    comboBox_axis.SelectedIndex = 0;
                // Bus figures are read only here. The timer refreshes only the axis panel.
                RefreshBus();
                RefreshAxis();
                timer1.Start();
            }
        }

        /// <summary>
        /// Disposing components also disposes the timer, which was created inside that container.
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
        /// Moves the label down 3 pixels so its text lines up with a 21-pixel-high input placed at
        /// the same y.
        /// </summary>
        private static Label NewLabel(string name, string text, int x, int y, int w)
        {
            Label label = new Label();
            label.Name = name;
            label.Text = text;
            label.Location = new Point(x, y + 3);
            label.Size = new Size(w, 20);
            return label;
        }

        /// <summary>
        /// Every button built here is 25 pixels high and gets its Click handler attached before it
        /// is returned.
        /// </summary>
        private static Button NewButton(string name, string text, int x, int y, int w, EventHandler click)
        {
            Button button = new Button();
            button.Name = name;
            button.Text = text;
            button.Location = new Point(x, y);
            button.Size = new Size(w, 25);
            button.UseVisualStyleBackColor = true;
            button.Click += click;
            return button;
        }

        private void InitializeComponent()
        {
            this.components = new Container();
            this.timer1 = new Timer(this.components);
            this.timer1.Interval = 300;
            this.timer1.Tick += new EventHandler(this.timer1_Tick);
            this.SuspendLayout();

            this.label_bus = NewLabel("label_bus", "", 12, 6, 600);

            // SDO
            this.groupBox_sdo = new GroupBox();
            this.groupBox_sdo.Name = "groupBox_sdo";
            this.groupBox_sdo.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_1", "从站对象字典(SDO)");
            this.groupBox_sdo.Location = new Point(12, 34);
            this.groupBox_sdo.Size = new Size(620, 90);
            this.label_node = NewLabel("label_node", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_2", "节点"), 10, 22, 40);
            this.numericUpDown_node = new NumericUpDown();
            this.numericUpDown_node.Name = "numericUpDown_node";
            this.numericUpDown_node.Location = new Point(50, 22);
            this.numericUpDown_node.Size = new Size(60, 21);
            this.numericUpDown_node.Minimum = 0;
            this.numericUpDown_node.Maximum = 65535;
            this.numericUpDown_node.Value = 1;
            this.label_index = NewLabel("label_index", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_3", "索引"), 120, 22, 40);
            this.textBox_index = new TextBox();
            this.textBox_index.Name = "textBox_index";
            this.textBox_index.Location = new Point(160, 22);
            this.textBox_index.Size = new Size(70, 21);
            this.textBox_index.Text = "0x6060";
            this.label_subindex = NewLabel("label_subindex", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_4", "子索引"), 240, 22, 50);
            this.textBox_subindex = new TextBox();
            this.textBox_subindex.Name = "textBox_subindex";
            this.textBox_subindex.Location = new Point(290, 22);
            this.textBox_subindex.Size = new Size(50, 21);
            this.textBox_subindex.Text = "0";
            this.label_size = NewLabel("label_size", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_5", "位数"), 350, 22, 40);
            this.comboBox_size = new ComboBox();
            this.comboBox_size.Name = "comboBox_size";
            this.comboBox_size.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_size.Location = new Point(390, 22);
            this.comboBox_size.Size = new Size(60, 21);
            this.comboBox_size.Items.AddRange(new object[] { "8", "16", "32" });
            this.comboBox_size.SelectedIndex = 2;
            this.label_value = NewLabel("label_value", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_6", "值"), 10, 55, 40);
            this.textBox_value = new TextBox();
            this.textBox_value.Name = "textBox_value";
            this.textBox_value.Location = new Point(50, 55);
            this.textBox_value.Size = new Size(180, 21);
            this.button_sdoread = NewButton("button_sdoread", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_7", "读取"), 240, 53, 80, new EventHandler(this.button_sdoread_Click));
            this.button_sdowrite = NewButton("button_sdowrite", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_8", "写入"), 330, 53, 80, new EventHandler(this.button_sdowrite_Click));
            this.groupBox_sdo.Controls.AddRange(new Control[] { label_node, numericUpDown_node, label_index, textBox_index, label_subindex, textBox_subindex,
                label_size, comboBox_size, label_value, textBox_value, button_sdoread, button_sdowrite });

            // PDO
            this.groupBox_pdo = new GroupBox();
            this.groupBox_pdo.Name = "groupBox_pdo";
            this.groupBox_pdo.Text = "PDO";
            this.groupBox_pdo.Location = new Point(12, 130);
            this.groupBox_pdo.Size = new Size(620, 90);
            this.label_addr = NewLabel("label_addr", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_9", "地址"), 10, 22, 40);
            this.textBox_addr = new TextBox();
            this.textBox_addr.Name = "textBox_addr";
            this.textBox_addr.Location = new Point(50, 22);
            this.textBox_addr.Size = new Size(70, 21);
            this.textBox_addr.Text = "0";
            this.label_len = NewLabel("label_len", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_10", "字节数"), 130, 22, 50);
            this.numericUpDown_len = new NumericUpDown();
            this.numericUpDown_len.Name = "numericUpDown_len";
            this.numericUpDown_len.Location = new Point(180, 22);
            this.numericUpDown_len.Size = new Size(50, 21);
            this.numericUpDown_len.Minimum = 1;
            this.numericUpDown_len.Maximum = 4;
            this.numericUpDown_len.Value = 4;
            this.label_pdovalue = NewLabel("label_pdovalue", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_6", "值"), 10, 55, 40);
            this.textBox_pdovalue = new TextBox();
            this.textBox_pdovalue.Name = "textBox_pdovalue";
            this.textBox_pdovalue.Location = new Point(50, 55);
            this.textBox_pdovalue.Size = new Size(180, 21);
            this.button_rxread = NewButton("button_rxread", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_11", "读RxPDO"), 240, 53, 90, new EventHandler(this.button_rxread_Click));
            this.button_rxwrite = NewButton("button_rxwrite", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_12", "写RxPDO"), 340, 53, 90, new EventHandler(this.button_rxwrite_Click));
            this.button_txread = NewButton("button_txread", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_13", "读TxPDO"), 440, 53, 90, new EventHandler(this.button_txread_Click));
            this.groupBox_pdo.Controls.AddRange(new Control[] { label_addr, textBox_addr, label_len, numericUpDown_len, label_pdovalue, textBox_pdovalue,
                button_rxread, button_rxwrite, button_txread });

            // 轴
            this.groupBox_axis = new GroupBox();
            this.groupBox_axis.Name = "groupBox_axis";
            this.groupBox_axis.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_14", "轴");
            this.groupBox_axis.Location = new Point(12, 226);
            this.groupBox_axis.Size = new Size(620, 140);
            this.comboBox_axis = new ComboBox();
            this.comboBox_axis.Name = "comboBox_axis";
            this.comboBox_axis.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_axis.Location = new Point(10, 22);
            this.comboBox_axis.Size = new Size(100, 21);
            this.comboBox_axis.SelectedIndexChanged += new EventHandler(this.comboBox_axis_SelectedIndexChanged);
            this.label_axisstate = new Label();
            this.label_axisstate.Name = "label_axisstate";
            this.label_axisstate.Location = new Point(120, 22);
            this.label_axisstate.Size = new Size(490, 70);
            this.button_enable = NewButton("button_enable", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_15", "使能"), 10, 100, 100, new EventHandler(this.button_enable_Click));
            this.button_disable = NewButton("button_disable", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_16", "去使能"), 120, 100, 100, new EventHandler(this.button_disable_Click));
            this.button_clearalarm = NewButton("button_clearalarm", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_17", "清除报警"), 230, 100, 100, new EventHandler(this.button_clearalarm_Click));
            this.button_clearerror = NewButton("button_clearerror", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_18", "清除错误"), 340, 100, 100, new EventHandler(this.button_clearerror_Click));
            this.groupBox_axis.Controls.AddRange(new Control[] { comboBox_axis, label_axisstate, button_enable, button_disable, button_clearalarm, button_clearerror });

            this.label_result = NewLabel("label_result", "", 12, 372, 620);

            this.ClientSize = new Size(645, 400);
            this.Controls.AddRange(new Control[] { label_bus, groupBox_sdo, groupBox_pdo, groupBox_axis, label_result });
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "MotionEtherCATDebugForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_19", "EtherCAT调试");
            this.FormClosed += new FormClosedEventHandler(this.MotionEtherCATDebugForm_FormClosed);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// 从站数与周期
        /// </summary>
        private void RefreshBus()
        {
            // Each failed read shows -- in place of that number only, so one failure does not hide
            // the other figure.
            int slaves = 0;
            int cycle = 0;
            string txtslaves = _Motion.EtherCATGetTotalSlaves(0, ref slaves) == MotionControllerResult.Success ? slaves.ToString() : "--";
            string txtcycle = _Motion.EtherCATGetCycleTime(ref cycle) == MotionControllerResult.Success ? cycle.ToString() : "--";
            label_bus.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_20", "从站数：{0}    周期：{1}us"), txtslaves, txtcycle);
        }

        /// <summary>
        /// 所选轴的状态机、状态字、控制字、运行模式与节点地址
        /// </summary>
        private void RefreshAxis()
        {
            int axis = comboBox_axis.SelectedIndex;
            // Nothing is read when no axis is selected or the controller is disconnected, and the
            // label keeps its last text.
            if (axis < 0 || !_Motion.IsConnected)
                return;

            // Each value is read on its own, and a failed read shows -- for that field alone. The
            // status, control and error words are shown as 4-digit hex.
            MotionControllerAxisStateMachines state = MotionControllerAxisStateMachines.NOT_READY_SWITCH_ON;
            string txtstate = _Motion.EtherCATGetAxisStateMachine(axis, ref state) == MotionControllerResult.Success ? MotionControllerBase.StateMachineToString(state) : "--";
            int statusword = 0;
            string txtstatus = _Motion.EtherCATGetAxisStatusWord(axis, ref statusword) == MotionControllerResult.Success ? MotionFormUtil.IntToHexString(statusword, 4) : "--";
            int controlword = 0;
            string txtcontrol = _Motion.EtherCATGetAxisControlWord(axis, ref controlword) == MotionControllerResult.Success ? MotionFormUtil.IntToHexString(controlword, 4) : "--";
            EtherCATAxisRunModes mode = EtherCATAxisRunModes.CSP;
            string txtmode = _Motion.EtherCATGetAxisRunMode(axis, ref mode) == MotionControllerResult.Success ? mode.ToString() : "--";
            int slave = 0, sub = 0;
            string txtaddr = _Motion.EtherCATGetAxisNodeAddress(axis, ref slave, ref sub) == MotionControllerResult.Success ? string.Format("{0}-{1}", slave, sub) : "--";
            int errorcode = 0;
            string txterror = _Motion.BusGetAxisErrorCode(axis, ref errorcode) == MotionControllerResult.Success ? MotionFormUtil.IntToHexString(errorcode, 4) : "--";

            string txt = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_21", "状态机：{0}\r\n状态字：{1}    控制字：{2}\r\n运行模式：{3}    节点地址：{4}    错误码：{5}"),
                txtstate, txtstatus, txtcontrol, txtmode, txtaddr, txterror);
            // Assigning only when the text changed keeps the label from being reset on every timer
            // tick while the state is steady.
            if (label_axisstate.Text != txt)
                label_axisstate.Text = txt;
        }

        /// <summary>
        /// 所选轴所在的从站地址，读不到时为轴号+1
        /// </summary>
        private int GetAxisNode(int axis)
        {
            int slave = 0, sub = 0;
            // When the address cannot be read, this falls back to axis + 1, so axis 0 maps to node
            // 1.
            if (_Motion.EtherCATGetAxisNodeAddress(axis, ref slave, ref sub) == MotionControllerResult.Success)
                return slave;
            return axis + 1;
        }

        private void ShowResult(MotionControllerResult res, string operation)
        {
            // Success uses the normal text colour. Failure turns the label red and appends the
            // result value's name.
            if (res == MotionControllerResult.Success)
            {
                label_result.ForeColor = SystemColors.ControlText;
                label_result.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_22", "{0}成功"), operation);
            }
            else
            {
                label_result.ForeColor = Color.Red;
                label_result.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_23", "{0}失败({1})"), operation, res);
            }
        }

        private int GetDataSize()
        {
            // Converts the selected item's text, one of 8, 16 or 32; the default selection is 32.
            return Convert.ToInt32(comboBox_size.SelectedItem);
        }

        private void button_sdoread_Click(object sender, EventArgs e)
        {
            int value = 0;
            // The node comes from the up-down box, while index and sub-index are parsed from their
            // text boxes.
            MotionControllerResult res = _Motion.EtherCATGetSlaveOD(0, (int)numericUpDown_node.Value, MotionFormUtil.IntFromString(textBox_index.Text.Trim()),
                MotionFormUtil.IntFromString(textBox_subindex.Text.Trim()), GetDataSize(), ref value);
            // SDO values are shown in decimal. On failure the value box keeps its old text.
            if (res == MotionControllerResult.Success)
                textBox_value.Text = value.ToString();
            ShowResult(res, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_24", "读取对象字典"));
        }

        private void button_sdowrite_Click(object sender, EventArgs e)
        {
            MotionControllerResult res = _Motion.EtherCATSetSlaveOD(0, (int)numericUpDown_node.Value, MotionFormUtil.IntFromString(textBox_index.Text.Trim()),
                MotionFormUtil.IntFromString(textBox_subindex.Text.Trim()), GetDataSize(), MotionFormUtil.IntFromString(textBox_value.Text.Trim()));
            ShowResult(res, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_25", "写入对象字典"));
        }

        private void button_rxread_Click(object sender, EventArgs e)
        {
            uint value = 0;
            // Address and byte count (1 to 4) are passed straight to the controller. A successful
            // read is always shown as 8 hex digits, whatever the length.
            MotionControllerResult res = _Motion.EtherCATReadRXPDO(0, MotionFormUtil.IntFromString(textBox_addr.Text.Trim()), (int)numericUpDown_len.Value, ref value);
            if (res == MotionControllerResult.Success)
                textBox_pdovalue.Text = MotionFormUtil.IntToHexString((int)value, 8);
            ShowResult(res, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_11", "读RxPDO"));
        }

        private void button_rxwrite_Click(object sender, EventArgs e)
        {
            // The parsed int is cast to uint, so an input of -1 writes 0xFFFFFFFF.
            uint value = (uint)MotionFormUtil.IntFromString(textBox_pdovalue.Text.Trim());
            MotionControllerResult res = _Motion.EtherCATWriteRXPDO(0, MotionFormUtil.IntFromString(textBox_addr.Text.Trim()), (int)numericUpDown_len.Value, value);
            ShowResult(res, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_12", "写RxPDO"));
        }

        private void button_txread_Click(object sender, EventArgs e)
        {
            uint value = 0;
            // TxPDO is read the same way as RxPDO and shares the same address, length and value
            // boxes.
            MotionControllerResult res = _Motion.EtherCATReadTXPDO(0, MotionFormUtil.IntFromString(textBox_addr.Text.Trim()), (int)numericUpDown_len.Value, ref value);
            if (res == MotionControllerResult.Success)
                textBox_pdovalue.Text = MotionFormUtil.IntToHexString((int)value, 8);
            ShowResult(res, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionEtherCATDebugForm_13", "读TxPDO"));
        }

        private void button_enable_Click(object sender, EventArgs e)
        {
            // Every axis action does nothing when no axis is selected.
            if (comboBox_axis.SelectedIndex < 0)
                return;
            // The button's own text names the operation, so the message matches the localized
            // label. RefreshAxis then shows the new state without waiting for the timer.
            ShowResult(_Motion.EtherCATSetAxisEnable(comboBox_axis.SelectedIndex, true), button_enable.Text);
            RefreshAxis();
        }

        private void button_disable_Click(object sender, EventArgs e)
        {
            if (comboBox_axis.SelectedIndex < 0)
                return;
            ShowResult(_Motion.EtherCATSetAxisEnable(comboBox_axis.SelectedIndex, false), button_disable.Text);
            RefreshAxis();
        }

        private void button_clearalarm_Click(object sender, EventArgs e)
        {
            if (comboBox_axis.SelectedIndex < 0)
                return;
            // The alarm clear is sent to the axis's slave node, which GetAxisNode finds or falls
            // back to axis + 1.
            ShowResult(_Motion.EtherCATClearAlarm(0, GetAxisNode(comboBox_axis.SelectedIndex)), button_clearalarm.Text);
            RefreshAxis();
        }

        private void button_clearerror_Click(object sender, EventArgs e)
        {
            if (comboBox_axis.SelectedIndex < 0)
                return;
            // The axis bus error is cleared first. The EtherCAT error clear runs only if that
            // succeeds, so the result shown is the first failure.
            MotionControllerResult res = _Motion.BusClearAxisErrorCode(comboBox_axis.SelectedIndex);
            if (res == MotionControllerResult.Success)
                res = _Motion.EtherCATClearErrorCode(0);
            ShowResult(res, button_clearerror.Text);
            RefreshAxis();
        }

        private void comboBox_axis_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshAxis();
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            // While the manager reports IsFreeze, ticks skip the refresh entirely.
            if (MotionControllerContext.Manager.IsFreeze)
                return;
            RefreshAxis();
        }

        private void MotionEtherCATDebugForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Stopping the timer here ends the periodic axis reads once the window has closed.
            timer1.Stop();
        }
    }
}
