using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 轴输入信号表：每轴一行，StatusTypes中的每个信号一列，有效时单元格为绿色，Start后定时刷新。
    /// </summary>
    public class MotionAxisIOInPanel : UserControl
    {
        private DataGridView dataGridView1;
        private Timer timer1;
        private IContainer components = null;

        private MotionControllerBase _Motion = null;
        private MotionControllerAxisIOInStatusTypes _StatusTypes = MotionControllerAxisIOInStatusTypes.None;
        private bool _IsPaused = false;
        private List<MotionControllerAxisIOInStatusTypes> _Columns = new List<MotionControllerAxisIOInStatusTypes>();

        /// <summary>
        /// 能显示的信号，按显示顺序
        /// </summary>
        private static readonly MotionControllerAxisIOInStatusTypes[] kTypes =
        {
            MotionControllerAxisIOInStatusTypes.PEL,
            MotionControllerAxisIOInStatusTypes.MEL,
            MotionControllerAxisIOInStatusTypes.ORG,
            MotionControllerAxisIOInStatusTypes.ALM,
            MotionControllerAxisIOInStatusTypes.INP,
            MotionControllerAxisIOInStatusTypes.EZ,
            MotionControllerAxisIOInStatusTypes.SLP,
            MotionControllerAxisIOInStatusTypes.SLN,
            MotionControllerAxisIOInStatusTypes.InStatusEMG,
            MotionControllerAxisIOInStatusTypes.InStatusDSTP,
        };

        public MotionAxisIOInPanel()
        {
            this.components = new Container();
            this.dataGridView1 = new DataGridView();
            this.timer1 = new Timer(this.components);
            ((ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.BackgroundColor = SystemColors.Window;
            this.dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Dock = DockStyle.Fill;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.RowHeadersVisible = false;
            this.timer1.Interval = 200;
            this.timer1.Tick += new EventHandler(this.timer1_Tick);
            this.Controls.Add(this.dataGridView1);
            this.Name = "MotionAxisIOInPanel";
            this.Size = new Size(400, 150);
            ((ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                timer1.Stop();
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// 要显示的信号(可组合)
        /// </summary>
        public MotionControllerAxisIOInStatusTypes StatusTypes
        {
            get { return _StatusTypes; }
            set
            {
                _StatusTypes = value;
                if (_Motion != null)
                    LayoutUI();
            }
        }

        /// <summary>
        /// 按卡的轴数建表并开始刷新
        /// </summary>
        public void Start(MotionControllerBase motion)
        {
            _Motion = motion;
            if (_Motion == null)
                return;

            LayoutUI();
            _IsPaused = false;
            RefreshState();
            timer1.Start();
        }

        /// <summary>
        /// 停止刷新
        /// </summary>
        public void Stop()
        {
            timer1.Stop();
        }

        /// <summary>
        /// 暂停刷新
        /// </summary>
        public void Pause()
        {
            _IsPaused = true;
        }

        /// <summary>
        /// 恢复刷新
        /// </summary>
        public void Resume()
        {
            _IsPaused = false;
        }

        private void LayoutUI()
        {
            _Columns.Clear();
            dataGridView1.Rows.Clear();
            dataGridView1.Columns.Clear();

            DataGridViewTextBoxColumn axiscol = new DataGridViewTextBoxColumn();
            axiscol.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_1", "轴");
            axiscol.SortMode = DataGridViewColumnSortMode.NotSortable;
            axiscol.Width = 50;
            dataGridView1.Columns.Add(axiscol);

            foreach (MotionControllerAxisIOInStatusTypes type in kTypes)
            {
                if ((_StatusTypes & type) != type)
                    continue;
                _Columns.Add(type);

                DataGridViewTextBoxColumn col = new DataGridViewTextBoxColumn();
                col.HeaderText = TypeToString(type);
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.Width = 50;
                dataGridView1.Columns.Add(col);
            }

            int axisnum = _Motion.AxisFeature.AxisNum;
            for (int axis = 0; axis < axisnum; axis++)
            {
                dataGridView1.Rows.Add();
                dataGridView1.Rows[axis].Cells[0].Value = MotionContext.GetAxisName(axis);
            }
        }

        private static string TypeToString(MotionControllerAxisIOInStatusTypes type)
        {
            switch (type)
            {
                case MotionControllerAxisIOInStatusTypes.PEL:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_2", "正限位");
                case MotionControllerAxisIOInStatusTypes.MEL:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_3", "负限位");
                case MotionControllerAxisIOInStatusTypes.ORG:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_4", "原点");
                case MotionControllerAxisIOInStatusTypes.ALM:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_5", "报警");
                case MotionControllerAxisIOInStatusTypes.INP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_6", "到位");
                case MotionControllerAxisIOInStatusTypes.EZ:
                    return "EZ";
                case MotionControllerAxisIOInStatusTypes.SLP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_7", "正减速");
                case MotionControllerAxisIOInStatusTypes.SLN:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_8", "负减速");
                case MotionControllerAxisIOInStatusTypes.InStatusEMG:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_9", "急停");
                case MotionControllerAxisIOInStatusTypes.InStatusDSTP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_10", "减速停止");
            }
            return type.ToString();
        }

        private static bool GetStatus(MotionControllerBase.AxisIOInStatus status, MotionControllerAxisIOInStatusTypes type)
        {
            switch (type)
            {
                case MotionControllerAxisIOInStatusTypes.PEL:
                    return status.ELP;
                case MotionControllerAxisIOInStatusTypes.MEL:
                    return status.ELN;
                case MotionControllerAxisIOInStatusTypes.ORG:
                    return status.ORG;
                case MotionControllerAxisIOInStatusTypes.ALM:
                    return status.ALM;
                case MotionControllerAxisIOInStatusTypes.INP:
                    return status.INP;
                case MotionControllerAxisIOInStatusTypes.EZ:
                    return status.EZ;
                case MotionControllerAxisIOInStatusTypes.SLP:
                    return status.SLP;
                case MotionControllerAxisIOInStatusTypes.SLN:
                    return status.SLN;
                case MotionControllerAxisIOInStatusTypes.InStatusEMG:
                    return status.EMG;
                case MotionControllerAxisIOInStatusTypes.InStatusDSTP:
                    return status.DSTP;
            }
            return false;
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            if (_IsPaused || MotionControllerContext.Manager.IsFreeze)
                return;
            RefreshState();
        }

        /// <summary>
        /// 读一次所有轴的输入信号并显示
        /// </summary>
        private void RefreshState()
        {
            if (_Motion == null || !_Motion.IsConnected)
                return;

            int axisnum = Math.Min(_Motion.AxisFeature.AxisNum, dataGridView1.Rows.Count);
            for (int axis = 0; axis < axisnum; axis++)
            {
                MotionControllerBase.AxisIOInStatus status = new MotionControllerBase.AxisIOInStatus();
                bool ok = _Motion.ReadAxisIOIn(axis, status) == MotionControllerResult.Success;
                for (int i = 0; i < _Columns.Count; i++)
                {
                    DataGridViewCell cell = dataGridView1.Rows[axis].Cells[i + 1];
                    bool on = ok && GetStatus(status, _Columns[i]);
                    string txt = ok ? (on ? "ON" : "OFF") : "--";
                    if (!object.Equals(cell.Value, txt))
                    {
                        cell.Value = txt;
                        cell.Style.BackColor = on ? Color.LimeGreen : SystemColors.Window;
                    }
                }
            }
        }
    }
}
