/*
 * Drives a home-latch test tab for a motion controller: the user picks axes and motion and latch
 * settings in a property panel, then configures, runs, stops or homes those axes through the
 * buttons. A background thread polls each latch-capable axis and pushes six status values into a
 * DataTable bound to the status grid, marshalling each write onto the UI thread with Invoke. The
 * tab's load, close and activation overrides start, stop and pause that thread. The per-axis
 * selection and move direction are persisted through HomeLatchConfig: they are read in the
 * constructor and written back when the tab closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;

using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    public partial class MotionTestHomeLatchForm : MotionTestTabFormBase
    {
        #region Constructor

        /// <summary>
        /// Builds the designer layout, loads the saved selection and direction lists, and, only
        /// when a controller is supplied, creates the property arrays and binds them to the panel;
        /// with no controller, _AxisProfiles stays null.
        /// </summary>
        public MotionTestHomeLatchForm(MotionControllerBase motion)
            : base(motion)
        {
            this.InitializeComponent();

            // Load never returns null; if nothing usable is stored, it yields an empty config, so
            // InitUi's index checks just leave every entry at false.
            this._Config = HomeLatchConfig.Load();

            if (this.Motion != null)
            {
                this.InitUi();
            }
        }

        #endregion

        #region Event handler

        private void MotionTestHomeLatchForm_Load(object sender, EventArgs e)
        {
        }

        private void MotionTestHomeLatchForm_FormClosed(object sender, FormClosedEventArgs e)
        {
        }
        #endregion

        #region MotionTestTabFormBase Members

        /// <summary>
        /// 获取标签页标题。
        /// </summary>
        public override string TabText
        {
            // Looks up the localized title by key and falls back to the given Chinese text when
            // the key is not found.
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_1", "原点锁存"); }
        }

        /// <summary>
        /// 当标签载入时。
        /// </summary>
        protected override void OnTabLoad()
        {
            // Reads the current move profile and latch mode from the controller into the shared
            // arrays before RefreshUI, so that the panel first shows the controller's values
            // rather than zeros.
            this.GetAxisProfiles();

            // Column 0 of the panel grid holds the property names, so it is left-aligned and
            // widened to fit them.
            this.motionControllerPropertySetPanel1.DataGridView.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            this.motionControllerPropertySetPanel1.DataGridView.Columns[0].Width = 120;
            this.motionControllerPropertySetPanel1.RefreshUI();

            this.InitLatchStateTable();

            // The table must exist before the thread starts, because RefreshLatchState indexes
            // rows 0 to 5 and the Axis{i} columns without checking.
            this.RunAutoRefresh();
        }

        /// <summary>
        /// 当标签页关闭时。
        /// </summary>
        protected override void OnTabClose()
        {
            if (this.Motion != null)
            {
                //保存配置信息
                this._Config.Checked.Clear();
                // Both lists are rebuilt from scratch, so that stale entries from an earlier save
                // cannot remain at the end.
                this._Config.MoveDir.Clear();
                int axisNum = this.Motion.AxisFeature.AxisNum;

                for (int i = 0; i < axisNum; i++)
                {
                    // Only latch-capable axes add entries, so the lists are compacted: with four
                    // axes of which only 1 and 3 have a latch, Checked holds two values, for axis
                    // 1 and then axis 3. InitUi maps them back through its k counter, so if the
                    // set of latch axes changes between runs, the saved entries land on different
                    // axes.
                    if (!this.Motion.AxisHasHomeLatch(i))
                    {
                        continue;
                    }

                    var selectedAxis = (bool[])this._AxisProfiles.SelectedAxis.Value;
                    this._Config.Checked.Add(selectedAxis[i]);

                    selectedAxis = (bool[])this._AxisProfiles.MoveDir.Value;
                    this._Config.MoveDir.Add(selectedAxis[i]);
                }

                // Persists the two lists to homelatch.config before the refresh thread is stopped.
                this._Config.Save();
            }

            // Blocks until the refresh thread has left its loop; see StopAutoRefresh for how the
            // UI keeps pumping messages meanwhile.
            this.Stop();
        }

        protected override void OnCurrentTabChanged()
        {
            // Switching tabs only toggles the pause flag: the thread keeps running but idles in
            // one-second sleeps while the tab is hidden.
            if (this.IsCurrentTab)
            {
                this.Resume();
            }
            else
            {
                this.Pause();
            }
        }
        #endregion

        /// <summary>
        /// 初始化轴状态表格。
        /// </summary>
        private void InitLatchStateTable()
        {
            // The same DataTable instance is reused, and its columns are cleared so that a second
            // call starts from an empty schema.
            DataTable dt = this._LatchStateTable;
            dt.Columns.Clear();

            DataGridView dgv = this.dataGridView_LatchState;
            // With auto-generation off, only the Name and Axis{i}_Text columns are shown; the
            // Axis{i}_Value columns stay in the table but are not displayed.
            dgv.AutoGenerateColumns = false;
            dgv.Columns.Clear();

            // The first column carries the row captions; it is frozen so that it stays visible
            // when the axis columns scroll horizontally.
            var dc = new DataColumn("Name", typeof(string));
            dt.Columns.Add(dc);

            DataGridViewColumn gridCol = new DataGridViewTextBoxColumn();
            gridCol.HeaderText = "";
            gridCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            gridCol.DataPropertyName = dc.ColumnName;
            gridCol.SortMode = DataGridViewColumnSortMode.NotSortable;
            gridCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            gridCol.Width = 120;
            gridCol.Frozen = true;
            gridCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            gridCol.DefaultCellStyle.BackColor = Color.LightGray;
            dgv.Columns.Add(gridCol);

            // With no controller or zero axes, the grid keeps only the caption column, gets no
            // DataSource and has no rows, and RunAutoRefresh also declines to start.
            if (this.Motion != null && this.Motion.AxisFeature.AxisNum > 0)
            {
                int axisNum = this.Motion.AxisFeature.AxisNum;
                for (int i = 0; i < axisNum; i++)
                {
                    if (!this.Motion.AxisHasHomeLatch(i))
                    {
                        continue;
                    }

                    // Column names are keyed by the real axis index, for example "Axis2_Text" for
                    // axis 2, so axes without a latch simply leave gaps in the numbering.
                    dc = new DataColumn(string.Format("Axis{0}_Text", i), typeof(string));
                    dt.Columns.Add(dc);

                    gridCol = new DataGridViewTextBoxColumn();
                    gridCol.HeaderText = MotionContext.GetAxisName(i);
                    gridCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    gridCol.DataPropertyName = dc.ColumnName;
                    gridCol.SortMode = DataGridViewColumnSortMode.NotSortable;
                    gridCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    gridCol.MinimumWidth = 100;
                    gridCol.FillWeight = 100;
                    gridCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                    gridCol.DefaultCellStyle.BackColor = Color.LightGray;
                    dgv.Columns.Add(gridCol);

                    // Holds the last raw value, either a double or a bool, so that the refresh
                    // delegate can skip the row write when nothing has changed.
                    dc = new DataColumn(string.Format("Axis{0}_Value", i), typeof(object));
                    dt.Columns.Add(dc);
                }

                // Binding happens after all columns exist, so the grid's DataPropertyName mappings
                // resolve against the complete schema.
                dgv.DataSource = dt;

                // The order of these captions fixes the row indices used in RefreshLatchState: 0
                // command position, 1 feedback position, 2 speed, 3 moving state, 4 latch
                // position, 5 latch flag.
                string[] itemText = new string[]
                {
                    AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_2", "指令位置"),
                    AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_3", "反馈位置"),
                    AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_4", "当前速度"),
                    AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_5", "轴状态"),
                    AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_6", "锁存位置"),
                    AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_7", "锁存状态")
                };

                for (int i = 0; i < itemText.Length; i++)
                {
                    var dr = dt.NewRow();
                    dr["Name"] = itemText[i];

                    for (int j = 0; j < axisNum; j++)
                    {
                        if (!this.Motion.AxisHasHomeLatch(j))
                        {
                            continue;
                        }

                        dr[string.Format("Axis{0}_Text", j)] = "--";
                        // Assigning null to a DataRow field stores DBNull.Value, which the refresh
                        // delegate treats as "never written" and so always fills on the first
                        // pass.
                        dr[string.Format("Axis{0}_Value", j)] = null;
                    }

                    dt.Rows.Add(dr);
                }
            }
        }

        /// <summary>
        /// 开启自动刷新线程。
        /// </summary>
        private void RunAutoRefresh()
        {
            // With no controller or no axes there is nothing to poll, and _IsAutoRefreshEnd stays
            // true, so StopAutoRefresh returns at once.
            if (this.Motion == null || this.Motion.AxisFeature.AxisNum <= 0) return;
            // Prevents a second polling thread from starting while one is already running.
            if (this._IsAutoRefresh) return;

            this._IsAutoRefresh = true;
            this._IsAutoRefreshEnd = false;
            // The 100 ms delay gives the tab time to finish loading before the first Invoke; the
            // loop itself only returns once _IsAutoRefresh is cleared or the form is disposed.
            this._AutoRefreshThread = new Thread(new ThreadStart(() =>
            {
                Thread.Sleep(100);
                this.RefreshLatchState();
                // Raising the end flag last is what releases the wait loop in StopAutoRefresh.
                this._IsAutoRefresh = false;
                this._IsAutoRefreshEnd = true;
            }));
            // As a background thread, it does not keep the process alive if the application exits
            // without calling Stop.
            this._AutoRefreshThread.IsBackground = true;
            this._AutoRefreshThread.Start();
        }

        /// <summary>
        /// 结束自动刷新线程。
        /// </summary>
        private void StopAutoRefresh()
        {
            // The worker uses the synchronous Invoke, which needs the UI thread to process
            // messages; this loop runs on the UI thread, so DoEvents lets a pending Invoke
            // complete and the worker reach its exit check instead of both threads waiting on each
            // other.
            this._IsAutoRefresh = false;
            while (!this._IsAutoRefreshEnd)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// 刷新轴状态数据。
        /// </summary>
        private void RefreshLatchState()
        {
            // The axis count and the table are captured once for the whole life of the loop.
            int axisNum = this.Motion.AxisFeature.AxisNum;
            var dt = this._LatchStateTable;

            while (true)
            {
                // The exit check comes before the freeze, connection and pause checks, so Stop
                // ends the loop even while it is paused or disconnected.
                if (this.IsDisposed || !this._IsAutoRefresh)
                {
                    return;
                }

                // While the controller manager is frozen, no hardware calls are made; the loop
                // re-checks every 100 ms.
                if (MotionControllerContext.Manager.IsFreeze)
                {
                    Thread.Sleep(100);
                    continue;
                }

                // While no controller is present or it is not connected, the loop polls once a
                // second instead of every 50 ms.
                if (this.Motion == null || !this.Motion.IsConnected)
                {
                    Thread.Sleep(1000);
                    continue;
                }

                // Pause only suspends the reads; the thread and its exit check keep running.
                if (this._IsAutoRefreshPause)
                {
                    Thread.Sleep(1000);
                    continue;
                }

                for (int i = 0; i < axisNum; i++)
                {
                    MethodInvoker update = null;
                    if (!this.Motion.AxisHasHomeLatch(i))
                    {
                        continue;
                    }

                    //读取轴状态
                    double pos, encPos;
                    double vel;
                    bool isMoving;
                    bool hasLatched;
                    double latchPos;

                    pos = 0.0;
                    // The hardware is read on the worker thread; the result codes are ignored, so
                    // a failed read shows the preset 0.0 or false.
                    this.Motion.GetPosition(i, ref pos);

                    encPos = 0.0;
                    this.Motion.GetEncoderPosition(i, ref encPos);

                    vel = 0.0;
                    this.Motion.GetSpeed(i, ref vel);

                    isMoving = false;
                    this.Motion.IsMoving(i, ref isMoving);

                    hasLatched = false;
                    this.Motion.HomeLatchGetFlag(i, ref hasLatched);

                    latchPos = 0.0;
                    this.Motion.HomeLatchGetValue(i, ref latchPos);

                    //在UI线程上更新
                    try
                    {
                        // The delegate captures this iteration's i and readings; because Invoke
                        // waits for the delegate to finish, the values cannot move on to the next
                        // axis before the UI has used them.
                        if (update == null) update = delegate
                        {
                            //position
                            var dr = dt.Rows[0];
                            // A row is written only when the value differs from the stored raw
                            // value, which avoids grid updates when nothing changed; for example,
                            // 12.3456 is shown as "12.346" and written again only once the
                            // position itself changes.
                            if (dr[string.Format("Axis{0}_Value", i)] == DBNull.Value || pos != (double)dr[string.Format("Axis{0}_Value", i)])
                            {
                                dr[string.Format("Axis{0}_Text", i)] = pos.ToString("0.000");
                                dr[string.Format("Axis{0}_Value", i)] = pos;
                            }

                            //enc position
                            dr = dt.Rows[1];
                            if (dr[string.Format("Axis{0}_Value", i)] == DBNull.Value || encPos != (double)dr[string.Format("Axis{0}_Value", i)])
                            {
                                dr[string.Format("Axis{0}_Text", i)] = encPos.ToString("0.000");
                                dr[string.Format("Axis{0}_Value", i)] = encPos;
                            }

                            //velocity
                            dr = dt.Rows[2];
                            if (dr[string.Format("Axis{0}_Value", i)] == DBNull.Value || vel != (double)dr[string.Format("Axis{0}_Value", i)])
                            {
                                dr[string.Format("Axis{0}_Text", i)] = vel.ToString("0.000");
                                dr[string.Format("Axis{0}_Value", i)] = vel;
                            }

                            //is moving
                            dr = dt.Rows[3];
                            // Rows 3 and 5 store bools in the Value column, so the casts there
                            // match what was written earlier; the state text is localized.
                            if (dr[string.Format("Axis{0}_Value", i)] == DBNull.Value || isMoving != (bool)dr[string.Format("Axis{0}_Value", i)])
                            {
                                dr[string.Format("Axis{0}_Text", i)] = isMoving ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_8", "运动中") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_9", "停止");
                                dr[string.Format("Axis{0}_Value", i)] = isMoving;
                            }

                            //latch position
                            dr = dt.Rows[4];
                            if (dr[string.Format("Axis{0}_Value", i)] == DBNull.Value || latchPos != (double)dr[string.Format("Axis{0}_Value", i)])
                            {
                                dr[string.Format("Axis{0}_Text", i)] = latchPos.ToString("0.000");
                                dr[string.Format("Axis{0}_Value", i)] = latchPos;
                            }

                            //has latched
                            dr = dt.Rows[5];
                            if (dr[string.Format("Axis{0}_Value", i)] == DBNull.Value || hasLatched != (bool)dr[string.Format("Axis{0}_Value", i)])
                            {
                                dr[string.Format("Axis{0}_Text", i)] = hasLatched ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_10", "已锁存") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_11", "未锁存");
                                dr[string.Format("Axis{0}_Value", i)] = hasLatched;
                            }
                        };

                        // Marshals the DataTable writes onto the UI thread that owns the bound
                        // grid. Any exception, for example once the form's handle is gone, is
                        // discarded and the loop moves on to the next axis.
                        this.Invoke(update);
                    }
                    catch (Exception)
                    {
                    }
                }

                // A full sweep over all latch axes is followed by a 50 ms pause, which sets the
                // display refresh rate.
                Thread.Sleep(50);
            }
        }

        private void Resume()
        {
            this._IsAutoRefreshPause = false;
        }

        private void Pause()
        {
            this._IsAutoRefreshPause = true;
        }

        private void Stop()
        {
            // Clears the pause flag so that a restarted thread begins unpaused, then waits for the
            // current thread to end.
            this._IsAutoRefreshPause = false;
            this.StopAutoRefresh();
        }

        /// <summary>
        /// 获取轴的各参数。
        /// </summary>
        private void GetAxisProfiles()
        {
            // Reads each axis's move profile and latch mode from the controller into the arrays
            // behind the property panel.
            if (this.Motion == null || this.Motion.AxisFeature.AxisNum < 0) return;

            MotionControllerResult res = MotionControllerResult.Accept;

            int axisNum = this.Motion.AxisFeature.AxisNum;

            // These arrays are the same objects the panel edits through EditObject, so writing
            // their elements changes what the panel shows after RefreshUI.
            double[] startVel = (double[])this._AxisProfiles.StartVel.Value;
            double[] targetVel = (double[])this._AxisProfiles.TargetVel.Value;
            double[] stopVel = (double[])this._AxisProfiles.StopVel.Value;
            double[] accTime = (double[])this._AxisProfiles.AccTime.Value;
            double[] decTime = (double[])this._AxisProfiles.DecTime.Value;
            double[] sTime = (double[])this._AxisProfiles.STime.Value;

            for (int i = 0; i < axisNum; i++)
            {
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }

                var profile = new MotionControllerBase.AxisMoveProfile();
                res = this.Motion.GetMoveProfile(i, profile);
                // Only a successful read overwrites an axis's entries; otherwise its values stay
                // as they were, which is zero on first load.
                if (res == MotionControllerResult.Success)
                {
                    startVel[i] = profile.StartSpeed;
                    targetVel[i] = profile.Speed;
                    stopVel[i] = profile.EndSpeed;
                    accTime[i] = profile.Acc;
                    decTime[i] = profile.Dec;
                    sTime[i] = profile.SCurve;
                }
            }

            //获取原点锁存参数属性数组
            bool[] enable = (bool[])this._AxisProfiles.OrgLatchEnable.Value;
            bool[] trigMode = (bool[])this._AxisProfiles.OrgLatchLogic.Value;
            PositionSources[] posSource = (PositionSources[])this._AxisProfiles.OrgLatchSource.Value;

            for (int i = 0; i < axisNum; i++)
            {
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }

                bool _enable = false;
                bool _trigMode = false;
                var _posSource = PositionSources.Command;

                // Enable, trigger logic and position source come back through ref parameters,
                // preset to false, false and Command in case the call leaves them untouched.
                res = this.Motion.HomeLatchGetMode(i, ref _enable, ref _trigMode, ref _posSource);
                if (res == MotionControllerResult.Success)
                {
                    enable[i] = _enable;
                    trigMode[i] = _trigMode;
                    posSource[i] = _posSource;
                }
            }
        }

        /// <summary>
        /// 处理“配置”按钮点击操作。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_Config_Click(object sender, EventArgs e)
        {
            if (this.Motion == null) return;

            int axisNum = this.Motion.AxisFeature.AxisNum;
            if (!(axisNum > 0)) return;

            // The selection array is edited in the panel and indexed by real axis number, with one
            // slot for every axis.
            bool[] selectedAxis = (bool[])this._AxisProfiles.SelectedAxis.Value;

            bool[] enable = (bool[])this._AxisProfiles.OrgLatchEnable.Value;
            bool[] trigMode = (bool[])this._AxisProfiles.OrgLatchLogic.Value;
            PositionSources[] posSource = (PositionSources[])this._AxisProfiles.OrgLatchSource.Value;

            for (int i = 0; i < axisNum; i++)
            {
                // Config, Reset and Run act only on axes that are both selected and latch-capable.
                if (!selectedAxis[i]) continue;
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }

                // Pushes whatever the panel currently holds to the controller; the result is not
                // checked.
                this.Motion.HomeLatchSetMode(i, enable[i], trigMode[i], posSource[i]);
            }
        }

        /// <summary>
        /// 处理“复位”按钮点击操作。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_Reset_Click(object sender, EventArgs e)
        {
            if (this.Motion == null) return;

            int axisNum = this.Motion.AxisFeature.AxisNum;
            if (!(axisNum > 0)) return;

            bool[] selectedAxis = (bool[])this._AxisProfiles.SelectedAxis.Value;

            for (int i = 0; i < axisNum; i++)
            {
                if (!selectedAxis[i]) continue;
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }

                // Clears the controller's latch flag, then shows "--" in the latch-position row.
                // Only the text is changed and Axis{i}_Value keeps the old number, so if the
                // controller still reports that same position, the refresh skips the row and "--"
                // stays until the value changes.
                this.Motion.HomeLatchResetFlag(i);
                this._LatchStateTable.Rows[4][string.Format("Axis{0}_Text", i)] = "--";
            }
        }

        /// <summary>
        /// 处理“运行”按钮点击操作。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_Run_Click(object sender, EventArgs e)
        {
            if (this.Motion == null) return;

            int axisNum = this.Motion.AxisFeature.AxisNum;
            if (!(axisNum > 0)) return;

            bool[] selectedAxis = (bool[])this._AxisProfiles.SelectedAxis.Value;

            double[] startVel = (double[])this._AxisProfiles.StartVel.Value;
            double[] stopVel = (double[])this._AxisProfiles.StopVel.Value;
            double[] accTime = (double[])this._AxisProfiles.AccTime.Value;
            double[] decTime = (double[])this._AxisProfiles.DecTime.Value;
            double[] sTime = (double[])this._AxisProfiles.STime.Value;
            double[] targetVel = (double[])this._AxisProfiles.TargetVel.Value;
            bool[] moveDir = (bool[])this._AxisProfiles.MoveDir.Value;

            for (int i = 0; i < axisNum; i++)
            {
                if (!selectedAxis[i]) continue;
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }

                // Builds the profile from the panel's arrays, so edits made in the panel take
                // effect on the next Run.
                var profile = new MotionControllerBase.AxisMoveProfile();
                profile.StartSpeed = startVel[i];
                profile.EndSpeed = stopVel[i];
                profile.Acc = accTime[i];
                profile.Dec = decTime[i];
                profile.SCurve = sTime[i];
                profile.Speed = targetVel[i];
                // The profile is sent before VMove, so the move starts with these speeds and
                // times; MoveDir selects the direction.
                this.Motion.SetMoveProfile(i, profile);

                this.Motion.VMove(i, moveDir[i]);
            }
        }

        /// <summary>
        /// 处理“停止”按钮点击操作。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_Stop_Click(object sender, EventArgs e)
        {
            if (this.Motion == null) return;

            int axisNum = this.Motion.AxisFeature.AxisNum;
            if (!(axisNum > 0)) return;

            // Stop, Locate Origin and Zero Pos act on every latch-capable axis, whatever the
            // selection.
            for (int i = 0; i < axisNum; i++)
            {
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }

                this.Motion.Stop(i, true);
            }
        }

        /// <summary>
        /// 处理“定位原点”按钮点击操作。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_LocateOrigin_Click(object sender, EventArgs e)
        {
            if (this.Motion == null) return;

            int axisNum = this.Motion.AxisFeature.AxisNum;
            if (!(axisNum > 0)) return;

            for (int i = 0; i < axisNum; i++)
            {
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }

                // An axis is moved only when its latch flag is set; unlatched axes are skipped.
                bool hasLatched = false;
                this.Motion.HomeLatchGetFlag(i, ref hasLatched);

                if(hasLatched)
                {
                    double latchPos = 0.0;
                    this.Motion.HomeLatchGetValue(i, ref latchPos);

                    // Moves the axis to the latched position read from the controller.
                    this.Motion.PMove(i, latchPos, true);
                }
            }
        }

        /// <summary>
        /// 处理“坐标原点”按钮点击操作。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_ZeroPos_Click(object sender, EventArgs e)
        {
            if (this.Motion == null) return;

            int axisNum = this.Motion.AxisFeature.AxisNum;
            if (!(axisNum > 0)) return;

            for (int i = 0; i < axisNum; i++)
            {
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }
                
                // Sets the position of every latch-capable axis to 0.0.
                this.Motion.SetPosition(i, 0.0);
            }
        }
        #region 私有初始化

        /// <summary>
        /// 初始化用户界面。
        /// </summary>
        private void InitUi()
        {
            // PropertyData is sized by AxisNum, so every handler can index it by axis number. The
            // saved lists hold one entry per latch-capable axis and are read back in that order.
            int axisNum = this.Motion.AxisFeature.AxisNum;

            // A name is produced for every axis, so the panel columns line up with the full-length
            // property arrays.
            string[] _colNames = new string[axisNum];
            for(int i=0; i<axisNum; i++)
            {
                _colNames[i] = MotionContext.GetAxisName(i);
            }

            this._AxisProfiles = new PropertyData(axisNum);
            // k counts latch-capable axes only, and so indexes the compacted saved lists written
            // by OnTabClose.
            int k = -1;
            for(int i=0; i<axisNum; i++)
            {
                if (!this.Motion.AxisHasHomeLatch(i))
                {
                    continue;
                }
                k++;

                var array = (bool[])this._AxisProfiles.SelectedAxis.Value;
                // The bounds check means a shorter or empty saved list leaves the remaining axes
                // at false.
                if (k >= 0 && k < this._Config.Checked.Count)
                {
                    array[i] = this._Config.Checked[k];
                }

                array = (bool[])this._AxisProfiles.MoveDir.Value;
                if(k >=0 && k< this._Config.MoveDir.Count)
                {
                    array[i] = this._Config.MoveDir[k];
                }
            }

            // The panel edits _AxisProfiles in place; the handlers read the same arrays when the
            // buttons are clicked.
            this.motionControllerPropertySetPanel1.Motion = this.Motion;
            this.motionControllerPropertySetPanel1.ColumnNames = _colNames;
            this.motionControllerPropertySetPanel1.EditObject = this._AxisProfiles;
        }
        #endregion

        #region member
        /// <summary>
        /// The persisted selection and direction lists; loaded in the constructor and saved in
        /// OnTabClose.
        /// </summary>
        private HomeLatchConfig _Config = null;
        /// <summary>
        /// Created only in InitUi, so it is null when no controller was supplied.
        /// </summary>
        private PropertyData _AxisProfiles = null;
        /// <summary>
        /// Backs dataGridView_LatchState; the worker writes to it only through Invoke.
        /// </summary>
        private DataTable _LatchStateTable = new DataTable();
        private Thread _AutoRefreshThread = null;
        /// <summary>
        /// Shared between the UI thread and the worker: setting it true starts polling, clearing it
        /// asks the loop to exit.
        /// </summary>
        private bool _IsAutoRefresh = false;
        /// <summary>
        /// Starts true so that stopping when no thread was ever started does not wait.
        /// </summary>
        private bool _IsAutoRefreshEnd = true;
        /// <summary>
        /// Set while the tab is not the current tab; the worker then skips its hardware reads.
        /// </summary>
        private bool _IsAutoRefreshPause = false;
        #endregion

        /// <summary>
        /// 定义可配置的选择项属性。
        /// </summary>
        protected class PropertyData
        {
            /// <summary>
            /// 实例化PropertyData类的新实例。
            /// </summary>
            /// <param name="axisNum"></param>
            public PropertyData(int axisNum)
            {
                // Every PropertyItem gets an array of length axisNum, indexed by real axis number,
                // including axes that have no latch.
                this._AxisNum = axisNum;

                this._SelectedAxis.CategoryName = "";
                this._SelectedAxis.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_12", "轴选择");
                this._SelectedAxis.EditType = PropertyEditTypes.Bool;
                // Each Value array is allocated once here, so callers that cast and write elements
                // share it with the panel.
                this._SelectedAxis.Value = new bool[this._AxisNum];

                this._StartVel.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_13", "轴参数设置");
                this._StartVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_14", "起始速度");
                this._StartVel.EditType = PropertyEditTypes.Double;
                this._StartVel.Value = new double[this._AxisNum];

                this._TargetVel.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_13", "轴参数设置");
                this._TargetVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_15", "最大速度");
                this._TargetVel.EditType = PropertyEditTypes.Double;
                this._TargetVel.Value = new double[this._AxisNum];

                this._StopVel.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_13", "轴参数设置");
                this._StopVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_16", "终止速度");
                this._StopVel.EditType = PropertyEditTypes.Double;
                this._StopVel.Value = new double[this._AxisNum];

                this._AccTime.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_13", "轴参数设置");
                this._AccTime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_17", "加速时间 (s)");
                this._AccTime.EditType = PropertyEditTypes.Double;
                this._AccTime.Value = new double[this._AxisNum];

                this._DecTime.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_13", "轴参数设置");
                this._DecTime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_18", "减速时间 (s)");
                this._DecTime.EditType = PropertyEditTypes.Double;
                this._DecTime.Value = new double[this._AxisNum];

                this._STime.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_13", "轴参数设置");
                this._STime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_19", "S 段时间 (s)");
                this._STime.EditType = PropertyEditTypes.Double;
                this._STime.Value = new double[this._AxisNum];

                this._MoveDir.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_13", "轴参数设置");
                this._MoveDir.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_20", "运动方向");
                // A bool array edited as a direction; Run passes each element straight to VMove.
                this._MoveDir.EditType = PropertyEditTypes.Direction;
                this._MoveDir.Value = new bool[this._AxisNum];

                this._OrgLatchEnable.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_21", "原点锁存参数设置");
                this._OrgLatchEnable.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_22", "锁存使能");
                this._OrgLatchEnable.EditType = PropertyEditTypes.Bool;
                this._OrgLatchEnable.Value = new bool[this._AxisNum];

                this._OrgLatchLogic.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_21", "原点锁存参数设置");
                this._OrgLatchLogic.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_23", "锁存触发方式");
                this._OrgLatchLogic.EditType = PropertyEditTypes.LatchLogic;
                this._OrgLatchLogic.Value = new bool[this._AxisNum];

                this._OrgLatchSource.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_21", "原点锁存参数设置");
                this._OrgLatchSource.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHomeLatchForm_24", "锁存位置源");
                this._OrgLatchSource.EditType = PropertyEditTypes.PosSrc;
                // Elements default to the enum's zero value until GetAxisProfiles fills them from
                // the controller.
                this._OrgLatchSource.Value = new PositionSources[this._AxisNum];
            }

            #region property

            public PropertyItem SelectedAxis
            {
                get { return this._SelectedAxis; }
            }

            public PropertyItem StartVel
            {
                get { return this._StartVel; }
            }

            public PropertyItem TargetVel
            {
                get { return this._TargetVel; }
            }

            public PropertyItem StopVel
            {
                get { return this._StopVel; }
            }

            public PropertyItem AccTime
            {
                get { return this._AccTime; }
            }

            public PropertyItem DecTime
            {
                get { return this._DecTime; }
            }

            public PropertyItem STime
            {
                get { return this._STime; }
            }

            public PropertyItem MoveDir
            {
                get { return this._MoveDir; }
            }

            public PropertyItem OrgLatchEnable
            {
                get { return this._OrgLatchEnable; }
            }

            public PropertyItem OrgLatchLogic
            {
                get { return this._OrgLatchLogic; }
            }

            public PropertyItem OrgLatchSource
            {
                get { return this._OrgLatchSource; }
            }
            #endregion

            #region member
            private int _AxisNum = 0;
            private PropertyItem _SelectedAxis = new PropertyItem();
            private PropertyItem _StartVel = new PropertyItem();
            private PropertyItem _TargetVel = new PropertyItem();
            private PropertyItem _StopVel = new PropertyItem();
            private PropertyItem _AccTime = new PropertyItem();
            private PropertyItem _DecTime = new PropertyItem();
            private PropertyItem _STime = new PropertyItem();
            private PropertyItem _MoveDir = new PropertyItem();
            private PropertyItem _OrgLatchEnable = new PropertyItem();
            private PropertyItem _OrgLatchLogic = new PropertyItem();
            private PropertyItem _OrgLatchSource = new PropertyItem();
            #endregion
        }

        /// <summary>
        /// 定义各控件的配置。
        /// </summary>
        [Serializable]
        public class HomeLatchConfig : DY.Core.Configs.ConfigBase
        {
            #region Property
            /// <summary>
            /// One entry per latch-capable axis, in axis order; the list is exposed directly and
            /// modified in place by the form.
            /// </summary>
            public List<bool> Checked
            {
                get { return this._Checked; }
            }

            public List<bool> MoveDir
            {
                get { return this._MoveDir; }
            }
            #endregion

            #region member

            List<bool> _Checked = new List<bool>();

            List<bool> _MoveDir = new List<bool>();
            #endregion

            #region IConfig Members
            /// <summary>
            /// Always writes to the same settings file name, resolved through
            /// MotionContext.GetSetPath.
            /// </summary>
            public override bool Save()
            {
                return base.Save(MotionContext.GetSetPath("homelatch.config"));
            }

            /// <summary>
            /// 加载用户配置信息。
            /// </summary>
            /// <returns></returns>
            public static HomeLatchConfig Load()
            {
                // The "as" cast turns a missing file or an object of another type into null, which
                // is then replaced by an empty config.
                var config = DY.Core.Configs.ConfigBase.Load(MotionContext.GetSetPath("homelatch.config")) as HomeLatchConfig;
                if (config == null)
                {
                    config = new HomeLatchConfig();
                }
                return config;
            }
            #endregion
        }
    }
}
