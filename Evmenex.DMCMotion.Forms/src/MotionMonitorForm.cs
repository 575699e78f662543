/*
 * Shows live bus diagnostics for one motion card. The constructor fills one grid row per axis,
 * reads the bus axis and IO counts once, takes a first reading and starts a 500 ms timer; each
 * tick repeats that reading unless the controller manager is frozen. Every clear button calls the
 * card and then refreshes at once, so the result shows without waiting for a tick. Bus errors are
 * read and cleared through the RTEX calls when RTEXFeature.Enabled is set, otherwise through the
 * EtherCAT calls.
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
    /// 总线监视窗口(EtherCAT、RTEX卡)：总线耗时与预处理时间，总线轴数与IO数，总线错误码，
    /// 每轴的总线输入输出与轴错误码，可清除。
    /// </summary>
    public class MotionMonitorForm : Form
    {
        /// <summary>
        /// 每轴总线输入输出的位数
        /// </summary>
        private const int kAxisIOBits = 32;

        private IContainer components = null;
        private Timer timer1;
        private GroupBox groupBox_bus;
        private Label label_axisnum;
        private Label label_ionum;
        private Label label_consume;
        private Label label_preline;
        private Label label_buserror;
        private Button button_clearconsume;
        private Button button_clearbuserror;
        private Button button_clearaxiserror;
        private DataGridView dataGridView_axis;

        private MotionControllerBase _Motion = null;

        public MotionMonitorForm(MotionControllerBase motion)
        {
            _Motion = motion;
            InitializeComponent();
            if (_Motion != null)
            {
                this.Text = string.Format("{0} - {1}{2}", this.Text, _Motion.ControllerFeature.ModelName, _Motion.ControllerFeature.CardId);
                // Row index equals axis number; RefreshState and the clear-axis button both rely
                // on that order.
                for (int axis = 0; axis < _Motion.AxisFeature.AxisNum; axis++)
                {
                    dataGridView_axis.Rows.Add();
                    dataGridView_axis.Rows[axis].Cells[0].Value = MotionContext.GetAxisName(axis);
                }
                // Axis and IO counts are read only here, not on each tick.
                RefreshBusNum();
                RefreshState();
                // With no controller the grid stays empty and the timer never starts, so no tick
                // touches a null _Motion.
                timer1.Start();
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
        /// The timer is created in components, so Dispose also disposes it. Grid columns are, by
        /// index, axis name, bus input, bus output, axis error code and description, the last one
        /// filling the spare width.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.timer1 = new Timer(this.components);
            this.groupBox_bus = new GroupBox();
            this.label_axisnum = new Label();
            this.label_ionum = new Label();
            this.label_consume = new Label();
            this.label_preline = new Label();
            this.label_buserror = new Label();
            this.button_clearconsume = new Button();
            this.button_clearbuserror = new Button();
            this.button_clearaxiserror = new Button();
            this.dataGridView_axis = new DataGridView();
            ((ISupportInitialize)(this.dataGridView_axis)).BeginInit();
            this.groupBox_bus.SuspendLayout();
            this.SuspendLayout();
            // 
            // timer1
            // 
            this.timer1.Interval = 500;
            this.timer1.Tick += new EventHandler(this.timer1_Tick);
            // 
            // groupBox_bus
            // 
            this.groupBox_bus.Controls.Add(this.label_axisnum);
            this.groupBox_bus.Controls.Add(this.label_ionum);
            this.groupBox_bus.Controls.Add(this.label_consume);
            this.groupBox_bus.Controls.Add(this.label_preline);
            this.groupBox_bus.Controls.Add(this.label_buserror);
            this.groupBox_bus.Controls.Add(this.button_clearconsume);
            this.groupBox_bus.Controls.Add(this.button_clearbuserror);
            this.groupBox_bus.Controls.Add(this.button_clearaxiserror);
            this.groupBox_bus.Dock = DockStyle.Top;
            this.groupBox_bus.Name = "groupBox_bus";
            this.groupBox_bus.Size = new Size(700, 150);
            this.groupBox_bus.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_1", "总线");
            // 
            // label_axisnum
            // 
            this.label_axisnum.Location = new Point(12, 20);
            this.label_axisnum.Name = "label_axisnum";
            this.label_axisnum.Size = new Size(200, 20);
            // 
            // label_ionum
            // 
            this.label_ionum.Location = new Point(220, 20);
            this.label_ionum.Name = "label_ionum";
            this.label_ionum.Size = new Size(250, 20);
            // 
            // label_consume
            // 
            this.label_consume.Location = new Point(12, 45);
            this.label_consume.Name = "label_consume";
            this.label_consume.Size = new Size(460, 20);
            // 
            // label_preline
            // 
            this.label_preline.Location = new Point(12, 70);
            this.label_preline.Name = "label_preline";
            this.label_preline.Size = new Size(460, 20);
            // 
            // label_buserror
            // 
            this.label_buserror.Location = new Point(12, 95);
            this.label_buserror.Name = "label_buserror";
            this.label_buserror.Size = new Size(460, 20);
            // 
            // button_clearconsume
            // 
            this.button_clearconsume.Location = new Point(490, 43);
            this.button_clearconsume.Name = "button_clearconsume";
            this.button_clearconsume.Size = new Size(190, 25);
            this.button_clearconsume.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_2", "清除时间统计");
            this.button_clearconsume.UseVisualStyleBackColor = true;
            this.button_clearconsume.Click += new EventHandler(this.button_clearconsume_Click);
            // 
            // button_clearbuserror
            // 
            this.button_clearbuserror.Location = new Point(490, 93);
            this.button_clearbuserror.Name = "button_clearbuserror";
            this.button_clearbuserror.Size = new Size(190, 25);
            this.button_clearbuserror.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_3", "清除总线错误");
            this.button_clearbuserror.UseVisualStyleBackColor = true;
            this.button_clearbuserror.Click += new EventHandler(this.button_clearbuserror_Click);
            // 
            // button_clearaxiserror
            // 
            this.button_clearaxiserror.Location = new Point(490, 118);
            this.button_clearaxiserror.Name = "button_clearaxiserror";
            this.button_clearaxiserror.Size = new Size(190, 25);
            this.button_clearaxiserror.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_4", "清除所选轴错误码");
            this.button_clearaxiserror.UseVisualStyleBackColor = true;
            this.button_clearaxiserror.Click += new EventHandler(this.button_clearaxiserror_Click);
            // 
            // dataGridView_axis
            // 
            this.dataGridView_axis.AllowUserToAddRows = false;
            this.dataGridView_axis.AllowUserToDeleteRows = false;
            this.dataGridView_axis.AllowUserToResizeRows = false;
            this.dataGridView_axis.BackgroundColor = SystemColors.Window;
            this.dataGridView_axis.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView_axis.Columns.Add("axis", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_5", "轴"));
            this.dataGridView_axis.Columns.Add("in", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_6", "总线输入"));
            this.dataGridView_axis.Columns.Add("out", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_7", "总线输出"));
            this.dataGridView_axis.Columns.Add("error", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_8", "轴错误码"));
            this.dataGridView_axis.Columns.Add("desc", AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_9", "说明"));
            this.dataGridView_axis.Columns[4].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridView_axis.Dock = DockStyle.Fill;
            this.dataGridView_axis.MultiSelect = false;
            this.dataGridView_axis.Name = "dataGridView_axis";
            this.dataGridView_axis.ReadOnly = true;
            this.dataGridView_axis.RowHeadersVisible = false;
            this.dataGridView_axis.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            // 
            // MotionMonitorForm
            // 
            this.ClientSize = new Size(700, 500);
            this.Controls.Add(this.dataGridView_axis);
            this.Controls.Add(this.groupBox_bus);
            this.Name = "MotionMonitorForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_10", "总线监视");
            this.FormClosed += new FormClosedEventHandler(this.MotionMonitorForm_FormClosed);
            ((ISupportInitialize)(this.dataGridView_axis)).EndInit();
            this.groupBox_bus.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// 总线轴数与IO数
        /// </summary>
        private void RefreshBusNum()
        {
            // Each count falls back to a dashed label when the card call fails.
            int axisnum = 0;
            if (_Motion.BusGetAxisNum(ref axisnum) == MotionControllerResult.Success)
                label_axisnum.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_11", "总线轴数：{0}"), axisnum);
            else
                label_axisnum.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_12", "总线轴数：--");

            int innum = 0, outnum = 0;
            if (_Motion.BusGetIONum(ref innum, ref outnum) == MotionControllerResult.Success)
                label_ionum.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_13", "总线IO：输入{0}，输出{1}"), innum, outnum);
            else
                label_ionum.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_14", "总线IO：--");
        }

        /// <summary>
        /// 读一次时间统计、总线错误码与每轴的总线IO和错误码
        /// </summary>
        private void RefreshState()
        {
            // While disconnected the labels and cells keep their last values.
            if (!_Motion.IsConnected)
                return;

            uint average = 0, max = 0;
            ulong cycles = 0;
            if (_Motion.BusGetConsumeTime(ref average, ref max, ref cycles) == MotionControllerResult.Success)
                label_consume.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_15", "总线耗时：平均{0}us，最大{1}us，周期数{2}"), average, max, cycles);
            else
                label_consume.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_16", "总线耗时：--");

            average = 0;
            max = 0;
            cycles = 0;
            // Only index 0 is read here, as with the bus error code below.
            if (_Motion.BusGetPrelineTime(0, ref average, ref max, ref cycles) == MotionControllerResult.Success)
                label_preline.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_17", "预处理时间：平均{0}us，最大{1}us，周期数{2}"), average, max, cycles);
            else
                label_preline.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_18", "预处理时间：--");

            int buserror = 0;
            MotionControllerResult res = _Motion.RTEXFeature.Enabled ? _Motion.RTEXGetErrorCode(0, ref buserror) : _Motion.EtherCATGetErrorCode(0, ref buserror);
            if (res == MotionControllerResult.Success)
                label_buserror.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_19", "总线错误码：{0}"), MotionFormUtil.IntToHexString(buserror, 4));
            else
                label_buserror.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionMonitorForm_20", "总线错误码：--");

            for (int axis = 0; axis < dataGridView_axis.Rows.Count; axis++)
            {
                DataGridViewRow row = dataGridView_axis.Rows[axis];
                // Each read gets a fresh 32-element array, which ToUInt packs into one word; it is
                // cast to int for MotionFormUtil.IntToHexString.
                bool[] ins = new bool[kAxisIOBits];
                SetCell(row.Cells[1], _Motion.BusGetAxisIOIn(axis, ins) == MotionControllerResult.Success ? MotionFormUtil.IntToHexString((int)ToUInt(ins), 8) : "--");
                bool[] outs = new bool[kAxisIOBits];
                SetCell(row.Cells[2], _Motion.BusGetAxisIOOut(axis, outs) == MotionControllerResult.Success ? MotionFormUtil.IntToHexString((int)ToUInt(outs), 8) : "--");

                int code = 0;
                if (_Motion.BusGetAxisErrorCode(axis, ref code) == MotionControllerResult.Success)
                {
                    SetCell(row.Cells[3], MotionFormUtil.IntToHexString(code, 4));
                    // A zero code leaves the description empty, and a null description is also
                    // shown as empty.
                    SetCell(row.Cells[4], code == 0 ? "" : (_Motion.BusGetErrorCodeDescription(code) ?? ""));
                }
                else
                {
                    SetCell(row.Cells[3], "--");
                    SetCell(row.Cells[4], "");
                }
            }
        }

        /// <summary>
        /// Writes only when the text differs, so cells that did not change are not reassigned on
        /// every tick.
        /// </summary>
        private static void SetCell(DataGridViewCell cell, string txt)
        {
            if (!object.Equals(cell.Value, txt))
                cell.Value = txt;
        }

        /// <summary>
        /// Sets bit i for each true entry i, for at most 32 entries: {true, false, true} gives 5.
        /// </summary>
        private static uint ToUInt(bool[] bits)
        {
            uint value = 0;
            for (int i = 0; i < bits.Length && i < 32; i++)
            {
                if (bits[i])
                    value |= 1u << i;
            }
            return value;
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            // While the manager is frozen the tick skips reading; the timer keeps running and
            // reading resumes once it is unfrozen.
            if (MotionControllerContext.Manager.IsFreeze)
                return;
            RefreshState();
        }

        private void button_clearconsume_Click(object sender, EventArgs e)
        {
            // The call's result is ignored; the refresh shows whatever the card now reports.
            _Motion.BusClearConsumeTime();
            RefreshState();
        }

        private void button_clearbuserror_Click(object sender, EventArgs e)
        {
            if (_Motion.RTEXFeature.Enabled)
                _Motion.RTEXClearErrorCode(0);
            else
                _Motion.EtherCATClearErrorCode(0);
            RefreshState();
        }

        private void button_clearaxiserror_Click(object sender, EventArgs e)
        {
            // With no selected row nothing is cleared; otherwise the row index is used as the axis
            // number.
            if (dataGridView_axis.CurrentRow == null)
                return;
            _Motion.BusClearAxisErrorCode(dataGridView_axis.CurrentRow.Index);
            RefreshState();
        }

        private void MotionMonitorForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Stops polling once the window is closed.
            timer1.Stop();
        }
    }
}
