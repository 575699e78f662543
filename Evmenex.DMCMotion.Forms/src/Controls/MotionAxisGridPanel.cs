/*
 * Base for read-only panels with one row per axis of a motion controller, refreshed by a WinForms
 * timer. A subclass supplies LayoutUI, which can call LayoutGrid, and RefreshState. Start stores
 * the controller, builds the grid, fills it once and starts the timer. Each tick refreshes unless
 * Pause was called or the shared controller manager is frozen. Stop halts the timer, and a later
 * Start rebuilds the grid and restarts it.
 */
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
    /// 每轴一行的表格(轴状态表、轴输入信号表共用)：Start后按卡的轴数建表并定时刷新。
    /// </summary>
    public abstract class MotionAxisGridPanel : UserControl
    {
        protected DataGridView dataGridView1;
        private Timer timer1;
        private IContainer components = null;

        protected MotionControllerBase _Motion = null;
        private bool _IsPaused = false;

        /// <summary>
        /// interval is the timer period in milliseconds; the grid is read-only, and users cannot
        /// add, delete or resize rows.
        /// </summary>
        protected MotionAxisGridPanel(int interval)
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
            this.timer1.Interval = interval;
            this.timer1.Tick += new EventHandler(this.timer1_Tick);
            this.Controls.Add(this.dataGridView1);
            this.Name = GetType().Name;
            this.Size = new Size(400, 150);
            ((ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The timer is stopped first, which ends refreshing before the components
                // container disposes it.
                timer1.Stop();
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// 按卡的轴数建表并开始刷新
        /// </summary>
        public void Start(MotionControllerBase motion)
        {
            _Motion = motion;
            // A null controller returns before any grid is built or the timer is started.
            if (_Motion == null)
                return;

            LayoutUI();
            // Start clears any earlier Pause, then refreshes once straight away, so the grid is
            // filled before the first tick.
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
        /// 暂停刷新(例如所在页不在前面时)
        /// </summary>
        public void Pause()
        {
            // Pause only sets a flag: the timer keeps running, and each tick returns early until
            // Resume.
            _IsPaused = true;
        }

        /// <summary>
        /// 恢复刷新
        /// </summary>
        public void Resume()
        {
            _IsPaused = false;
        }

        /// <summary>
        /// 建表：第一列为轴名，其后每个标题一列，每轴一行
        /// </summary>
        protected void LayoutGrid(string axisHeader, int axisWidth, List<string> headers, int width)
        {
            // Rows and columns are cleared first, so a second call rebuilds the table instead of
            // appending to it.
            dataGridView1.Rows.Clear();
            dataGridView1.Columns.Clear();

            DataGridViewTextBoxColumn axiscol = new DataGridViewTextBoxColumn();
            axiscol.HeaderText = axisHeader;
            axiscol.SortMode = DataGridViewColumnSortMode.NotSortable;
            axiscol.Width = axisWidth;
            dataGridView1.Columns.Add(axiscol);

            foreach (string header in headers)
            {
                DataGridViewTextBoxColumn col = new DataGridViewTextBoxColumn();
                col.HeaderText = header;
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.Width = width;
                dataGridView1.Columns.Add(col);
            }

            // The row index equals the axis number, so RefreshState can address cells by axis; for
            // example, a card with 4 axes gets rows 0 to 3, each named by
            // MotionContext.GetAxisName. This reads _Motion, so it needs Start to have set it.
            int axisnum = _Motion.AxisFeature.AxisNum;
            for (int axis = 0; axis < axisnum; axis++)
            {
                dataGridView1.Rows.Add();
                dataGridView1.Rows[axis].Cells[0].Value = MotionContext.GetAxisName(axis);
            }
        }

        protected abstract void LayoutUI();

        /// <summary>
        /// 读一次所有轴并显示
        /// </summary>
        protected abstract void RefreshState();

        private void timer1_Tick(object sender, EventArgs e)
        {
            // A frozen manager skips the refresh without changing _IsPaused; every panel checks
            // the same manager flag.
            if (_IsPaused || MotionControllerContext.Manager.IsFreeze)
                return;
            RefreshState();
        }
    }
}
