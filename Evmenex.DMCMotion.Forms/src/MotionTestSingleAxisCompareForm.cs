/*
 * A tab page for testing single-axis position compare on a motion controller. The user picks a
 * compare-capable axis, position source, enable state and stop mode, and edits a list of compare
 * points that is loaded from and saved to a config file. Those points fill a DataTable bound to
 * the grid, and DrawImage draws them with the live positions. A background thread polls the
 * controller every 100 ms and passes changed values to the UI thread through Invoke. Tab events
 * pause, resume and stop that thread. The Run button loads the points into the controller, sets
 * the move profile, then moves the axis through each point in turn on a pool thread.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Data;

using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

using DY.Core;
using DY.Core.Forms;
using DY.Core.Configs;

namespace Evmenex.DMCMotion.Forms
{

    /// <summary>
    /// 单轴比较
    /// </summary>
    public partial class MotionTestSingleAxisCompareForm : MotionTestTabFormBase
    {

        #region 属性字段

        /// <summary>
        /// Loaded in the constructor and saved in OnTabClose; the constructor takes _Items from its
        /// Items property.
        /// </summary>
        private SingleAxisCompareConfig _Config = null;
        private CompareCollection _Items = null;
        /// <summary>
        /// True only while InitUi fills the combo boxes, so their SelectedIndexChanged handlers
        /// return early; the fields below then keep their declared defaults, which match item 0 of
        /// each combo.
        /// </summary>
        private bool _IsInitializing = false;
        /// <summary>
        /// Written by the polling delegate on the UI thread and read by DrawImage to place the red
        /// current-position circle.
        /// </summary>
        private double _CurrentPos = 0;
        private double _CurrentCmpPos = 0;
        private Thread _AutoRefreshThread = null;
        /// <summary>
        /// True while the polling loop should keep running; cleared by StopAutoRefresh to end it
        /// and by the thread itself when it returns.
        /// </summary>
        private bool _IsAutoRefresh = false;
        /// <summary>
        /// False from RunAutoRefresh until the polling thread finishes; StopAutoRefresh waits on
        /// it.
        /// </summary>
        private bool _IsAutoRefreshEnd = true;
        /// <summary>
        /// While set, the polling loop sleeps and does not query the controller.
        /// </summary>
        private bool _IsAutoRefreshPause = false;
        /// <summary>
        /// Mirrors _Items row for row; the extra "Obj" column holds each CompareItem so edit and
        /// delete can find the item from the selected grid row.
        /// </summary>
        private DataTable _CmpPointTable = null;
        /// <summary>
        /// Controller axis number, not the combo index; GetCmpAxisNo can set it to -1 when no
        /// compare axis matches.
        /// </summary>
        private int _CmpAxisNo = 0;
        private PositionSources _CmpPosSource = PositionSources.Command;
        private bool _CmpPosEnable = true;
        /// <summary>
        /// Passed to Motion.Stop; item 0 of the stop-mode combo sets it true, item 1 false.
        /// </summary>
        private bool _DecStop = true;
        /// <summary>
        /// Set by the Stop button and polled by the run worker in button_Run_Click to end its loop.
        /// </summary>
        private bool _CmdStop = false;

        #endregion


        #region 属性

        /// <summary>
        /// 获取Tab标题
        /// </summary>
        public override string TabText
        {
            // Localized title, with the given default text used as a fallback by GetString.
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_1", "单轴比较"); }
        }

        #endregion


        #region 创建和释放

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="motion"></param>
        public MotionTestSingleAxisCompareForm( MotionControllerBase motion )
            : base(motion)
        {
            // Designer controls must exist before InitUi fills the combo boxes.
            InitializeComponent();

            // Load never returns null; it falls back to an empty config.
            _Config = SingleAxisCompareConfig.Load();
            
            // InitUi queries axis count and compare support, so it runs only when a controller is
            // present.
            if (Motion != null)
            {
                InitUi();
            }

            _Items = _Config.Items;
        }

        /// <summary>
        /// 窗口加载
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MotionTestSingleAxisCompareForm_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// 窗口关闭
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MotionTestSingleAxisCompareForm_FormClosed(object sender, FormClosedEventArgs e)
        {
        }

        /// <summary>
        /// 当Tab加载时触发
        /// </summary>
        protected override void OnTabLoad()
        {
            // The table must be created and bound before RefreshCmpPointTable fills it.
            InitCmpPointTable();
            RefreshCmpPointTable();

            // Loads the selected axis's current profile into the velocity and time fields.
            UpdateAxisProfile();

            // Starts polling; RefreshImage then draws the points with the positions known so far.
            RunAutoRefresh();

            RefreshImage();
        }

        /// <summary>
        /// 当切换到某一个Tab之时触发
        /// </summary>
        protected override void OnCurrentTabChanged()
        {
            // Polling keeps running while the tab is hidden but stops reading the controller until
            // the tab is shown again.
            if (IsCurrentTab)
            {
                Resume();
            }
            else
            {
                Pause();
            }
        }

        /// <summary>
        /// 释放窗口占用的资源
        /// </summary>
        protected override void OnTabClose()
        {
            // Points are saved before polling is stopped; Stop blocks until the polling thread has
            // exited.
            _Config.Save();

            Stop();
        }

        #endregion


        #region 界面设定

        /// <summary>
        /// 初始化用户界面
        /// </summary>
        private void InitUi()
        {
            _IsInitializing = true;

            // Only axes with compare hardware are listed, so a combo index is not an axis number.
            // With four axes where only axes 1 and 3 support compare, the combo holds two names
            // and index 1 means axis 3; GetCmpAxisNo makes that mapping.
            for (int i = 0, count = Motion.AxisFeature.AxisNum; i < count; i++)
            {
                if (Motion.AxisHasCMP(i))
                {
                    comboBox_CmpAxisNo.Items.Add(MotionContext.GetAxisName(i));
                }
            }
            // Setting SelectedIndex here does fire SelectedIndexChanged, but the handler returns
            // because _IsInitializing is still true, so _CmpAxisNo keeps its initial value.
            if (comboBox_CmpAxisNo.Items.Count > 0)
            {
                comboBox_CmpAxisNo.SelectedIndex = 0;
            }

            // Item order matters: the source handler maps index 0 to Command and index 1 to
            // Feedback.
            comboBox_CmpPosSource.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_2", "指令位置"));
            comboBox_CmpPosSource.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_3", "反馈位置"));
            comboBox_CmpPosSource.SelectedIndex = 0;

            // Index 0 maps to decelerating stop (_DecStop true), index 1 to immediate stop.
            comboBox_StopMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_4", "减速停止"));
            comboBox_StopMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_5", "立即停止"));
            comboBox_StopMode.SelectedIndex = 0;

            // Index 0 sets _CmpPosEnable true, index 1 false.
            comboBox_CmpEnable.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_6", "使能"));
            comboBox_CmpEnable.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_7", "禁止"));
            comboBox_CmpEnable.SelectedIndex = 0;

            _IsInitializing = false;
        }

        #endregion


        #region 自动刷新

        /// <summary>
        /// 运行自动刷新
        /// </summary>
        private void RunAutoRefresh()
        {
            // Without a controller no thread is started and _IsAutoRefreshEnd stays true, so
            // StopAutoRefresh returns at once.
            if (Motion == null) return;

            // A second call while polling runs returns, so at most one polling thread is started
            // from here.
            if (_IsAutoRefresh) return;

            _IsAutoRefresh = true;
            _IsAutoRefreshEnd = false;

            // The thread waits 100 ms, runs the polling loop until it returns, then clears both
            // flags so StopAutoRefresh can finish and RunAutoRefresh can start again.
            _AutoRefreshThread = new Thread(()=>
            {
                Thread.Sleep(100);

                RefreshCompareStatus();
            
                _IsAutoRefresh = false;

                _IsAutoRefreshEnd = true;
            });
            // A background thread does not keep the process alive after the main window closes.
            _AutoRefreshThread.IsBackground = true;
            _AutoRefreshThread.Start();
        }

        /// <summary>
        /// 停止自动刷新
        /// </summary>
        private void StopAutoRefresh()
        {
            // The loop pumps messages while waiting because the polling thread calls Invoke, which
            // blocks until the UI thread runs the delegate; if this wait only slept, a pending
            // Invoke would never run and the thread would never see the cleared flag.
            _IsAutoRefresh = false;

            while (!_IsAutoRefreshEnd)
            {
                Application.DoEvents();

                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// 刷新比较状态
        /// </summary>
        private void RefreshCompareStatus()
        {
            // Last shown values start at 0, so a first reading of exactly 0 leaves its text box
            // unchanged until the value changes.
            double lastPos = 0;
            double lastCmpPos = 0;
            int lastPointsRunned = 0;
            int lastPointsRemained = 0;
            while (true)
            {
                MethodInvoker invoker = null;

                double currentPos = 0;
                double currentCmpPos = 0;
                int currentPointsRunned = 0;
                int currentPointsRemained = 0;

                // Checked first on every pass, so stopping works even while paused, frozen or
                // disconnected.
                if (IsDisposed || !_IsAutoRefresh)
                {
                    return;
                }

                // While the controller manager reports frozen, the loop idles in 100 ms steps
                // without reading anything.
                if (MotionControllerContext.Manager.IsFreeze)
                {
                    System.Threading.Thread.Sleep(100);
                    continue;
                }

                // A missing or disconnected controller is retried once per second.
                if (Motion == null || !Motion.IsConnected)
                {
                    System.Threading.Thread.Sleep(1000);
                    continue;
                }

                if (_IsAutoRefreshPause)
                {
                    System.Threading.Thread.Sleep(100);
                    continue;
                }


                currentPos = 0;
                // Each value is reset to 0 before its read, and the call results are not checked,
                // so a read that leaves the value untouched shows as 0.
                Motion.GetPosition(_CmpAxisNo, ref currentPos);

                currentCmpPos = 0;
                Motion.CompareGetCurrent(_CmpAxisNo, ref currentCmpPos);

                currentPointsRunned = 0;
                Motion.CompareGetRunnedCount(_CmpAxisNo, ref currentPointsRunned);

                currentPointsRemained = 0;
                Motion.CompareGetRemainCount(_CmpAxisNo, ref currentPointsRemained);

                try
                {
                    // invoker is declared inside the loop, so a new delegate is built on every
                    // pass; it captures this pass's readings and the shared last values, which are
                    // only compared and updated on the UI thread.
                    if (invoker == null) invoker = new MethodInvoker(()=>
                    {
                        bool flag = false;

                        // Only changed values touch their text boxes; flag is set only by a change
                        // in position or compare position, so a change in the point counts alone
                        // does not redraw the image.
                        if (currentPos != lastPos)
                        {
                            textBox_CurrentPos.Text = currentPos.ToString("0.000");
                            lastPos = currentPos;
                            _CurrentPos = currentPos;
                            flag = true;
                        }

                        if (currentCmpPos != lastCmpPos)
                        {
                            textBox_CurrentCmpPos.Text = currentCmpPos.ToString("0.000");
                            lastCmpPos = currentCmpPos;
                            _CurrentCmpPos = currentCmpPos;
                            flag = true;
                        }

                        if (currentPointsRunned != lastPointsRunned)
                        {
                            textBox_CurrentPointsRunned.Text = currentPointsRunned.ToString();
                            lastPointsRunned = currentPointsRunned;
                        }

                        if (currentPointsRemained != lastPointsRemained)
                        {
                            textBox_CurrentPointsRemained.Text = currentPointsRemained.ToString();
                            lastPointsRemained = currentPointsRemained;
                        }

                        if (flag) RefreshImage();
                    });
                    // Invoke blocks this thread until the UI thread has run the delegate.
                    // Exceptions from it are caught and the loop continues; once the form is
                    // disposed, the IsDisposed check on the next pass ends it.
                    this.Invoke(invoker);
                }
                catch (Exception ex) { }

                // Sets the polling period of about 100 ms plus the time spent reading and
                // invoking.
                System.Threading.Thread.Sleep(100);
            }
        }

        #endregion


        #region 线程暂停、恢复、停止

        /// <summary>
        /// 恢复
        /// </summary>
        private void Resume()
        {
            // Clearing the flag lets the next polling pass read the controller again.
            _IsAutoRefreshPause = false;
        }

        /// <summary>
        /// 暂停
        /// </summary>
        private void Pause()
        {
            // The thread stays alive; only the controller reads and UI updates stop.
            _IsAutoRefreshPause = true;
        }

        /// <summary>
        /// 退出
        /// </summary>
        private void Stop()
        {
            // The pause flag is cleared because RunAutoRefresh does not reset it, so a later
            // restart would otherwise start paused.
            _IsAutoRefreshPause = false;

            StopAutoRefresh();
        }

        #endregion


        #region 比较点操作

        /// <summary>
        /// 初始化比较点表格
        /// </summary>
        private void InitCmpPointTable()
        {
            // Column names match the DataPropertyName values of the grid columns; "Obj" has no
            // grid column, so the item stays hidden.
            _CmpPointTable = new DataTable();
            _CmpPointTable.Columns.Clear();
            _CmpPointTable.Columns.Add("Id", typeof(int));
            _CmpPointTable.Columns.Add("CmpMode", typeof(string));
            _CmpPointTable.Columns.Add("CmpPos", typeof(string));
            _CmpPointTable.Columns.Add("CmpAct", typeof(string));
            _CmpPointTable.Columns.Add("CmpActParam", typeof(string));
            _CmpPointTable.Columns.Add("Obj", typeof(object));

            // With auto-generation off, only the designer's columns appear and the "Obj" column is
            // not shown.
            dataGridView_CmpPoints.AutoGenerateColumns = false;
            dataGridView_CmpPoints.DataSource = _CmpPointTable;
        }

        /// <summary>
        /// 刷新比较点
        /// </summary>
        private void RefreshCmpPointTable()
        {
            MotionControllerBase motion = Motion;

            // The table is first resized to match _Items, then every row is rewritten. With 5 rows
            // and 3 items, count is 2 and the last two rows are removed. With 2 rows and 4 items,
            // count is -2 and two blank rows are added before filling.
            int count = _CmpPointTable.Rows.Count - _Items.Count;
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    _CmpPointTable.Rows.RemoveAt(_CmpPointTable.Rows.Count - 1);
                }
            }
            else if (count < 0)
            {
                count = -count;
                for (int i = 0; i < count; i++)
                {
                    DataRow row = _CmpPointTable.NewRow();
                    _CmpPointTable.Rows.Add(row);
                }
            }

            for (int i = 0; i < _Items.Count; i++)
            {
                DataRow row = _CmpPointTable.Rows[i];

                CompareItem item = _Items[i];

                // Id is the 1-based position in _Items, matching the numbers drawn above the
                // points in DrawImage.
                row["Id"] = i + 1;
                // Only the first element of CmpMode and CmpPos is used. CmpMode[0] true shows the
                // greater-or-equal text, false the less-or-equal text; the position is formatted
                // with three decimals.
                row["CmpMode"] = item.CmpMode[0] ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_8", "大于等于") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_9", "小于等于");
                row["CmpPos"] = string.Format("{0:0.000}", item.CmpPos[0]);
                // On bus cards (RTEX or EtherCAT) the action is an output with a state and cycle
                // count. A Cycle of 0 or less shows "--"; otherwise the localized text includes
                // the cycle count.
                if (motion != null && (motion.RTEXFeature.Enabled || motion.EtherCATFeature.Enabled)) // 总线卡
                {
                    row["CmpAct"] = string.Format("DO {0} {1}", item.IO, item.State ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_10", "断开") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_11", "导通"));
                    row["CmpActParam"] = item.Cycle <= 0 ? "--" : string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_12", "{0}个周期后输出翻转"), item.Cycle);
                }
                else
                {
                    // Other cards show the CompareActions value. Its parameter is shown as an axis
                    // name for the three actions listed below and as an output number for all
                    // others.
                    row["CmpAct"] = MotionControllerBase.CompareActionToString(item.CmpAct);
                    if (item.CmpAct == CompareActions.MovePos || item.CmpAct == CompareActions.CaptureMark || item.CmpAct == CompareActions.CaptureOfflineDataFixedFilterTime)
                    {
                        row["CmpActParam"] = MotionContext.GetAxisName(item.CmpActParam);
                    }
                    else
                    {
                        row["CmpActParam"] = string.Format("DO {0}", item.CmpActParam);
                    }
                }
                // Keeps the item reference so CmpMod and CmpDel can get back to it from the
                // selected row.
                row["Obj"] = item;
            }
        }

        /// <summary>
        /// 更新坐标系运动参数
        /// </summary>
        private void UpdateAxisProfile()
        {
            if (Motion == null) return;
            // -1 means no compare axis matched the combo selection; the fields keep their previous
            // values.
            if (_CmpAxisNo < 0) return;

            MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
            Motion.GetMoveProfile(_CmpAxisNo, profile);

            // NumericUpDown.Value throws ArgumentOutOfRangeException when given a value outside
            // the control's Minimum to Maximum range, so a controller profile outside those limits
            // makes this method throw.
            numericUpDown_StartVel.Value = (decimal)profile.StartSpeed;
            numericUpDown_TargetVel.Value = (decimal)profile.Speed;
            numericUpDown_StopVel.Value = (decimal)profile.EndSpeed;
            numericUpDown_AccTime.Value = (decimal)profile.Acc;
            numericUpDown_DecTime.Value = (decimal)profile.Dec;
            numericUpDown_STime.Value = (decimal)profile.SCurve;
        }

        #endregion


        #region 界面事件

        /// <summary>
        /// 比较轴发生变化
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBox_CmpAxisNo_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInitializing) return;

            // Handler runs only after InitUi, so it reflects the user's choice.
            ComboBox comboBox = sender as ComboBox;

            // The selected list index is mapped to the axis number among axes with compare support.
            _CmpAxisNo = GetCmpAxisNo(comboBox.SelectedIndex);

            // Shows the newly selected axis's own move profile in the fields.
            UpdateAxisProfile();
        }

        /// <summary>
        /// Walks the axes and counts down index once for each axis with compare support; the
        /// post-decrement compares before subtracting. With compare axes 1 and 3 and index 1, axis
        /// 1 gives 1==0 false and index becomes 0, then axis 3 gives 0==0 and returns 3. An index
        /// past the last compare axis, or -1 for no selection, returns -1.
        /// </summary>
        private int GetCmpAxisNo(int index)
        {
            for (int i = 0, count = Motion.AxisFeature.AxisNum; i < count; i++)
            {
                if (Motion.AxisHasCMP(i) && index-- == 0) return i;
            }
            return -1;
        }

        /// <summary>
        /// 比较位置来源发生变化
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBox_CmpPosSource_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInitializing) return;

            ComboBox comboBox = sender as ComboBox;

            // Index values follow the item order set in InitUi; any other index leaves the source
            // unchanged.
            if (comboBox.SelectedIndex == 0)
            {
                _CmpPosSource = PositionSources.Command;
            }
            else if (comboBox.SelectedIndex == 1)
            {
                _CmpPosSource = PositionSources.Feedback;
            }
        }

        /// <summary>
        /// 比较使能发生变化
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBox_CmpEnable_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInitializing) return;

            ComboBox comboBox = sender as ComboBox;

            // Index 0 is the first item added in InitUi (enable), index 1 the second.
            if (comboBox.SelectedIndex == 0)
            {
                _CmpPosEnable = true;
            }
            else if (comboBox.SelectedIndex == 1)
            {
                _CmpPosEnable = false;
            }
        }

        /// <summary>
        /// 停止方式发生变化
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBox_StopMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInitializing) return;

            ComboBox comboBox = sender as ComboBox;

            // Only sets the flag; it takes effect the next time the Stop button calls Motion.Stop.
            if (comboBox.SelectedIndex == 0)
            {
                _DecStop = true;
            }
            else if (comboBox.SelectedIndex == 1)
            {
                _DecStop = false;
            }
        }

        /// <summary>
        /// 添加比较点
        /// </summary>
        private void CmpAdd()
        {
            // Passing null asks the dialog for a new item; it is appended only when the dialog
            // returns OK, then the grid and image are rebuilt.
            if (Motion == null || _CmpAxisNo < 0) return;

            MotionControllerAddCmpPointForm form = new MotionControllerAddCmpPointForm(Motion, null);
            if (form.ShowDialog() == DialogResult.OK)
            {
                _Items.Add(form.Item);

                RefreshCmpPointTable();

                RefreshImage();
            }
        }

        /// <summary>
        /// 修改比较点
        /// </summary>
        private void CmpMod()
        {
            // The item comes from the row's "Obj" value and is handed to the dialog; nothing is
            // written back here, so on OK the table and image are rebuilt from _Items.
            if (_Items.Count <= 0 || _CmpPointTable.Rows.Count <= 0) return;

            if (dataGridView_CmpPoints.SelectedRows.Count > 0)
            {
                DataGridViewRow row = dataGridView_CmpPoints.SelectedRows[0];

                DataRowView rowview = row.DataBoundItem as DataRowView;
                DataRow datarow = rowview.Row;

                CompareItem item = datarow["Obj"] as CompareItem;

                MotionControllerAddCmpPointForm form = new MotionControllerAddCmpPointForm(Motion, item);
                DialogResult res = form.ShowDialog();
                if (res == DialogResult.OK)
                {
                    RefreshCmpPointTable();

                    RefreshImage();
                }
            }
        }

        /// <summary>
        /// 删除比较点
        /// </summary>
        private void CmpDel()
        {
            // Confirmation comes before any change; the item is then removed from _Items by
            // reference, not by row index.
            if (_Items.Count <= 0 || _CmpPointTable.Rows.Count <= 0) return;

            if (_Items.Count <= 0 || _CmpPointTable.Rows.Count <= 0) return;

            if (dataGridView_CmpPoints.SelectedRows.Count > 0)
            {
                if (!MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_13", "是否删除选择的项?"))) return;

                DataGridViewRow row = dataGridView_CmpPoints.SelectedRows[0];

                DataRowView rowview = row.DataBoundItem as DataRowView;
                DataRow datarow = rowview.Row;

                CompareItem item = datarow["Obj"] as CompareItem;

                _Items.Remove(item);

                RefreshCmpPointTable();

                RefreshImage();
            }
        }

        /// <summary>
        /// 清除比较点
        /// </summary>
        private void CmpClear()
        {
            // Clears only the saved point list; points already loaded into the controller stay
            // there until the clear button or the next run.
            if (!MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_14", "是否清除所有的数据?"))) return;

            _Items.Clear();

            RefreshCmpPointTable();

            RefreshImage();
        }

        #endregion


        #region 菜单事件

        /// <summary>
        /// 添加比较点
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolStripMenuItem_cmp_add_Click(object sender, EventArgs e)
        {
            CmpAdd();
        }

        /// <summary>
        /// 修改比较点
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolStripMenuItem_cmp_mod_Click(object sender, EventArgs e)
        {
            CmpMod();
        }

        /// <summary>
        /// 删除比较点
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolStripMenuItem_cmp_del_Click(object sender, EventArgs e)
        {
            CmpDel();
        }

        /// <summary>
        /// 清除比较比较点
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolStripMenuItem_cmp_clear_Click(object sender, EventArgs e)
        {
            CmpClear();
        }

        /// <summary>
        /// Double-clicking a cell opens the edit dialog for the selected row, since CmpMod reads
        /// SelectedRows, not the clicked cell.
        /// </summary>
        private void dataGridView_CmpPoints_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            CmpMod();
        }

        #endregion


        #region 按钮事件

        /// <summary>
        /// 添加比较位置
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_AddCmpPoint_Click(object sender, EventArgs e)
        {
            CmpAdd();
        }

        /// <summary>
        /// 删除比较位置
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_RemoveCmpPoint_Click(object sender, EventArgs e)
        {
            CmpDel();
        }

        /// <summary>
        /// 清空比较位置
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_ClearCmpPoints_Click(object sender, EventArgs e)
        {
            // Clears the points already loaded into the controller for this axis; the point list
            // in the grid is unchanged.
            if (Motion == null) return;
            if (_CmpAxisNo < 0) return;

            Motion.CompareClear(_CmpAxisNo);
        }

        /// <summary>
        /// 位置比较开始
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_Run_Click(object sender, EventArgs e)
        {
            // Unlike the other handlers, this one does not check _CmpAxisNo for -1 before using
            // it.
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0) return;

            // Compare enable and position source are set, and the controller's queue cleared,
            // before the point list is checked, so an empty list still leaves the axis cleared and
            // configured.
            Motion.CompareSet(_CmpAxisNo, _CmpPosEnable, _CmpPosSource);

            Motion.CompareClear(_CmpAxisNo);

            if (_Items.Count <= 0)
            {
                MessageBox.Show(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisCompareForm_15", "当前没有比较点，请先添加比较点！"), "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // Bus cards take an output, cycle count and state for each point; other cards take an
            // action and its parameter. Both use only the first CmpMode and CmpPos element.
            for (int i = 0; i < _Items.Count; i++)
            {
                if (Motion.RTEXFeature.Enabled || Motion.EtherCATFeature.Enabled)
                {
                    Motion.CompareAdd(_CmpAxisNo, _Items[i].CmpPos[0], _Items[i].CmpMode[0], _Items[i].IO, _Items[i].Cycle, _Items[i].State);
                }
                else
                {
                    Motion.CompareAdd(_CmpAxisNo, _Items[i].CmpPos[0], _Items[i].CmpMode[0], _Items[i].CmpAct, _Items[i].CmpActParam);
                }
            }

            //设置运动参数
            MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
            // The profile is built from the fields, not from UpdateAxisProfile's last read, so
            // edits made in the form apply to this run.
            profile.StartSpeed = (double)numericUpDown_StartVel.Value;
            profile.Speed = (double)numericUpDown_TargetVel.Value;
            profile.EndSpeed = (double)numericUpDown_StopVel.Value;
            profile.Acc = (double)numericUpDown_AccTime.Value;
            profile.Dec = (double)numericUpDown_DecTime.Value;
            profile.SCurve = (double)numericUpDown_STime.Value;
            Motion.SetMoveProfile(_CmpAxisNo, profile);

            // 运行
            ThreadPool.QueueUserWorkItem((b)=>
            {
                // The worker polls IsMoving without sleeping. Each time the axis is idle it moves
                // to the next point, starting from index -1 so the first idle check starts point
                // 0. With two points: idle gives a move to point 1, idle gives a move to point 2,
                // and idle again makes index 2 equal Count and ends the loop.
                _CmdStop = false;
                int index = -1;
                while (true)
                {
                    bool isMoving = false;
                    Motion.IsMoving(_CmpAxisNo, ref isMoving);
                    if (!isMoving)
                    {
                        index++;
                        if (index == _Items.Count)
                        {
                            break;
                        }
                        else
                        {
                            if (_CmdStop)
                            {
                                break;
                            }
                            Motion.PMove(_CmpAxisNo, _Items[index].CmpPos[0], true);
                        }
                    }

                    // Checked on every pass, so a stop request ends the loop even while the axis
                    // is still moving.
                    if (_CmdStop)
                    {
                        break;
                    }
                }
            });
        }

        /// <summary>
        /// 比较停止
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_Stop_Click(object sender, EventArgs e)
        {
            if (Motion == null) return;
            if (_CmpAxisNo < 0) return;

            // The flag is set before stopping the axis so the worker sees it and issues no further
            // PMove once the axis becomes idle.
            _CmdStop = true;
            Motion.Stop(_CmpAxisNo, _DecStop);
        }

        /// <summary>
        /// 全部归零
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Button_ZeroPos_Click(object sender, EventArgs e)
        {
            // Zeroes every axis, not only the compare axis; the encoder position is also zeroed
            // only where AxisIsServe is true.
            if (Motion == null) return;

            for (int i = 0, count = Motion.AxisFeature.AxisNum; i < count; i++)
            {
                Motion.SetPosition(i, 0);
                if (Motion.AxisIsServe(i))
                {
                    Motion.SetEncoderPosition(i, 0);
                }
            }
        }

        #endregion


        #region 图像绘制

        /// <summary>
        /// 绘制图像
        /// </summary>
        /// <param name="width"></param>
        /// <param name="height"></param>
        /// <returns></returns>
        private Bitmap DrawImage(int width, int height, Color backcolor)
        {
            // A zero-size picture box (for example a minimized form) gives null, and RefreshImage
            // then clears the image.
            if( width <= 0 || height <= 0 ) return null;

            Bitmap bmp = new Bitmap(width, height);
            Graphics g = Graphics.FromImage(bmp);
            g.SmoothingMode = SmoothingMode.AntiAlias;

            // The red horizontal line at mid-height is the axis on which all positions are drawn.
            g.FillRectangle(new SolidBrush(backcolor), new Rectangle(0, 0, width, height));
            g.DrawLine(new Pen(Color.Red), new Point(0, height/2), new Point(width, height/2));

            if (_Items != null && _Items.Count > 0)
            {
                double s = 1.0;     // 位置绘制比例
                double o = 0;       // 位置绘制偏移
                int lr = 30;        // 左右边距
                // The first pass finds the smallest and largest compare positions to scale them to
                // the bitmap width.
                double max_value = double.MinValue;
                double min_value = double.MaxValue;

                for (int i = 0; i < _Items.Count; i++)
                {
                    CompareItem item = _Items[i];
                    double pos1 = item.CmpPos[0];

                    if (pos1 < min_value)
                    {
                        min_value = pos1;
                    }
                    if (pos1 > max_value)
                    {
                        max_value = pos1;
                    }
                }

                // When all points share one position, s is 1 and o puts that position at
                // mid-width. Otherwise min maps to x = lr and max to x = width - lr. With width
                // 460 and points 0 to 100: abs_account 400, s = 4, o = 30, so 50 is drawn at x =
                // 230.
                double account = max_value - min_value;
                if (account <= 0)
                {
                    s = 1;
                    o = ( width / 2 - min_value * s );
                }
                else
                {
                    int abs_account = width - lr * 2;
                    s = abs_account / account;
                    o = ( lr - min_value * s );
                }
                
                for (int i = 0; i < _Items.Count; i++)
                {
                    CompareItem item = _Items[i];
                    double pos1 = item.CmpPos[0];
                    
                    // Each point gets a gray tick, a green circle, its 1-based number above the
                    // line and its position below it.
                    int x1 = (int)(o + pos1 * s);
                    int y1 = height / 2;

                    g.DrawLine(new Pen(Color.Gray), new Point(x1, y1 - 6), new Point(x1, y1 + 6));
                    g.DrawArc(new Pen(Color.Green), new Rectangle(x1 - 4, y1 - 4, 8, 8), 0, 360);

                    string numstr = (i + 1).ToString();
                    SizeF sizef = g.MeasureString(numstr, this.Font);
                    g.DrawString(numstr, this.Font, new SolidBrush(Color.Black), new PointF(x1 - sizef.Width / 2, y1 - sizef.Height - 8));

                    string postr = pos1.ToString("0.###");
                    sizef = g.MeasureString(postr, this.Font);
                    g.DrawString(postr, this.Font, new SolidBrush(Color.Black), new PointF(x1 - sizef.Width / 2, y1 + sizef.Height - 5));
                }

                // The current position and current compare position use the same scale, so values
                // outside the point range can land beyond the bitmap edges.
                double current_pos = _CurrentPos;
                int cx = (int)(o + current_pos * s);
                int cy = height / 2;
                g.DrawArc(new Pen(Color.Red), new Rectangle(cx - 6, cy - 6, 12, 12), 0, 360);
                current_pos = _CurrentCmpPos;
                cx = (int)(o + current_pos * s);
                cy = height / 2;
                try
                {
                    g.DrawArc(new Pen(Color.Red), new Rectangle(cx - 6, cy - 6, 12, 12), 0, 360);
                }
                catch (Exception ex) { }
            }
            // Only the Graphics object is disposed here; the bitmap is returned to the caller.
            g.Dispose();
            return bmp;
        }

        /// <summary>
        /// 刷新图像
        /// </summary>
        private void RefreshImage()
        {
            // Called on the UI thread from the polling delegate, point edits and resizing; each
            // call assigns a new bitmap to the picture box.
            Bitmap bmp = DrawImage(pictureBox1.Width, pictureBox1.Height, pictureBox1.BackColor);
            pictureBox1.Image = bmp;
        }

        /// <summary>
        /// 图像框大小变化
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void pictureBox1_SizeChanged(object sender, EventArgs e)
        {
            // Redraws at the new size so the scaling in DrawImage matches the visible width.
            RefreshImage();
        }

        #endregion


        #region 配置参数

        /// <summary>
        /// 单轴比较配置
        /// </summary>
        [Serializable]
        protected class SingleAxisCompareConfig : ConfigBase
        {
            #region 属性字段

            /// <summary>
            /// A new config starts with an empty collection, so the form opens with no points when
            /// nothing has been saved.
            /// </summary>
            private CompareCollection _Items = new CompareCollection();

            #endregion


            #region 属性

            /// <summary>
            /// 获取或设置比较位置参数集合
            /// </summary>
            public CompareCollection Items
            {
                get { return _Items; }
                set { _Items = value; }
            }

            #endregion


            #region 保存

            /// <summary>
            /// 保存
            /// </summary>
            public override bool Save()
            {
                // Save and Load use the same file name under the path from
                // MotionContext.GetSetPath.
                return base.Save(MotionContext.GetSetPath("singleaxiscompare.config"));
            }

            /// <summary>
            /// 加载
            /// </summary>
            /// <returns></returns>
            public static SingleAxisCompareConfig Load()
            {
                // The as cast gives null when nothing is loaded or the result is another type; a
                // new empty config is then returned.
                SingleAxisCompareConfig config = ConfigBase.Load(MotionContext.GetSetPath("singleaxiscompare.config")) as SingleAxisCompareConfig;

                if (config == null)
                {
                    config = new SingleAxisCompareConfig();
                }

                return config;
            }

            #endregion
        }

        #endregion
    }
}
