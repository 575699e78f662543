/*
 * Configures one high-speed latch (LTC) of a motion controller and shows the positions it captures
 * for each axis. LayoutUI must be called first: it stores the controller and LTC index, builds the
 * property objects, one position list per axis and the grid table that every later call reads. Run
 * starts a background thread that polls each axis for latched values and hands each one to the UI
 * thread through Invoke, where it is stored and the table is redrawn; Stop only clears the flag
 * that thread watches. The Set and Reset buttons write to the controller and re-read the latch
 * mode into _Mode, which decides whether a new value replaces or extends an axis's list.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 高速锁存器
    /// </summary>
    public partial class MotionTestHightLatchNewPanel : UserControl
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        public MotionTestHightLatchNewPanel()
        {
            InitializeComponent();
        }

        private void MotionTestHightLatchNewPanel_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// 版面布局
        /// </summary>
        /// <param name="motion">使用的运动控制器</param>
        /// <param name="ltc">使用的LTC索引</param>
        public void LayoutUI(MotionControllerBase motion, int ltc)
        {
            // Every other member depends on the objects created here, so the buttons, Run and the
            // refresh methods need this call to have run first.
            _Motion = motion;
            _LTC = ltc;

            // Index i means the same axis in _AxisData, _PosData, the property panel's column
            // names and the grid's Column{i}, so each list is sized from one AxisNum read.
            int axisnum = AxisNum;
            _LatchData = new LatchData();
            _AxisData = new AxisData(axisnum);
            _PosData = new List<PosData>();
            for (int i = 0; i < axisnum; i++)
            {
                _PosData.Add(new PosData());
            }

            this.motionControllerPropertySetPanel1.Motion = _Motion;
            this.motionControllerPropertySetPanel1.ColumnNames = new string[] { AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_1", "参数") };
            this.motionControllerPropertySetPanel1.EditObject = _LatchData;
            this.motionControllerPropertySetPanel1.RefreshUI();

            // When the handwheel feature is on, the last EncExNum indices are extra encoders and
            // get the prefixed label with the overall index; with 4 local axes and 2 extra
            // encoders, indices 4 and 5 are labelled that way and 0 to 3 get axis names.
            string[] name = new string[axisnum];
            for (int i = 0; i < axisnum; i++)
            {
                if (motion.HandwheelFeature.Enabled)
                {
                    if (i >= axisnum - _Motion.EncoderFeature.EncExNum)
                    {
                        name[i] = string.Format("辅编{0}", i);
                        continue;
                    }
                }

                name[i] = MotionContext.GetAxisName(i);
            }
            this.motionControllerPropertySetPanel2.Motion = _Motion;
            this.motionControllerPropertySetPanel2.ColumnNames = name;
            this.motionControllerPropertySetPanel2.EditObject = _AxisData;
            this.motionControllerPropertySetPanel2.RefreshUI();

            InitDataTable();
            RefreshUI();
        }
        /// <summary>
        /// 更新UI
        /// </summary>
        void RefreshUI()
        {
            MotionControllerBase motion = _Motion;
            if (motion == null || motion.IsConnected == false)
                return;

            MotionControllerResult ret = MotionControllerResult.Failed_Others;
            Motions.LatchModes mode = Motions.LatchModes.ExitedLatch;
            Motions.LatchLogics logic = Motions.LatchLogics.RisingEdge;
            double filter = 0.0;
            // On success the mode is also kept in _Mode, which the polling thread reads, and the
            // three values go into slot 0 of the single-element value arrays that LatchData
            // created.
            ret = motion.LatchGetLTCMode(_LTC, ref mode, ref logic, ref filter);
            if (ret == MotionControllerResult.Success)
            {
                _Mode = mode;
                _LatchData.LatchMode.SetValue(0, mode);
                _LatchData.LatchLogic.SetValue(0, logic);
                _LatchData.LatchFitlter.SetValue(0, filter);
                this.motionControllerPropertySetPanel1.RefreshUI();
            }

            int _num = AxisNum;
            Motions.PositionSources ptype = Motions.PositionSources.CommandPos;
            for (int i = 0; i < _num; i++)
            {
                ret = motion.LatchGetSource(_LTC, i, ref ptype);
                if (ret == MotionControllerResult.Success)
                {
                    // With the encoder feature on, the source is shown as encoder position and
                    // locked for editing, whatever source the controller reported; the lock
                    // applies to the whole item, not just axis i.
                    if (motion.EncoderFeature.Enabled)
                    {
                        _AxisData.LatchSource.SetValue(i, Motions.PositionSources.EncoderPos);
                        _AxisData.LatchSource.IsReadOnly = true;
                    }
                    else
                    {
                        _AxisData.LatchSource.SetValue(i, ptype);
                    }
                }
                this.motionControllerPropertySetPanel2.RefreshUI();
            }
        }
        /// <summary>
        /// 只更新相应的模式等参数
        /// </summary>
        void RefreshMode()
        {
            // Unlike RefreshUI, only _Mode is updated here; the property panels keep whatever the
            // user has entered.
            MotionControllerBase motion = _Motion;
            if (motion == null || motion.IsConnected == false)
                return;

            MotionControllerResult ret = MotionControllerResult.Failed_Others;
            Motions.LatchModes mode = Motions.LatchModes.ExitedLatch;
            Motions.LatchLogics logic = Motions.LatchLogics.RisingEdge;
            double filter = 0.0;
            ret = motion.LatchGetLTCMode(_LTC, ref mode, ref logic, ref filter);

            _Mode = mode;
        }

        /// <summary>
        /// 初始化表格
        /// </summary>
        void InitDataTable()
        {
            int _num = AxisNum;

            // Layout relied on by RefreshDataTable: a Name column plus Column0..Column{n-1}, row 0
            // for latch status, row 1 for latch count, and rows from index 2 on for latched
            // positions.
            _Table = new DataTable();
            _Table.Columns.Add("Name");
            for (int i = 0; i < _num; i++)
            {
                _Table.Columns.Add(string.Format("Column{0}", i));
            }

            DataRow row = _Table.NewRow();
            row["Name"] = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_3", "锁存状态");
            for (int i = 0; i < _num; i++)
            {
                row[string.Format("Column{0}", i)] = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_4", "未锁存");
            }
            _Table.Rows.Add(row);

            row = _Table.NewRow();
            row["Name"] = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_5", "锁存个数");
            for (int i = 0; i < _num; i++)
            {
                row[string.Format("Column{0}", i)] = "0";
            }
            _Table.Rows.Add(row);

            // Grid columns are built by hand and bound through DataPropertyName, with
            // AutoGenerateColumns off, so headers show axis names instead of the table's Column{i}
            // names.
            DataGridViewColumn col = new DataGridViewColumn(new DataGridViewTextBoxCell());
            col.HeaderText = "";
            col.DataPropertyName = "Name";
            col.Width = 100;
            col.DefaultCellStyle.BackColor = Color.Gainsboro;
            col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            this.dataGridView2.Columns.Add(col);
            for (int i = 0; i < _num; i++)
            {
                col = new DataGridViewColumn(new DataGridViewTextBoxCell());
                col.HeaderText = MotionContext.GetAxisName(i);
                // Same rule as the labels built in LayoutUI, so grid headers and property panel
                // columns name the same indices.
                if (_Motion.HandwheelFeature.Enabled)
                {
                    if (i >= _num - _Motion.EncoderFeature.EncExNum)
                    {
                        col.HeaderText = string.Format("辅编{0}", i);
                    }
                }
                col.DataPropertyName = string.Format("Column{0}", i);
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                col.FillWeight = 100;
                col.MinimumWidth = 100;
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                this.dataGridView2.Columns.Add(col);
            }

            this.dataGridView2.AutoGenerateColumns = false;
            this.dataGridView2.DataSource = _Table;
        }
        /// <summary>
        /// 刷新表格
        /// </summary>
        void RefreshDataTable()
        {
            // With no axes there is nothing to show, and the status rows are left as InitDataTable
            // wrote them.
            if (_PosData.Count <= 0)
                return;

            // The table needs two status rows plus one row per value of the longest list: if axis
            // 0 holds 3 values and axis 1 holds 1, maxRow is 3 and 5 rows are needed, so 3 rows
            // are added to a 2-row table or 2 are removed from the end of a 7-row one.
            int maxRow = 0;
            for (int i = 0; i < _PosData.Count; i++)
            {
                if (_PosData[i].Pos.Count > maxRow)
                {
                    maxRow = _PosData[i].Pos.Count;
                }
            }
            int expectrow = maxRow + 2;
            int dReduce = expectrow - _Table.Rows.Count;
            DataRow row = null;
            if (dReduce > 0)
            {
                for (int i = 0; i < dReduce; i++)
                {
                    row = _Table.NewRow();
                    _Table.Rows.Add(row);
                }
            }
            else if (dReduce < 0)
            {
                dReduce = -dReduce;
                for (int i = 0; i < dReduce; i++)
                {
                    _Table.Rows.RemoveAt(_Table.Rows.Count - 1);
                }
            }

            // The status row shows the latched text once a list has any value, and the count row
            // shows the list length.
            for (int i = 0; i < _PosData.Count; i++)
            {
                row = _Table.Rows[0];
                row[string.Format("Column{0}", i)] = _PosData[i].Pos.Count > 0 ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_6", "已锁存") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_4", "未锁存");

                row = _Table.Rows[1];
                row[string.Format("Column{0}", i)] = _PosData[i].Pos.Count.ToString();
            }
            // Position rows are labelled [1], [2] and so on; an axis with fewer values than maxRow
            // shows "--", so with the example above axis 1 shows "--" in rows [2] and [3].
            for (int i = 0; i < maxRow; i++)
            {
                row = _Table.Rows[i + 2];
                row["Name"] = string.Format("[{0}]", i + 1);
                for (int j = 0; j < _PosData.Count; j++)
                {
                    if (i >= _PosData[j].Pos.Count)
                    {
                        row[string.Format("Column{0}", j)] = "--";
                        continue;
                    }

                    row[string.Format("Column{0}", j)] = _PosData[j].Pos[i].ToString();
                }
            }
        }

        /// <summary>
        /// 轴个数
        /// </summary>
        protected int AxisNum
        {
            get
            {
                // With no controller the count is 0, which makes the loops in the other methods do
                // nothing.
                if (_Motion == null)
                    return 0;

                int num = 0;
                num = _Motion.AxisFeature.AxisNumLocal;
                if (_Motion.HandwheelFeature.Enabled)
                {
                    num = num + _Motion.EncoderFeature.EncExNum;
                }
                return num;
            }
        }


        /// <summary>
        /// 启用锁存状态刷新
        /// </summary>
        public void Run()
        {
            // A second call while the flag is still set is ignored, so only one polling thread is
            // started per Run/Stop cycle.
            if (_IsRunning)
            {
                return;
            }
            MotionControllerBase motion = _Motion;
            if (motion == null || motion.IsConnected == false)
                return;

            _IsRunning = true;
            // A thread that ends clears the flag only if it is still the current _RunThread, so an
            // older thread that finishes after Stop and a new Run cannot clear the newer thread's
            // flag.
            _RunThread = new Thread(() =>
                {
                    RunHandler();
                    if (_RunThread == Thread.CurrentThread)
                        _IsRunning = false;
                });
            // As a background thread it does not keep the process alive when the application
            // exits.
            _RunThread.IsBackground = true;
            _RunThread.Start();
        }

        void RunHandler()
        {
            MotionControllerBase motion = _Motion;
            if (motion == null || motion.IsConnected == false)
                return;

            MotionControllerResult ret = MotionControllerResult.Failed_Others;
            while (true)
            {
                // Stop, a newer poll thread, disconnection or disposal of the control ends the loop;
                // all are checked again for each axis so a stop request takes effect mid-scan.
                if (_IsRunning == false || _RunThread != Thread.CurrentThread || motion.IsConnected == false || this.IsDisposed)
                {
                    return;
                }

                // The axis count is read again on every pass instead of being cached when the
                // thread starts.
                int num = AxisNum;

                bool hasNewValue = false;
                int latchedNum = 0;
                double value = 0.0;
                int nextScan = 100;
                for (int i = 0; i < num; i++)
                {
                    if (_IsRunning == false || _RunThread != Thread.CurrentThread || motion.IsConnected == false || this.IsDisposed)
                    {
                        break;
                    }

                    // Each pass reads at most one value per axis, and only when the controller
                    // reports at least one latched value.
                    ret = motion.LatchGetAxisValueNum(_LTC, i, ref latchedNum);
                    if (ret == MotionControllerResult.Success)
                    {
                        if (latchedNum > 0)
                        {
                            nextScan = 1;
                            ret = motion.LatchGetAxisValue(_LTC, i, ref value);
                            if (ret == MotionControllerResult.Success)
                            {
                                if (_Mode == Motions.LatchModes.ExitedLatch)
                                {
                                    nextScan = 100;
                                }
                            }

                            try
                            {
                                // Invoke blocks until the UI thread has run the delegate, so the
                                // captured i, value and ret still hold this iteration's values; in
                                // ExitedLatch mode the list is emptied first so only the newest
                                // value stays, while other modes append, and the table is redrawn
                                // even when the value read failed.
                                this.Invoke(new MethodInvoker(() =>
                                    {
                                        if (ret == MotionControllerResult.Success)
                                        {
                                            if (_Mode == Motions.LatchModes.ExitedLatch)
                                            {
                                                _PosData[i].Clear();
                                            }
                                            _PosData[i].Pos.Add(value);
                                        }
                                        RefreshDataTable();
                                    }));
                            }
                            catch (Exception ex)
                            {
                            }
                        }
                    }
                }

                // The flag is set by the Reset button on the UI thread and acted on here, so
                // stored positions are cleared only while polling is running, after the current
                // scan of all axes.
                if (_IsReset)
                {
                    _IsReset = false;
                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            for (int i = 0; i < num; i++)
                            {
                                _PosData[i].Clear();
                            }
                            RefreshDataTable();
                        }));
                    }
                    catch (Exception ex)
                    {
                    }
                }

                // The fixed 10 ms pause sets the polling rate between passes.
                Thread.Sleep(10);
            }
        }

        private void button_set_Click(object sender, EventArgs e)
        {
            MotionControllerBase motion = _Motion;
            if (motion == null || motion.IsConnected == false)
                return;

            MotionControllerResult ret = MotionControllerResult.Failed_Others;
            Motions.LatchModes mode = Motions.LatchModes.ExitedLatch;
            Motions.LatchLogics logic = Motions.LatchLogics.RisingEdge;
            double filter = 0.0;
            // The values come from slot 0 of the arrays that the first property panel edits, and
            // are cast back to the enum and double types LatchData stored.
            mode = (Motions.LatchModes)_LatchData.LatchMode.GetValue(0);
            logic = (Motions.LatchLogics)_LatchData.LatchLogic.GetValue(0);
            filter = (double)_LatchData.LatchFitlter.GetValue(0);
            ret = motion.LatchSetLTCMode(_LTC, mode, logic, filter);

            // Sources are written one axis at a time from the second panel's per-axis values, and
            // RefreshMode then re-reads the mode so _Mode matches the controller.
            int _num = AxisNum;
            Motions.PositionSources ptype = Motions.PositionSources.CommandPos;
            for (int i = 0; i < _num; i++)
            {
                ptype = (Motions.PositionSources)_AxisData.LatchSource.GetValue(i);
                ret = motion.LatchSetSource(_LTC, i, ptype);
            }

            RefreshMode();
        }

        private void button_reset_Click(object sender, EventArgs e)
        {
            MotionControllerBase motion = _Motion;
            if (motion == null || motion.IsConnected == false)
                return;

            MotionControllerResult ret = MotionControllerResult.Failed_Others;
            // The stored lists are not cleared here; the flag asks the polling thread to clear
            // them and redraw on the UI thread.
            ret = motion.LatchReset(_LTC);
            _IsReset = true;

            RefreshMode();
        }

        /// <summary>
        /// 停止锁存状态刷新
        /// </summary>
        public void Stop()
        {
            // The thread is not joined: it ends at its next check, within one axis query or one 10
            // ms pause, and clears the flag itself if it is still current.
            _IsRunning = false;
        }

        private void button_refresh_Click(object sender, EventArgs e)
        {
            // Re-reads parameters and mode from the controller, then redraws the grid from the
            // positions already stored, without polling for new ones.
            RefreshUI();
            RefreshMode();
            RefreshDataTable();
        }

        void RefreshVar()
        {
            RefreshDataTable();
        }
    }
}
