/*
 * Shows a controller's extended encoders and high-speed latch channels in one tab: two property
 * panels edit per-encoder modes and per-latch settings, and two read-only grids show live encoder
 * counts and captured latch values. On tab load the modes are read from the controller into the
 * EncData and LatchData arrays, the grids' tables are built, and a background thread starts
 * polling latch counts, latch values and encoder positions, writing changes into the DataTables
 * through Invoke. Tab switches pause or resume that polling; closing the tab saves HighLatchConfig
 * and blocks until the thread ends.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Threading;
using System.Windows.Forms;
using DY.Core.Configs;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    public partial class MotionTestHighLatchExForm : MotionTestTabFormBase
    {
        /// <summary>
        /// Stays null here; the Dispose override in the designer part checks it before disposing.
        /// </summary>
        private IContainer components = null;

        #region Construct & Destruct

        /// <summary>
        /// The config is loaded even without a controller, but the panels are bound only when one
        /// is given; with a null motion every later step that touches the controller returns early.
        /// </summary>
        public MotionTestHighLatchExForm(MotionControllerBase motion)
            : base(motion)
        {
            InitializeComponent();
            _Config = HighLatchConfig.Load();
            if (Motion != null)
            {
                InitUi();
            }
        }

        #endregion

        #region Properties

        #region TabText

        public override string TabText
        {
            get
            {
                return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_1", "高速锁存");
            }
        }

        #endregion

        #endregion

        #region Field

        /// <summary>
        /// Loaded from highlatchex.config in the constructor and written back in OnTabClose when a
        /// controller is present.
        /// </summary>
        private HighLatchConfig _Config = null;

        /// <summary>
        /// Per-latch settings edited in motionControllerPropertySetPanel2; each PropertyItem's
        /// Value is an array indexed by latch number.
        /// </summary>
        private LatchData _LatchProfiles = null;

        /// <summary>
        /// Per-encoder modes edited in motionControllerPropertySetPanel1, one array slot per
        /// extended encoder.
        /// </summary>
        private EncData _EncProfiles = null;

        /// <summary>
        /// Backs dataGridView_LatchValue: one row per captured latch sample and one text column per
        /// latch channel, filled by the refresh thread.
        /// </summary>
        private DataTable _LatchValueTable = new DataTable();

        /// <summary>
        /// Backs dataGridView1: a single row holding each encoder's count as text for display and
        /// as an int used to detect changes.
        /// </summary>
        private DataTable _EncValueTable = new DataTable();

        private Thread _AutoRefreshThread = null;

        /// <summary>
        /// Set by RunAutoRefresh while a worker runs; StopAutoRefresh clears it to ask the loop to
        /// exit, and the worker clears it again when it finishes.
        /// </summary>
        private bool _IsAutoRefresh = false;

        /// <summary>
        /// True whenever no worker is running; StopAutoRefresh waits on it, and RunAutoRefresh
        /// clears it before starting a thread.
        /// </summary>
        private bool _IsAutoRefreshEnd = true;

    

        /// <summary>
        /// While true the worker keeps looping but skips all controller reads, checking again every
        /// second.
        /// </summary>
        private bool _IsAutoRefreshPause = false;

        #endregion

        #region Method

        #region Ui

        /// <summary>
        /// Column names are built as "ENC0".."ENCn-1" and "LTC0".."LTCn-1", so with 4 latches the
        /// latch panel shows LTC0 to LTC3 with array slots 0 to 3.
        /// </summary>
        private void InitUi()
        {
            int encNum = Motion.EncoderFeature.EncExNum;

            string[] encNames = new string[encNum];
            for (int i = 0; i < encNum; i++)
            {
                encNames[i] = string.Format("ENC{0}", i);
            }

            _EncProfiles = new EncData(encNum);

            motionControllerPropertySetPanel1.Motion = Motion;
            motionControllerPropertySetPanel1.ColumnNames = encNames;
            motionControllerPropertySetPanel1.EditObject = _EncProfiles;

            // Latch profiles.
            int latchNum = Motion.LTCFeature.LTCNum;
            string[] latchnames = new string[latchNum];
            for (int i = 0; i < latchNum; i++)
            {
                latchnames[i] = string.Format("LTC{0}", i);
            }
            _LatchProfiles = new LatchData(latchNum);

            // The position source row is hidden because Config always writes
            // PositionSources.Profiles regardless of what the array holds.
            _LatchProfiles.LatchSource.Visible = false;
            for (int i = 0; i < latchNum; i++)
            {
                // Output-enable and DO-port rows are only shown when the controller reports latch
                // output mode support, matching the guarded calls in GetLatchProfile and Config.
                _LatchProfiles.LatchOutEnable.Visible = Motion.LTCFeature.LTCOutModeEnabled;
                _LatchProfiles.LatchOutNo.Visible = Motion.LTCFeature.LTCOutModeEnabled;
            }

            motionControllerPropertySetPanel2.Motion = Motion;
            motionControllerPropertySetPanel2.ColumnNames = latchnames;
            motionControllerPropertySetPanel2.EditObject = _LatchProfiles;
        }

        private void MotionTestHighLatchExForm_Load(object sender, EventArgs e)
        {
        }

        #endregion

        #region MotionTestTabFormBase Members

        /// <summary>
        /// Order matters: hardware values must be in the profile arrays before RefreshUI so the
        /// panels show them, and both tables must exist before RunAutoRefresh, since the worker
        /// reads _EncValueTable.Rows[0] on its first pass.
        /// </summary>
        protected override void OnTabLoad()
        {
            // encoder profiles.
            GetEncProfile();
            // The first column of each panel is fixed at 100 pixels and left-aligned after the
            // panel has built its grid.
            motionControllerPropertySetPanel1.DataGridView.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            motionControllerPropertySetPanel1.DataGridView.Columns[0].Width = 100;
            motionControllerPropertySetPanel1.RefreshUI();

            // latch profiles.
            GetLatchProfile();
            motionControllerPropertySetPanel2.DataGridView.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            motionControllerPropertySetPanel2.DataGridView.Columns[0].Width = 100;
            motionControllerPropertySetPanel2.RefreshUI();

            InitEncValueTable();
            InitLatchValueTable();

            RunAutoRefresh();
        }

        /// <summary>
        /// Hiding the tab only pauses polling; the thread keeps running so Resume needs no restart.
        /// </summary>
        protected override void OnCurrentTabChanged()
        {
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
        /// Stop blocks until the worker has left its loop, so nothing writes to the tables after
        /// the tab is gone.
        /// </summary>
        protected override void OnTabClose()
        {
            if (Motion != null)
            {
                _Config.Save();
            }
            Stop();
        }

        #endregion

        #region Config

        private void GetEncProfile()
        {
            // With no controller or no extended encoders the profile keeps its default modes.
            if (Motion == null || Motion.EncoderFeature.EncExNum <= 0) return;
            int encNum = Motion.EncoderFeature.EncExNum;
            for (int i = 0; i < encNum; i++)
            {
                EncodeModes encMode = EncodeModes.Null;
                // Each mode starts as EncodeModes.Null and keeps that value if the controller call
                // leaves it unchanged.
                Motion.GetEncoderModeEx(i, ref encMode);
                _EncProfiles.EncMode.SetValue(i, encMode);
            }
        }

        private void GetLatchProfile()
        {
            if (Motion == null || Motion.LTCFeature.LTCNum <= 0) return;
            int latchNum = Motion.LTCFeature.LTCNum;
            // Casting Value returns the same array object the PropertyItem holds, so the ref reads
            // below fill the panel's data in place.
            LatchModes[] latchModes = (LatchModes[])_LatchProfiles.LatchMode.Value;
            PositionSources[] posSrces = (PositionSources[])_LatchProfiles.LatchSource.Value;
            bool[] logics = (bool[])_LatchProfiles.LatchLogic.Value;
            bool[] OutEnableModed = (bool[])_LatchProfiles.LatchOutEnable.Value;
            int[] outNos = (int[])_LatchProfiles.LatchOutNo.Value;
            for (int i = 0; i < latchNum; i++)
            {
                Motion.LatchGetMode(i, ref latchModes[i], ref posSrces[i]);
                Motion.LatchGetLTCMode(i, ref logics[i]);
                if (Motion.LTCFeature.LTCOutModeEnabled)
                {
                    // Output mode is read only when supported; otherwise those slots keep their
                    // defaults of false and 0.
                    Motion.LatchGetOutMode(i, ref OutEnableModed[i], ref outNos[i]);
                }
            }
        }

        #endregion

        #region Table

        /// <summary>
        /// Columns are cleared on both the table and the grid first, so rebuilding on a later tab
        /// load does not add duplicates.
        /// </summary>
        private void InitLatchValueTable()
        {
            DataTable table = _LatchValueTable;
            table.Columns.Clear();

            DataGridView dgv = dataGridView_LatchValue;
            dgv.AutoGenerateColumns = false;
            dgv.Columns.Clear();

            // The Id column is frozen on the left and shows the 1-based sample number written by
            // the refresh thread.
            DataColumn idCol = new DataColumn("Id", typeof(string));
            table.Columns.Add(idCol);
            table.Columns[0].AutoIncrement = true;
            table.Columns[0].AutoIncrementSeed = 1;
            table.Columns[0].AutoIncrementStep = 1;
            DataGridViewColumn col = new DataGridViewTextBoxColumn();
            col.HeaderText = "";
            col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            col.DataPropertyName = idCol.ColumnName;
            col.SortMode = DataGridViewColumnSortMode.NotSortable;
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            col.Width = 100;
            col.Frozen = true;
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            col.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray;

            dgv.Columns.Add(col);

            if (Motion != null && Motion.LTCFeature.LTCNum > 0)
            {
                int ltcNum = Motion.LTCFeature.LTCNum;
                for (int i = 0; i < ltcNum; i++)
                {
                    // One column per latch, named Axis{i}_Text; the refresh loop writes to these
                    // exact names, so they must stay in step.
                    DataColumn value = new DataColumn(string.Format("Axis{0}_Text", i), typeof(string));
                    table.Columns.Add(value);
                    col = new DataGridViewTextBoxColumn();
                    col.HeaderText = string.Format("LTC{0}", i);
                    col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    col.DataPropertyName = value.ColumnName;
                    col.SortMode = DataGridViewColumnSortMode.NotSortable;
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    col.FillWeight = 100;
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                    col.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray;
                    dgv.Columns.Add(col);
                }
                // The grid is bound only when latch channels exist; with none it keeps just the Id
                // column and no data source.
                dgv.DataSource = table;
            }
        }

        /// <summary>
        /// Each encoder gets two table columns, but only the _Text one is bound to the grid; the
        /// hidden _Value int lets the worker compare counts without parsing text.
        /// </summary>
        private void InitEncValueTable()
        {
            if (Motion == null) return;
            DataTable table = _EncValueTable;
            DataGridView dgv = dataGridView1;
            dgv.AutoGenerateColumns = false;

            int axsNum = Motion.EncoderFeature.EncExNum;

            table.Columns.Add("Name");
            DataGridViewColumn col = new DataGridViewTextBoxColumn();
            col.HeaderText = "";
            col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            col.DataPropertyName = "Name";
            col.SortMode = DataGridViewColumnSortMode.NotSortable;
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            col.Width = 100;
            col.Frozen = true;
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            col.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray;
            dgv.Columns.Add(col);

            for (int i = 0; i < axsNum; i++)
            {
                table.Columns.Add(string.Format("Enc_{0}_Text", i), typeof(string));
                table.Columns.Add(string.Format("Enc_{0}_Value", i), typeof(int));
                col = new DataGridViewTextBoxColumn();
                col.HeaderText = string.Format("ENC{0}", i);
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                col.DataPropertyName = string.Format("Enc_{0}_Text", i);
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                col.FillWeight = 100;
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                col.DefaultCellStyle.BackColor = System.Drawing.Color.LightGray;
                dgv.Columns.Add(col);
            }

            // The single row is created here with "0" and 0 for every encoder; the worker always
            // reads Rows[0], so this row must exist before refreshing starts.
            DataRow dr = table.NewRow();
            dr["Name"] = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_2", "编码器计数");
            for (int i = 0; i < axsNum; i++)
            {
                dr[string.Format("Enc_{0}_Text", i)] = "0";
                dr[string.Format("Enc_{0}_Value", i)] = 0;
            }
            table.Rows.Add(dr);

            dgv.DataSource = table;
        }

        #endregion

        #region AutoRefresh

        /// <summary>
        /// Returns without starting when there is no controller or it reports no axes, or when a
        /// worker is already marked running, so at most one thread polls at a time.
        /// </summary>
        private void RunAutoRefresh()
        {
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0) return;
            if (_IsAutoRefresh) return;
            _IsAutoRefresh = true;
            _IsAutoRefreshEnd = false;
            // The 100 ms delay lets the tab finish loading before polling begins; when
            // AutoRefreshHandler returns, both flags are reset so a later RunAutoRefresh can start
            // a new thread.
            _AutoRefreshThread = new Thread(() =>
            {
                Thread.Sleep(100);
                AutoRefreshHandler();
                _IsAutoRefresh = false;
                _IsAutoRefreshEnd = true;
            });
            // As a background thread it does not keep the process alive after the main window
            // closes.
            _AutoRefreshThread.IsBackground = true;
            _AutoRefreshThread.Start();
        }

        /// <summary>
        /// DoEvents keeps the UI message loop running while waiting, because the worker may be
        /// blocked in Invoke, which needs the UI thread to run its delegate; a plain wait here
        /// would deadlock.
        /// </summary>
        private void StopAutoRefresh()
        {
            _IsAutoRefresh = false;
            while (!_IsAutoRefreshEnd)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// highLatchNums remembers the last sample count seen per latch; a channel is redrawn only
        /// when the controller's count differs, and the encoder row only when a position changed.
        /// </summary>
        private void AutoRefreshHandler()
        {
            int latchnum = Motion.LTCFeature.LTCNum;
            DataTable latchTable = _LatchValueTable;
            int[] highLatchNums = new int[latchnum];

            while (true)
            {
                // The exit check comes before the freeze, connection and pause checks, so a stop
                // request is honoured even while paused or disconnected.
                if (this.IsDisposed || !_IsAutoRefresh)
                {
                    return;
                }

                // While the manager is frozen the loop retries every 100 ms; a missing or
                // disconnected controller or a pause waits a full second.
                if (MotionControllerContext.Manager.IsFreeze)
                {
                    Thread.Sleep(100);
                    continue;
                }

                if (Motion == null || !Motion.IsConnected)
                {
                    Thread.Sleep(1000);
                    continue;
                }

                if (_IsAutoRefreshPause)
                {
                    Thread.Sleep(1000);
                    continue;
                }

                // Auto Update Latch Pos
                LatchModes[] latchModes = (LatchModes[])_LatchProfiles.LatchMode.Value;
                for (int i = 0; i < latchnum; i++)
                {
                    MethodInvoker rowNumDelegate = null;
                    int rowNum = latchTable.Rows.Count;

                    int highLatchFlag = 0;
                    int highLatchNum = 0;
                    Motion.LatchGetFlag(i, ref highLatchFlag);
                    Motion.LatchGetNum(i, ref highLatchNum);
                    // An unchanged count means no new samples, so the channel is skipped and its
                    // column left as is.
                    if (highLatchNum == highLatchNums[i]) continue;
                    highLatchNums[i] = highLatchNum;

                    // Rows are added when this latch has more samples than the table has rows.
                    // Example: with 2 rows and a count of 5, the delegate adds 3 rows with Ids
                    // "3", "4" and "5".
                    if (highLatchNums[i] > rowNum)
                    {
                        try
                        {
                            if (rowNumDelegate == null) rowNumDelegate = delegate()
                            {
                                for (int k = 0; k < (highLatchNums[i] - rowNum); k++)
                                {
                                    DataRow rowNew = latchTable.NewRow();
                                    latchTable.Rows.Add(rowNew);
                                    latchTable.Rows[rowNum + k]["Id"] = (rowNum + k + 1).ToString();
                                }
                            };
                            // Invoke runs the delegate on the UI thread and waits, so the table is
                            // only changed there; any exception, such as one from a disposed form,
                            // is ignored and the loop goes on.
                            Invoke(rowNumDelegate);
                        }
                        catch (Exception)
                        {
                        }
                    }
                    // Every sample row up to the count is rewritten on each change. HIGH_LATCH
                    // reads one value, so all its rows show the same number; HIGH_LATCH_EX reads
                    // sample k; the other modes leave 0.
                    for (int k = 0; k < highLatchNums[i]; k++)
                    {
                        MethodInvoker tableDelegate = null;
                        double ltcValue = 0;
                        switch (latchModes[i])
                        {
                            case LatchModes.Null:
                                break;
                            case LatchModes.HIGH_LATCH:
                                Motion.LatchGetValue(i, ref ltcValue);
                                break;
                            case LatchModes.ALWAYS_LATCH:
                                break;
                            case LatchModes.HIGH_LATCH_EX:
                                Motion.LatchGetValue(i, k, ref ltcValue);
                                break;
                            case LatchModes.HIGH_LATCH_EX2:
                                break;
                        }
                        try
                        {
                            if (tableDelegate == null) tableDelegate = delegate()
                            {
                                // Rows may have been cleared by Reset on the UI thread since the
                                // count was read, so the index is checked before writing.
                                if ((k >= 0 && k < latchTable.Rows.Count))
                                {
                                    // Values are shown with up to three decimals, so 12.34567
                                    // appears as "12.346" and 5 as "5".
                                    latchTable.Rows[k][string.Format("Axis{0}_Text", i)] = ltcValue.ToString("0.###");
                                }
                            };
                            Invoke(tableDelegate);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }

                // A short pause separates the latch reads from the encoder reads; the whole pass
                // then repeats about every 110 ms plus the time the reads take.
                Thread.Sleep(10);

                // Enc Value
                DataTable encTable = _EncValueTable;
                DataRow dr = encTable.Rows[0];
                int axsNum = Motion.EncoderFeature.EncExNum;
                int pos = 0;
                MethodInvoker posDelegate = null;
                for (int i = 0; i < axsNum; i++)
                {
                    Motion.GetEncoderPositionEx(i, ref pos);
                    int drValue = (int)dr[string.Format("Enc_{0}_Value", i)];
                    // Only changed positions are written, comparing against the hidden _Value
                    // column to avoid needless UI updates.
                    if (drValue == pos) continue;
                    try
                    {
                        if (posDelegate == null) posDelegate = delegate()
                        {
                            // Both columns are updated together so the next comparison uses the
                            // value that is shown.
                            dr[string.Format("Enc_{0}_Value", i)] = pos;
                            dr[string.Format("Enc_{0}_Text", i)] = pos.ToString();
                        };
                        Invoke(posDelegate);
                    }
                    catch (Exception)
                    {
                    }
                }

                Thread.Sleep(100);
            } //while (true)
        }

       

        #endregion

        #region Pause & Resume & Stop

        private void Resume()
        {
            _IsAutoRefreshPause = false;
        }

        private void Pause()
        {
            _IsAutoRefreshPause = true;
        }

        private void Stop()
        {
            // Clearing the pause first means a later RunAutoRefresh starts a loop that polls
            // straight away.
            _IsAutoRefreshPause = false;
            StopAutoRefresh();
        }

        #endregion

        #region Button Events

        private void button_Config_Click(object sender, EventArgs e)
        {
            Config();
        }

        /// <summary>
        /// Writes the edited encoder modes and latch settings to the controller. Without a
        /// controller it does nothing, like Reset and ZeroPos.
        /// </summary>
        private void Config()
        {
            if (Motion == null) return;
            int encNum = Motion.EncoderFeature.EncExNum;
            for (int i = 0; i < encNum; i++)
            {
                Motion.SetEncoderModeEx(i, (EncodeModes)_EncProfiles.EncMode.GetValue(i));
            }

            int ltcNum = Motion.LTCFeature.LTCNum;
            LatchModes[] latchModes = (LatchModes[])_LatchProfiles.LatchMode.Value;
            PositionSources[] posSrces = (PositionSources[])_LatchProfiles.LatchSource.Value;
            bool[] logics = (bool[])_LatchProfiles.LatchLogic.Value;
            bool[] outEnableModes = (bool[])_LatchProfiles.LatchOutEnable.Value;
            int[] outNos = (int[])_LatchProfiles.LatchOutNo.Value;
            for (int i = 0; i < ltcNum; i++)
            {
                // The edited source is overwritten with PositionSources.Profiles for every latch
                // before the mode is sent.
                posSrces[i] = PositionSources.Profiles;
                Motion.LatchSetMode(i, latchModes[i], posSrces[i]);
                Motion.LatchSetLTCMode(i, logics[i]);
                if (Motion.LTCFeature.LTCOutModeEnabled)
                {
                    // Output mode is sent only when the controller supports it, as in
                    // GetLatchProfile.
                    Motion.LatchSetOutMode(i, outEnableModes[i], outNos[i]);
                }
            }
        }

        private void button_Reset_Click(object sender, EventArgs e)
        {
            Reset();
        }

        /// <summary>
        /// Hardware latch flags are reset first, then the displayed rows are dropped; when the
        /// controller reports a new count the worker rebuilds rows from Id 1.
        /// </summary>
        private void Reset()
        {
            if (Motion == null) return;
            int ltcNum = Motion.LTCFeature.LTCNum;
            for (int i = 0; i < ltcNum; i++)
            {
                Motion.LatchResetFlag(i);
            }
            _LatchValueTable.Rows.Clear();
        }

        private void button_zero_pos_Click(object sender, EventArgs e)
        {
            ZeroPos();
        }

        /// <summary>
        /// Each extended encoder is set to 0; the worker sees the change on its next pass and
        /// updates the grid.
        /// </summary>
        private void ZeroPos()
        {
            if (Motion == null) return;
            int encExNum = Motion.EncoderFeature.EncExNum;
            for (int i = 0; i < encExNum; i++)
            {
                Motion.SetEncoderPositionEx(i,0);
            }
        }

        #endregion

        #endregion

        #region EncData

        /// <summary>
        /// Holds the data shown by the encoder property panel: one PropertyItem whose Value is an
        /// EncodeModes array with one slot per extended encoder.
        /// </summary>
        protected class EncData
        {
            #region Construct

            public EncData(int encnum)
            {
                _EncNum = encnum;

                _EncMode.CategoryName = "";
                _EncMode.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_3", "编码器模式");
                _EncMode.EditType = PropertyEditTypes.EncExMode;
                _EncMode.Value = new EncodeModes[_EncNum];
            }

            #endregion Construct

            #region Properties

            public PropertyItem EncMode
            {
                get
                {
                    return _EncMode;
                }
            }

            #endregion Properties

            #region Fields

            private int _EncNum = 0;
            private PropertyItem _EncMode = new PropertyItem();

            #endregion
        }

        #endregion EncData

        #region LatchData

        /// <summary>
        /// Holds the data shown by the latch property panel: five PropertyItems, each with an array
        /// of ltcNum entries where slot i belongs to latch i.
        /// </summary>
        protected class LatchData
        {
            #region Construct

            public LatchData(int ltcNum)
            {
                _LatchNum = ltcNum;

                _LatchMode.CategoryName = "";
                _LatchMode.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_4", "锁存方式");
                _LatchMode.EditType = PropertyEditTypes.LatchMode;
                _LatchMode.Value = new LatchModes[_LatchNum];

                _LatchSource.CategoryName = "";
                _LatchSource.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_5", "锁存位置源");
                _LatchSource.EditType = PropertyEditTypes.PosSrc;
                _LatchSource.Value = new PositionSources[_LatchNum];

                _LatchLogic.CategoryName = "";
                _LatchLogic.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_6", "锁存触发方式");
                _LatchLogic.EditType = PropertyEditTypes.LatchLogic;
                _LatchLogic.Value = new bool[_LatchNum];
                _LatchOutEnable.CategoryName = "";
                _LatchOutEnable.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_7", "反向输出使能");
                _LatchOutEnable.EditType = PropertyEditTypes.Bool;
                _LatchOutEnable.Value = new bool[_LatchNum];

                _LatchOutNo.CategoryName = "";
                _LatchOutNo.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchExForm_8", "DO 端口号");
                _LatchOutNo.EditType = PropertyEditTypes.Int;
                _LatchOutNo.Value = new int[_LatchNum];
            }

            #endregion Construct

            #region Properties

            public PropertyItem LatchMode
            {
                get
                {
                    return _LatchMode;
                }
            }

            public PropertyItem LatchSource
            {
                get
                {
                    return _LatchSource;
                }
            }

            public PropertyItem LatchLogic
            {
                get
                {
                    return _LatchLogic;
                }
            }

            public PropertyItem LatchOutEnable
            {
                get
                {
                    return _LatchOutEnable;
                }
            }

            public PropertyItem LatchOutNo
            {
                get
                {
                    return _LatchOutNo;
                }
            }

            #endregion Properties

            #region Fields

            private int _LatchNum = 0;
            private PropertyItem _LatchMode = new PropertyItem();
            private PropertyItem _LatchSource = new PropertyItem();
            private PropertyItem _LatchLogic = new PropertyItem();
            private PropertyItem _LatchOutEnable = new PropertyItem();
            private PropertyItem _LatchOutNo = new PropertyItem();

            #endregion
        }

        #endregion LatchData

        #region HighLatchConfig

        /// <summary>
        /// Persisted with ConfigBase to highlatchex.config under MotionContext.GetSetPath; Load
        /// returns a new default instance when nothing is loaded or the loaded object is not a
        /// HighLatchConfig.
        /// </summary>
        [Serializable]
        public class HighLatchConfig : ConfigBase
        {
            #region ConfigBase

            public override bool Save()
            {
                return base.Save(MotionContext.GetSetPath("highlatchex.config"));
            }

            public static HighLatchConfig Load()
            {
                HighLatchConfig config = ConfigBase.Load(MotionContext.GetSetPath("highlatchex.config")) as HighLatchConfig;
                if (config == null)
                {
                    config = new HighLatchConfig();
                }
                return config;
            }

            #endregion
        }

        #endregion
    }
}
