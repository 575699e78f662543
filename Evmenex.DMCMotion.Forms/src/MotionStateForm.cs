/*
 * Shows the live state of a motion controller: axis values, axis input signals, general inputs and
 * outputs, emergency stop, and CAN expansion node IO when the card has one. With a controller,
 * LayoutUI sets up and starts the axis panels and creates one label per input and one button-style
 * checkbox per output. It adds the CAN tab only when the card reports a connected CAN bus with at
 * least one node. A 200 ms timer then calls RefreshIO, which reads each point and turns the
 * control green when it is on. Clicking an output writes the opposite of the shown state and reads
 * back. Closing the form stops the timer and every panel that was started.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 状态监视窗口：轴位置、速度与状态，轴输入信号，通用输入输出(点击输出可切换)，急停；
    /// 带CAN扩展的卡另有CAN节点的输入输出与AD/DA。
    /// </summary>
    public class MotionStateForm : Form
    {
        /// <summary>
        /// CAN扩展IO节点的输入输出点数
        /// </summary>
        private const int kCANIONum = 16;
        /// <summary>
        /// CAN扩展IO节点的AD、DA通道数
        /// </summary>
        private const int kCANADNum = 4;
        private const int kCANDANum = 2;

        /// <summary>
        /// Owns the timer, so Dispose also disposes it.
        /// </summary>
        private IContainer components = null;
        private Timer timer1;
        private SplitContainer splitContainer1;
        private GroupBox groupBox_axis;
        private SplitContainer splitContainer2;
        private MotionAxisStatePanel motionAxisStatePanel1;
        private MotionAxisIOInPanel motionAxisIOInPanel1;
        private TabControl tabControl1;
        private TabPage tabPage_io;
        private TabPage tabPage_can;
        private Label label_emg;
        private GroupBox groupBox_in;
        private GroupBox groupBox_out;
        private FlowLayoutPanel flowLayoutPanel_in;
        private FlowLayoutPanel flowLayoutPanel_out;
        private ComboBox comboBox_cannode;
        private GroupBox groupBox_canin;
        private GroupBox groupBox_canout;
        private FlowLayoutPanel flowLayoutPanel_canin;
        private FlowLayoutPanel flowLayoutPanel_canout;
        private CANADDAPanel canaddaPanel1;

        /// <summary>
        /// When null, LayoutUI never runs and the timer never starts.
        /// </summary>
        private MotionControllerBase _Motion = null;
        /// <summary>
        /// In these four lists the index equals the IO number; RefreshIO reads point i into element
        /// i.
        /// </summary>
        private List<Label> _InLabels = new List<Label>();
        private List<CheckBox> _OutBoxes = new List<CheckBox>();
        private List<Label> _CANInLabels = new List<Label>();
        private List<CheckBox> _CANOutBoxes = new List<CheckBox>();
        /// <summary>
        /// CAN节点数，0表示没有CAN扩展
        /// </summary>
        private int _CANNodeNum = 0;

        public MotionStateForm(MotionControllerBase motion)
        {
            _Motion = motion;
            InitializeComponent();
            if (_Motion != null)
            {
                this.Text = string.Format("{0} - {1}{2}", this.Text, _Motion.ControllerFeature.ModelName, _Motion.ControllerFeature.CardId);
                // LayoutUI uses the controller's feature objects, so it only runs with a
                // controller.
                LayoutUI();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// tabPage_can is created but not added to tabControl1 here; LayoutUI adds it only when CAN
        /// nodes are found.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.timer1 = new Timer(this.components);
            this.splitContainer1 = new SplitContainer();
            this.groupBox_axis = new GroupBox();
            this.splitContainer2 = new SplitContainer();
            this.motionAxisStatePanel1 = new MotionAxisStatePanel();
            this.motionAxisIOInPanel1 = new MotionAxisIOInPanel();
            this.tabControl1 = new TabControl();
            this.tabPage_io = new TabPage();
            this.tabPage_can = new TabPage();
            this.label_emg = new Label();
            this.groupBox_in = new GroupBox();
            this.groupBox_out = new GroupBox();
            this.flowLayoutPanel_in = new FlowLayoutPanel();
            this.flowLayoutPanel_out = new FlowLayoutPanel();
            this.comboBox_cannode = new ComboBox();
            this.groupBox_canin = new GroupBox();
            this.groupBox_canout = new GroupBox();
            this.flowLayoutPanel_canin = new FlowLayoutPanel();
            this.flowLayoutPanel_canout = new FlowLayoutPanel();
            this.canaddaPanel1 = new CANADDAPanel();
            this.SuspendLayout();
            // 
            // timer1
            // 
            this.timer1.Interval = 200;
            this.timer1.Tick += new EventHandler(this.timer1_Tick);
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = Orientation.Horizontal;
            this.splitContainer1.Panel1.Controls.Add(this.groupBox_axis);
            this.splitContainer1.Panel2.Controls.Add(this.tabControl1);
            this.splitContainer1.Size = new Size(900, 780);
            this.splitContainer1.SplitterDistance = 280;
            // 
            // groupBox_axis
            // 
            this.groupBox_axis.Controls.Add(this.splitContainer2);
            this.groupBox_axis.Dock = DockStyle.Fill;
            this.groupBox_axis.Name = "groupBox_axis";
            this.groupBox_axis.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_1", "轴状态");
            // 
            // splitContainer2
            // 
            this.splitContainer2.Dock = DockStyle.Fill;
            this.splitContainer2.Name = "splitContainer2";
            this.splitContainer2.Panel1.Controls.Add(this.motionAxisStatePanel1);
            this.splitContainer2.Panel2.Controls.Add(this.motionAxisIOInPanel1);
            this.splitContainer2.Size = new Size(890, 280);
            this.splitContainer2.SplitterDistance = 460;
            // 
            // motionAxisStatePanel1
            // 
            this.motionAxisStatePanel1.Dock = DockStyle.Fill;
            this.motionAxisStatePanel1.Name = "motionAxisStatePanel1";
            // 
            // motionAxisIOInPanel1
            // 
            this.motionAxisIOInPanel1.Dock = DockStyle.Fill;
            this.motionAxisIOInPanel1.Name = "motionAxisIOInPanel1";
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage_io);
            this.tabControl1.Dock = DockStyle.Fill;
            this.tabControl1.Name = "tabControl1";
            // 
            // tabPage_io
            // 
            this.tabPage_io.Controls.Add(this.groupBox_out);
            this.tabPage_io.Controls.Add(this.groupBox_in);
            this.tabPage_io.Controls.Add(this.label_emg);
            this.tabPage_io.Name = "tabPage_io";
            this.tabPage_io.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_2", "通用IO");
            this.tabPage_io.UseVisualStyleBackColor = true;
            // 
            // label_emg
            // 
            this.label_emg.Dock = DockStyle.Top;
            this.label_emg.Name = "label_emg";
            this.label_emg.Size = new Size(800, 24);
            this.label_emg.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // groupBox_in
            // 
            this.groupBox_in.Controls.Add(this.flowLayoutPanel_in);
            this.groupBox_in.Dock = DockStyle.Top;
            this.groupBox_in.Name = "groupBox_in";
            this.groupBox_in.Size = new Size(800, 130);
            this.groupBox_in.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_3", "输入");
            // 
            // groupBox_out
            // 
            this.groupBox_out.Controls.Add(this.flowLayoutPanel_out);
            this.groupBox_out.Dock = DockStyle.Fill;
            this.groupBox_out.Name = "groupBox_out";
            this.groupBox_out.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_4", "输出(点击切换)");
            // 
            // flowLayoutPanel_in
            // 
            this.flowLayoutPanel_in.AutoScroll = true;
            this.flowLayoutPanel_in.Dock = DockStyle.Fill;
            this.flowLayoutPanel_in.Name = "flowLayoutPanel_in";
            // 
            // flowLayoutPanel_out
            // 
            this.flowLayoutPanel_out.AutoScroll = true;
            this.flowLayoutPanel_out.Dock = DockStyle.Fill;
            this.flowLayoutPanel_out.Name = "flowLayoutPanel_out";
            // 
            // tabPage_can
            // 
            this.tabPage_can.Controls.Add(this.canaddaPanel1);
            this.tabPage_can.Controls.Add(this.groupBox_canout);
            this.tabPage_can.Controls.Add(this.groupBox_canin);
            this.tabPage_can.Controls.Add(this.comboBox_cannode);
            this.tabPage_can.Name = "tabPage_can";
            this.tabPage_can.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_5", "CAN扩展");
            this.tabPage_can.UseVisualStyleBackColor = true;
            // 
            // comboBox_cannode
            // 
            this.comboBox_cannode.Dock = DockStyle.Top;
            this.comboBox_cannode.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBox_cannode.Name = "comboBox_cannode";
            this.comboBox_cannode.SelectedIndexChanged += new EventHandler(this.comboBox_cannode_SelectedIndexChanged);
            // 
            // groupBox_canin
            // 
            this.groupBox_canin.Controls.Add(this.flowLayoutPanel_canin);
            this.groupBox_canin.Dock = DockStyle.Top;
            this.groupBox_canin.Name = "groupBox_canin";
            this.groupBox_canin.Size = new Size(800, 90);
            this.groupBox_canin.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_3", "输入");
            // 
            // groupBox_canout
            // 
            this.groupBox_canout.Controls.Add(this.flowLayoutPanel_canout);
            this.groupBox_canout.Dock = DockStyle.Top;
            this.groupBox_canout.Name = "groupBox_canout";
            this.groupBox_canout.Size = new Size(800, 90);
            this.groupBox_canout.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_4", "输出(点击切换)");
            // 
            // flowLayoutPanel_canin
            // 
            this.flowLayoutPanel_canin.AutoScroll = true;
            this.flowLayoutPanel_canin.Dock = DockStyle.Fill;
            this.flowLayoutPanel_canin.Name = "flowLayoutPanel_canin";
            // 
            // flowLayoutPanel_canout
            // 
            this.flowLayoutPanel_canout.AutoScroll = true;
            this.flowLayoutPanel_canout.Dock = DockStyle.Fill;
            this.flowLayoutPanel_canout.Name = "flowLayoutPanel_canout";
            // 
            // canaddaPanel1
            // 
            this.canaddaPanel1.Dock = DockStyle.Fill;
            this.canaddaPanel1.Name = "canaddaPanel1";
            // 
            // MotionStateForm
            // 
            this.ClientSize = new Size(900, 780);
            this.Controls.Add(this.splitContainer1);
            this.Name = "MotionStateForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_6", "状态监视");
            this.FormClosed += new FormClosedEventHandler(this.MotionStateForm_FormClosed);
            this.ResumeLayout(false);
        }

        private void LayoutUI()
        {
            // 轴状态：总线卡另外显示轴状态机与轴错误码
            MotionControllerAxisProperty properties = MotionControllerAxisProperty.CmdPosition | MotionControllerAxisProperty.Position
                | MotionControllerAxisProperty.Velocity | MotionControllerAxisProperty.AxisMotionStatus;
            // EtherCAT cards also show the axis state machine.
            if (_Motion.EtherCATFeature.Enabled)
                properties |= MotionControllerAxisProperty.AxisState;
            // EtherCAT and RTEX cards also show the axis error code.
            if (_Motion.EtherCATFeature.Enabled || _Motion.RTEXFeature.Enabled)
                properties |= MotionControllerAxisProperty.AxisErrorCode;
            motionAxisStatePanel1.AxisProperties = properties;
            // Properties are set before Start so the panel begins with the chosen columns.
            motionAxisStatePanel1.Start(_Motion);

            motionAxisIOInPanel1.StatusTypes = _Motion.AxisFeature.AxisIOInStatusType;
            motionAxisIOInPanel1.Start(_Motion);

            for (int i = 0; i < _Motion.IOFeature.InNum; i++)
            {
                // Uses the configured IO name, or IN plus the index when none is set.
                Label label = CreateInLabel("label_in" + i, IOName(MotionContext.GetIOInName(i), "IN", i));
                _InLabels.Add(label);
                flowLayoutPanel_in.Controls.Add(label);
            }
            for (int i = 0; i < _Motion.IOFeature.OutNum; i++)
            {
                CheckBox box = CreateOutBox("checkBox_out" + i, IOName(MotionContext.GetIOOutName(i), "OUT", i), i);
                // Hooked to Click because AutoCheck is off: clicking does not change Checked, and
                // the handler decides what to write.
                box.Click += new EventHandler(this.checkBox_out_Click);
                _OutBoxes.Add(box);
                flowLayoutPanel_out.Controls.Add(box);
            }

            // CAN扩展节点：卡支持CAN且已连接节点时才显示
            if (_Motion.CANFeature.Enabled)
            {
                int nodenum = 0;
                CANStates state = CANStates.Disconnect;
                // _CANNodeNum stays 0, and the CAN tab stays hidden, unless the read succeeds,
                // reports Connect and gives at least one node.
                if (_Motion.CANGetState(ref nodenum, ref state) == MotionControllerResult.Success && state == CANStates.Connect && nodenum > 0)
                {
                    _CANNodeNum = nodenum;
                }
            }
            if (_CANNodeNum > 0)
            {
                tabControl1.Controls.Add(tabPage_can);
                // One shared set of 16 inputs and 16 outputs shows whichever node is selected in
                // the combo box.
                for (int i = 0; i < kCANIONum; i++)
                {
                    Label label = CreateInLabel("label_canin" + i, string.Format("IN{0}", i));
                    _CANInLabels.Add(label);
                    flowLayoutPanel_canin.Controls.Add(label);

                    CheckBox box = CreateOutBox("checkBox_canout" + i, string.Format("OUT{0}", i), i);
                    box.Click += new EventHandler(this.checkBox_canout_Click);
                    _CANOutBoxes.Add(box);
                    flowLayoutPanel_canout.Controls.Add(box);
                }
                for (int node = 1; node <= _CANNodeNum; node++)
                {
                    // Nodes are numbered from 1, so combo index i stands for node id i+1.
                    comboBox_cannode.Items.Add(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_7", "节点{0}"), node));
                }
                // The panel gets the controller before the next line, because setting
                // SelectedIndex fires SelectedIndexChanged, which sets up and starts the panel.
                canaddaPanel1.SetMotion(_Motion);
                comboBox_cannode.SelectedIndex = 0;
            }

            // One read before the timer starts, so the controls show real state at once.
            RefreshIO();
            timer1.Start();
        }

        /// <summary>
        /// 设置中的IO名称，没有命名时为IN0、OUT0这样的编号
        /// </summary>
        private static string IOName(string name, string prefix, int io)
        {
            // For example, a null or empty name with prefix OUT and io 3 gives OUT3.
            return string.IsNullOrEmpty(name) ? prefix + io : name;
        }

        private static Label CreateInLabel(string name, string text)
        {
            Label label = new Label();
            label.Name = name;
            label.Text = text;
            label.Size = new Size(80, 24);
            label.TextAlign = ContentAlignment.MiddleCenter;
            label.BorderStyle = BorderStyle.FixedSingle;
            return label;
        }

        private static CheckBox CreateOutBox(string name, string text, int io)
        {
            CheckBox box = new CheckBox();
            box.Name = name;
            box.Text = text;
            // The IO number, unboxed as int by the click handlers.
            box.Tag = io;
            box.Appearance = Appearance.Button;
            box.Size = new Size(80, 24);
            box.TextAlign = ContentAlignment.MiddleCenter;
            box.AutoCheck = false;
            return box;
        }

        private static void ShowState(Control ctl, bool on)
        {
            Color color = on ? Color.LimeGreen : SystemColors.Control;
            // Assigns only on change to avoid needless repaints. Setting Checked from code does
            // not raise Click, so no write is triggered.
            if (ctl.BackColor != color)
                ctl.BackColor = color;
            CheckBox box = ctl as CheckBox;
            if (box != null && box.Checked != on)
                box.Checked = on;
        }

        /// <summary>
        /// 读一次通用IO、急停与CAN节点IO并显示
        /// </summary>
        private void RefreshIO()
        {
            // When disconnected nothing is read, and the controls keep their last shown state.
            if (_Motion == null || !_Motion.IsConnected)
                return;

            for (int i = 0; i < _InLabels.Count; i++)
            {
                bool status = false;
                // A failed read leaves that control as it was.
                if (_Motion.ReadIOIn(i, ref status) == MotionControllerResult.Success)
                    ShowState(_InLabels[i], status);
            }
            for (int i = 0; i < _OutBoxes.Count; i++)
            {
                bool status = false;
                if (_Motion.ReadIOOut(i, ref status) == MotionControllerResult.Success)
                    ShowState(_OutBoxes[i], status);
            }

            bool emg = false;
            if (_Motion.ReadEmg(ref emg) == MotionControllerResult.Success)
            {
                label_emg.Text = emg ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_8", "急停：有效")
                    : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_9", "急停：无效");
                label_emg.ForeColor = emg ? Color.Red : SystemColors.ControlText;
            }
            else
            {
                // On a failed read only the text changes; the color stays as last set.
                label_emg.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionStateForm_10", "急停：--");
            }

            if (_CANNodeNum > 0 && comboBox_cannode.SelectedIndex >= 0)
            {
                // Index 0 is node 1.
                int nodeid = comboBox_cannode.SelectedIndex + 1;
                // Arrays sized for 16 points for the call to fill; a failed call leaves the
                // controls unchanged.
                bool[] ins = new bool[kCANIONum];
                if (_Motion.CANReadIOIn(nodeid, ins) == MotionControllerResult.Success)
                {
                    for (int i = 0; i < kCANIONum; i++)
                        ShowState(_CANInLabels[i], ins[i]);
                }
                bool[] outs = new bool[kCANIONum];
                if (_Motion.CANReadIOOut(nodeid, outs) == MotionControllerResult.Success)
                {
                    for (int i = 0; i < kCANIONum; i++)
                        ShowState(_CANOutBoxes[i], outs[i]);
                }
            }
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            // Skips polling while the controller manager reports IsFreeze.
            if (MotionControllerContext.Manager.IsFreeze)
                return;
            RefreshIO();
        }

        private void checkBox_out_Click(object sender, EventArgs e)
        {
            CheckBox box = sender as CheckBox;
            int io = (int)box.Tag;
            // Writes the inverse of the shown state, e.g. shown on writes false. The result is not
            // checked, and RefreshIO then shows what the card actually reports.
            _Motion.WriteIOOut(io, !box.Checked);
            RefreshIO();
        }

        private void checkBox_canout_Click(object sender, EventArgs e)
        {
            if (comboBox_cannode.SelectedIndex < 0)
                return;
            CheckBox box = sender as CheckBox;
            int io = (int)box.Tag;
            // Writes to the node selected in the combo box (index + 1).
            _Motion.CANWriteIOOut(comboBox_cannode.SelectedIndex + 1, io, !box.Checked);
            RefreshIO();
        }

        private void comboBox_cannode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (comboBox_cannode.SelectedIndex < 0)
                return;
            // Stops refreshing before retargeting, then sets node id and the 4 AD and 2 DA
            // channels before restarting.
            canaddaPanel1.StopAutoRefresh();
            canaddaPanel1.SetNodeId(comboBox_cannode.SelectedIndex + 1);
            canaddaPanel1.SetNum(kCANADNum, kCANDANum);
            canaddaPanel1.RunAutoRefresh();
            RefreshIO();
        }

        private void MotionStateForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            timer1.Stop();
            motionAxisStatePanel1.Stop();
            motionAxisIOInPanel1.Stop();
            // The CAN panel only started refreshing when nodes were found, so it is only stopped
            // in that case.
            if (_CANNodeNum > 0)
                canaddaPanel1.StopAutoRefresh();
        }
    }
}
