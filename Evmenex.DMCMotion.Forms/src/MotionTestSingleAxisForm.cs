/*
 * Provides a single-axis test tab for a motion controller. At construction it loads saved per-axis
 * settings and builds a PropertyData grid in which each row is one setting and each column is one
 * axis; this grid is then shown in the property-set panel. The controller's current move or home
 * profiles are read into the grid, and the Run button writes the grid back to each selected axis
 * before starting a point, velocity or homing move. Point moves flagged for repeat are handed to
 * one background thread, which shuttles every registered axis back and forth until stopped. On tab
 * close the grid and combo choices are written back to the config file. A separate pair of buttons
 * runs a randomized three-axis loop on an LTDMC client.
 */
using System;
using System.Collections.Generic;
using System.Text;

using System.Windows.Forms;
using System.Threading;
using DY.Drawing;
using System.Xml.Serialization;
using Evmenex.DMCMotion.Motions;


using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.RTEX;

namespace Evmenex.DMCMotion.Forms
{
    public partial class MotionTestSingleAxisForm : MotionTestTabFormBase
    {
        /// <summary>
        /// Settings persisted between sessions in "singleaxis.config" under the MotionContext set
        /// path. InitUi reads it and OnTabClose rebuilds and saves it. Index i of each per-axis
        /// list belongs to axis i.
        /// </summary>
        [Serializable]
        protected class SingleAxisConfig : DY.Core.Configs.ConfigBase
        {
            /// <summary>
            /// Always saves to the same fixed path, so every instance of this tab shares a single
            /// settings file.
            /// </summary>
            public override bool Save()
            {
                return base.Save(MotionContext.GetSetPath("singleaxis.config"));
            }
            /// <summary>
            /// ConfigBase.Load may return null, or an object that is not a SingleAxisConfig, which
            /// the as-cast turns into null. Either way a fresh default instance is returned, so
            /// callers never receive null.
            /// </summary>
            public static SingleAxisConfig Load()
            {
                SingleAxisConfig cfg = DY.Core.Configs.ConfigBase.Load(MotionContext.GetSetPath("singleaxis.config")) as SingleAxisConfig;
                if (cfg == null)
                {
                    cfg = new SingleAxisConfig();
                }
                return cfg;
            }

            /// <summary>
            /// Per-axis lists whose length may differ from the current axis count, for example when
            /// a file was saved with fewer axes. For that reason InitUi bounds-checks every index
            /// before reading.
            /// </summary>
            private List<bool> _Checked = new List<bool>();
            private List<double> _EndPos = new List<double>();
            private List<bool> _Dir = new List<bool>();
            private List<bool> _Repeat = new List<bool>();
            /// <summary>
            /// Combo box selected indices stored as plain ints. InitUi range-checks MoveMode,
            /// PosMode and StopMode against the item count before applying them.
            /// </summary>
            private int _MoveMode = 0;
            private int _PosMode = 0;
            private int _StopMode = 0;
            private int _VelCurve = 0;
            private int _EtherCATRunMode = 0;
            /// <summary>
            /// Seconds to wait between repeat legs. It is copied into numericUpDown_RepeatInterval,
            /// whose Maximum is 1e9 with three decimal places.
            /// </summary>
            private double _RepeatInterval = 0;

            /// <summary>
            /// Checked, EndPos and Dir have getters only; callers change the contents in place with
            /// Clear and Add.
            /// </summary>
            public List<bool> Checked
            {
                get { return _Checked; }
            }
            public List<double> EndPos
            {
                get { return _EndPos; }
            }
            public List<bool> Dir
            {
                get { return _Dir; }
            }
            public List<bool> Repeat
            {
                // Replaces a null backing list on access, so OnTabClose can always Clear and Add
                // to it even when the loaded object left the field unset.
                get 
                {
                    if (_Repeat == null)
                    {
                        _Repeat = new List<bool>();
                    }
                    return _Repeat;
                }
            }

            public int MoveMode
            {
                get { return _MoveMode; }
                set { _MoveMode = value; }
            }
            public int PosMode
            {
                get { return _PosMode; }
                set { _PosMode = value; }
            }
            public int StopMode
            {
                get { return _StopMode; }
                set { _StopMode = value; }
            }
            public int VelCurve
            {
                get { return _VelCurve; }
                set { _VelCurve = value; }
            }
            public int EtherCATRunMode
            {
                get { return _EtherCATRunMode; }
                set { _EtherCATRunMode = value; }
            }
            public double RepeatInterval
            {
                get { return _RepeatInterval; }
                set { _RepeatInterval = value; }
            }
        }

        public override string TabText
        {
            // Looks up the tab caption through AppGlobal by key, with the given text as the
            // fallback when the key is not found.
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_1", "单轴测试"); }
        }

        /// <summary>
        /// Loaded in the constructor before InitUi reads it; modified and saved only in OnTabClose.
        /// </summary>
        private SingleAxisConfig _Config = null;
        /// <summary>
        /// True while InitUi fills the combo boxes. Their SelectedIndexChanged handlers call
        /// RefreshUI, which returns early while this flag is set.
        /// </summary>
        private bool _IsInitializing = false;

        /// <summary>
        /// Model behind the property-set panel. Each PropertyItem is one grid row, and its Value is
        /// an array with one slot per axis. The move-mode handler shows or hides rows through
        /// Visible, and the button handlers read the arrays by casting Value back to its element
        /// type.
        /// </summary>
        protected class PropertyData
        {
            private int _AxisNum = 0;
            private PropertyItem _SelectedAxis = new PropertyItem();
            private PropertyItem _StartVel = new PropertyItem();
            private PropertyItem _TargetVel = new PropertyItem();
            private PropertyItem _StopVel = new PropertyItem();
            private PropertyItem _AccTime = new PropertyItem();
            private PropertyItem _DecTime = new PropertyItem();
            private PropertyItem _STime = new PropertyItem();
            private PropertyItem _TargetPos = new PropertyItem();
            private PropertyItem _MoveDir = new PropertyItem();

            private PropertyItem _HomeDir = new PropertyItem();
            private PropertyItem _HomeMode = new PropertyItem();
            private PropertyItem _HomeSpeedMode = new PropertyItem();
            private PropertyItem _HomeModeInput = new PropertyItem();
            private PropertyItem _HomeOffestPos = new PropertyItem();

            private PropertyItem _MoveRepeat = new PropertyItem();

            /// <summary>
            /// Allocates every Value array with length axisNum. Bool slots start false, doubles
            /// start 0, and the enum arrays start at each enum's zero value.
            /// </summary>
            public PropertyData(int axisNum)
            {
                _AxisNum = axisNum;

                _SelectedAxis.CategoryName = "";
                _SelectedAxis.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_2", "运动轴选择");
                _SelectedAxis.EditType = PropertyEditTypes.Bool;
                // Per-axis selection flags. Almost every button handler acts only on axes whose
                // slot here is true.
                _SelectedAxis.Value = new bool[_AxisNum];

                _StartVel.CategoryName = "";
                _StartVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_3", "起始速度(unit/s)");
                _StartVel.EditType = PropertyEditTypes.Double;
                _StartVel.Value = new double[_AxisNum];

                _TargetVel.CategoryName = "";
                _TargetVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_4", "最大速度(unit/s)");
                _TargetVel.EditType = PropertyEditTypes.Double;
                _TargetVel.Value = new double[_AxisNum];

                _StopVel.CategoryName = "";
                _StopVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_5", "终止速度(unit/s)");
                _StopVel.EditType = PropertyEditTypes.Double;
                _StopVel.Value = new double[_AxisNum];

                _AccTime.CategoryName = "";
                _AccTime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_6", "加速时间 (s)");
                _AccTime.EditType = PropertyEditTypes.Double;
                _AccTime.Value = new double[_AxisNum];

                _DecTime.CategoryName = "";
                _DecTime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_7", "减速时间 (s)");
                _DecTime.EditType = PropertyEditTypes.Double;
                _DecTime.Value = new double[_AxisNum];

                _STime.CategoryName = "";
                _STime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_8", "S 段时间 (s)");
                _STime.EditType = PropertyEditTypes.Double;
                _STime.Value = new double[_AxisNum];

                _TargetPos.CategoryName = "";
                _TargetPos.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_9", "目标位置(unit)");
                _TargetPos.EditType = PropertyEditTypes.Double;
                // Target of a fixed-length move. In relative mode it is a distance; in absolute
                // mode it is a coordinate.
                _TargetPos.Value = new double[_AxisNum];

                _MoveDir.CategoryName = "";
                _MoveDir.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_10", "运动方向");
                // The Direction edit type stores one bool per axis, which is passed to VMove as
                // the direction of a constant-speed move.
                _MoveDir.EditType = PropertyEditTypes.Direction;
                _MoveDir.Value = new bool[_AxisNum];

                _HomeDir.CategoryName = "";
                _HomeDir.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_11", "回零方向");
                _HomeDir.EditType = PropertyEditTypes.Direction;
                _HomeDir.Value = new bool[_AxisNum];

                _HomeMode.CategoryName = "";
                _HomeMode.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_12", "回零模式");
                _HomeMode.EditType = PropertyEditTypes.HomeMode;
                _HomeMode.Value = new HomeModes[_AxisNum];

                _HomeSpeedMode.CategoryName = "";
                _HomeSpeedMode.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_13", "回零速度模式");
                _HomeSpeedMode.EditType = PropertyEditTypes.HomeSpeedMode;
                _HomeSpeedMode.Value = new HomeSpeedModes[_AxisNum];

                _HomeModeInput.CategoryName = "";
                // Shown only for homing on an EtherCAT controller, where it replaces the HomeDir,
                // HomeMode and HomeSpeedMode rows.
                _HomeModeInput.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_14", "回零模式");
                _HomeModeInput.EditType = PropertyEditTypes.HomeModeEx;
                _HomeModeInput.Value = new int[_AxisNum];

                _HomeOffestPos.CategoryName = "";
                _HomeOffestPos.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_15", "零点偏移(unit)");
                _HomeOffestPos.EditType = PropertyEditTypes.Double;
                _HomeOffestPos.Value = new double[_AxisNum];

                // When set for an axis in fixed-length mode, Run hands that axis to
                // StartRepeatMove instead of issuing a single PMove.
                _MoveRepeat.CategoryName = "";
                _MoveRepeat.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_16", "往返运动");
                _MoveRepeat.EditType = PropertyEditTypes.Bool;
                _MoveRepeat.Value = new bool[_AxisNum];

            }

            public PropertyItem SelectedAxis
            {
                get { return _SelectedAxis; }
            }

            public PropertyItem StartVel
            {
                get { return _StartVel; }
            }

            public PropertyItem TargetVel
            {
                get { return _TargetVel; }
            }

            public PropertyItem StopVel
            {
                get { return _StopVel; }
            }

            public PropertyItem AccTime
            {
                get { return _AccTime; }
            }

            public PropertyItem DecTime
            {
                get { return _DecTime; }
            }

            public PropertyItem STime
            {
                get { return _STime; }
            }

            public PropertyItem TargetPos
            {
                get { return _TargetPos; }
            }

            public PropertyItem MoveDir
            {
                get { return _MoveDir; }
            }

            public PropertyItem HomeDir
            {
                get { return _HomeDir; }
            }

            public PropertyItem HomeMode
            {
                get { return _HomeMode; }
            }

            public PropertyItem HomeSpeedMode
            {
                get { return _HomeSpeedMode; }
            }

            public PropertyItem HomeModeInput
            {
                get { return _HomeModeInput; }
            }

            /// <summary>
            /// Public name HomeOffsetPos returns the field _HomeOffestPos; both refer to the same
            /// row.
            /// </summary>
            public PropertyItem HomeOffsetPos
            {
                get { return _HomeOffestPos; }
            }

            public PropertyItem MoveRepeat
            {
                get { return _MoveRepeat; }
            }
        }

        /// <summary>
        /// Stays null unless InitUi runs, which happens only when a controller was given. Handlers
        /// that cast its Values depend on that.
        /// </summary>
        private PropertyData _AxisProfiles = null;

        /// <summary>
        /// InitializeComponent must run first because InitUi fills designer-created controls. The
        /// config must be loaded before InitUi because InitUi copies saved values out of it. With
        /// no controller, the grid and combo boxes stay empty.
        /// </summary>
        public MotionTestSingleAxisForm(MotionControllerBase motion)
            : base(motion)
        {
            InitializeComponent();
            this._Config = SingleAxisConfig.Load();

            

            if (Motion != null)
            { 
                InitUi();
                // Called after InitUi because RefreshUI does nothing while _IsInitializing is set.
                RefreshUI();
            }
            
        }

        private void InitUi()
        {
            // Setting each SelectedIndex below raises SelectedIndexChanged. This flag keeps
            // RefreshUI from running for those events.
            this._IsInitializing = true;
            int axisNum = Motion.AxisFeature.AxisNum;
            // One column name per axis, taken from MotionContext.GetAxisName.
            string[] columns = new string[axisNum];
            for (int i = 0; i < columns.Length; i++)
            {
                columns[i] = MotionContext.GetAxisName(i);
            }
            // The panel receives the controller and the column names before EditObject is
            // assigned.
            motionControllerPropertySetPanel1.Motion = Motion;
            motionControllerPropertySetPanel1.ColumnNames = columns;

            this._AxisProfiles = new PropertyData(axisNum);
            // Restores saved values into the freshly zeroed arrays. For example, if Checked holds
            // 2 entries and axisNum is 4, axes 0 and 1 get their saved flags while axes 2 and 3
            // stay false. Saved entries beyond axisNum are ignored.
            for (int i = 0; i < axisNum; i++)
            {
                bool[] checkSel = (bool[])this._AxisProfiles.SelectedAxis.Value;
                if (i >= 0 && i < this._Config.Checked.Count)
                {
                    checkSel[i] = this._Config.Checked[i];
                }
                double[] endPos = (double[])this._AxisProfiles.TargetPos.Value;
                if (i >= 0 && i < this._Config.EndPos.Count)
                {
                    endPos[i] = this._Config.EndPos[i];
                }
                bool[] dir = (bool[])this._AxisProfiles.MoveDir.Value;
                if (i >= 0 && i < this._Config.Dir.Count)
                {
                    dir[i] = this._Config.Dir[i];
                }
                bool[] repeat = (bool[])this._AxisProfiles.MoveRepeat.Value;
                if (i >= 0 && i < this._Config.Repeat.Count)
                {
                    repeat[i] = this._Config.Repeat[i];
                }

            }


            // From here on the panel edits these same arrays, so the button handlers read whatever
            // the user typed.
            motionControllerPropertySetPanel1.EditObject = this._AxisProfiles;

            comboBox_MoveMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_19", "定长运动"));
            comboBox_MoveMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_20", "定速运动"));
            comboBox_MoveMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_21", "回零运动"));
            // Moving from no selection to index 0 raises comboBox_MoveMode_SelectedIndexChanged,
            // which reads controller profiles and sets row visibility. A saved index in the range
            // 0..2 then raises the event again if it differs.
            comboBox_MoveMode.SelectedIndex = 0;
            if (_Config.MoveMode >= 0 && _Config.MoveMode < comboBox_MoveMode.Items.Count)
            {
                comboBox_MoveMode.SelectedIndex = _Config.MoveMode;
            }

            comboBox_EtherCATRunMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_23", "CSP模式"));
            // Only one item exists, and the saved index is applied without a range check.
            comboBox_EtherCATRunMode.SelectedIndex = _Config.EtherCATRunMode;

            
            comboBox_PosSource.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_24", "指令位置"));
            comboBox_PosSource.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_25", "反馈位置"));
            // The position source is not restored from the config, so it always starts at index 0,
            // which maps to PositionSources.CmdPos.
            comboBox_PosSource.SelectedIndex = 0;
            comboBox_PosMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_26", "相对坐标"));
            comboBox_PosMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_27", "绝对坐标"));
            // Index 0 means relative and 1 means absolute, as mapped in
            // comboBox_PosMode_SelectedIndexChanged.
            comboBox_PosMode.SelectedIndex = 0;
            if (_Config.PosMode >= 0 && _Config.PosMode < comboBox_PosMode.Items.Count)
            {
                comboBox_PosMode.SelectedIndex = _Config.PosMode;
            }

            comboBox_StopMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_28", "减速停止"));
            comboBox_StopMode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_29", "立即停止"));
            // Index 0 gives a decelerating stop and 1 an immediate stop, as mapped in
            // comboBox_StopMode_SelectedIndexChanged.
            comboBox_StopMode.SelectedIndex = 0;
            if (_Config.StopMode >= 0 && _Config.StopMode < comboBox_StopMode.Items.Count)
            {
                comboBox_StopMode.SelectedIndex = _Config.StopMode;
            }

            // The trace checkbox is offered only when the controller reports the trace feature as
            // enabled.
            checkBox_Trace.Visible = this.Motion.TraceFeature.Enabled;
            numericUpDown_RepeatInterval.Value = (decimal)_Config.RepeatInterval;
            
            // Cleared before the feature-based Visible assignments below, because those do not
            // raise any handler that calls RefreshUI.
            this._IsInitializing = false;

            // The RTEX servo settings button is shown only on controllers with the RTEX feature;
            // the gear panel is shown only with the gear feature.
            button_servset.Visible = Motion.RTEXFeature.Enabled;

            this.panel8.Visible = Motion.GearFeature.Enabled;
        }

        /// <summary>
        /// Refreshes the grid from the controller. It overwrites start speed, speed, acceleration,
        /// deceleration and S-time for every axis. In homing mode (index 2) it also fills the home
        /// rows from GetHomeProfile; otherwise it fills StopVel from GetMoveProfile. Any unsaved
        /// grid edits to these rows are lost whenever the move mode changes or the tab loads.
        /// </summary>
        private void GetAxesProfile()
        {
            if (Motion != null && Motion.AxisFeature.AxisNum > 0)
            {
                int axisNum = Motion.AxisFeature.AxisNum;
                double[] startVel = (double[])this._AxisProfiles.StartVel.Value;
                double[] speed = (double[])this._AxisProfiles.TargetVel.Value;
                double[] endVel = (double[])this._AxisProfiles.StopVel.Value;
                double[] acc = (double[])this._AxisProfiles.AccTime.Value;
                double[] dec = (double[])this._AxisProfiles.DecTime.Value;
                double[] SCruveTime = (double[])this._AxisProfiles.STime.Value;

                bool[] moveDir = (bool[])this._AxisProfiles.MoveDir.Value;

                bool[] homeDir = (bool[])this._AxisProfiles.HomeDir.Value;
                HomeModes[] homeMode = (HomeModes[])this._AxisProfiles.HomeMode.Value;
                HomeSpeedModes[] homeSpeedMode = (HomeSpeedModes[])this._AxisProfiles.HomeSpeedMode.Value;
                int[] homeModeInput = (int[])this._AxisProfiles.HomeModeInput.Value;
                double[] homeOffsetPos = (double[])this._AxisProfiles.HomeOffsetPos.Value;

                for (int i = 0; i < axisNum; i++)
                {
                    // The mode is read from the combo box, not from _MoveType, because the
                    // move-mode handler calls this method before it updates _MoveType.
                    if (comboBox_MoveMode.SelectedIndex != 2)
                    {
                        MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
                        Motion.GetMoveProfile(i, profile);
                        startVel[i] = profile.StartSpeed;
                        speed[i] = profile.Speed;
                        endVel[i] = profile.EndSpeed;
                        acc[i] = profile.Acc;
                        dec[i] = profile.Dec;
                        SCruveTime[i] = profile.SCurve;

                    }
                    else
                    {
                        MotionControllerBase.AxisHomeProfile profile = new MotionControllerBase.AxisHomeProfile();
                        Motion.GetHomeProfile(i, profile);
                        homeMode[i] = profile.HomeMode;
                        homeSpeedMode[i] = profile.HomeSpeedMode;
                        homeModeInput[i] = profile.HomeModeInput;
                        homeOffsetPos[i] = profile.SetHomePos;
                        homeDir[i] = profile.HomeDir;
                        startVel[i] = profile.StartSpeed;
                        speed[i] = profile.Speed;
                        acc[i] = profile.Acc;
                        dec[i] = profile.Dec;
                        SCruveTime[i] = profile.SCurve;
                    }
                }
            }
        }

        
        /// <summary>
        /// Adjusts button states after a mode change. The axis error-clear button is enabled only
        /// on EtherCAT or RTEX controllers, matching the bus call BusClearAxisErrorCode that it
        /// issues. In every branch the position-mode combo and the zero-position button end up
        /// enabled.
        /// </summary>
        private void RefreshUI()
        {
            if (Motion == null)
                return;

            if (this._IsInitializing)
                return;

            button_axiserrcodeclear.Enabled = Motion.EtherCATFeature.Enabled || Motion.RTEXFeature.Enabled;
            if (Motion.EtherCATFeature.Enabled)
            {
                if (comboBox_MoveMode.SelectedIndex == 0)
                {
                    comboBox_PosMode.Enabled = true;
                    button_ZeroPos.Enabled = true;
                }
                else
                {
                    comboBox_PosMode.Enabled = true;
                    button_ZeroPos.Enabled = true;
                }
            }
            else
            {
                comboBox_PosMode.Enabled = true;
                button_ZeroPos.Enabled = true;
            }
        }

        /// <summary>
        /// Runs when the tab loads. It pulls profiles into the grid and widens the first grid
        /// column. It then chooses which IO inputs and axis properties the status panels show, and
        /// starts their polling against the controller. StatusTypes and AxisProperties are assigned
        /// before Start.
        /// </summary>
        protected override void OnTabLoad()
        {
            GetAxesProfile();
            this.motionControllerPropertySetPanel1.DataGridView.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            this.motionControllerPropertySetPanel1.DataGridView.Columns[0].Width = 120;

            this.motionControllerPropertySetPanel1.RefreshUI();
            this.motionAxisIOInPanel1.StatusTypes = MotionControllerAxisIOInStatusTypes.LimPEL | MotionControllerAxisIOInStatusTypes.LimNEL | MotionControllerAxisIOInStatusTypes.HOME
                | MotionControllerAxisIOInStatusTypes.SD | MotionControllerAxisIOInStatusTypes.ALARM;

            this.motionAxisStatePanel1.AxisProperties = MotionControllerAxisProperty.Position
                | MotionControllerAxisProperty.PrfVelocity
                | MotionControllerAxisProperty.Velocity
                | MotionControllerAxisProperty.EncVelocity
                | MotionControllerAxisProperty.AxisMotionStatus
                | MotionControllerAxisProperty.AxisErrorCode
                | MotionControllerAxisProperty.AxisState
                | MotionControllerAxisProperty.Torque
                ;
            this.motionAxisIOInPanel1.Start(Motion);
            this.motionAxisStatePanel1.Start(Motion);

            // The axis error code column appears only in homing mode, matching what the move-mode
            // handler does on each change.
            if (comboBox_MoveMode.SelectedIndex == 2)
            {
                motionAxisStatePanel1.SetPropertyVisible(MotionControllerAxisProperty.AxisErrorCode, true);
            }
            else
            {
                motionAxisStatePanel1.SetPropertyVisible(MotionControllerAxisProperty.AxisErrorCode, false);
            }
        }

        /// <summary>
        /// Status-panel polling pauses while another tab is current and resumes when this tab
        /// becomes current again.
        /// </summary>
        protected override void OnCurrentTabChanged()
        {
            if (this.IsCurrentTab)
            {
                this.motionAxisIOInPanel1.Resume();
                this.motionAxisStatePanel1.Resume();
            }
            else
            {
                this.motionAxisIOInPanel1.Pause();
                this.motionAxisStatePanel1.Pause();
            }
        }

        /// <summary>
        /// Rebuilds the per-axis config lists from the grid arrays, stores the combo indices and
        /// repeat interval, and saves the file. After that it stops both status panels. The panels
        /// are stopped even when no controller exists.
        /// </summary>
        protected override void OnTabClose()
        {
            if (Motion != null)
            {
                int axisNum = Motion.AxisFeature.AxisNum;
                // The lists are cleared first so they end up with one entry per current axis
                // rather than being appended to the old contents.
                this._Config.Checked.Clear();
                this._Config.EndPos.Clear();
                this._Config.Dir.Clear();
                this._Config.Repeat.Clear();
                for (int i = 0; i < axisNum; i++)
                {
                    bool[] ckeckSel = (bool[])this._AxisProfiles.SelectedAxis.Value;
                    if (i < ckeckSel.Length)
                    {
                        this._Config.Checked.Add(ckeckSel[i]);
                    }
                    double[] endPos = (double[])this._AxisProfiles.TargetPos.Value;
                    if (i < endPos.Length)
                    {
                        this._Config.EndPos.Add(endPos[i]);
                    }
                    bool[] dir = (bool[])this._AxisProfiles.MoveDir.Value;
                    if (i < dir.Length)
                    {
                        this._Config.Dir.Add(dir[i]);
                    }
                    bool[] repeat = (bool[])this._AxisProfiles.MoveRepeat.Value;
                    this._Config.Repeat.Add(repeat[i]);
                }
                // Stored as raw SelectedIndex values; InitUi range-checks most of them when they
                // are read back.
                this._Config.MoveMode = comboBox_MoveMode.SelectedIndex;
                this._Config.PosMode = comboBox_PosMode.SelectedIndex;
                this._Config.StopMode = comboBox_StopMode.SelectedIndex;
                this._Config.EtherCATRunMode = comboBox_EtherCATRunMode.SelectedIndex;
                this._Config.RepeatInterval = decimal.ToDouble(numericUpDown_RepeatInterval.Value);
                this._Config.Save();
            }

            this.motionAxisIOInPanel1.Stop();
            this.motionAxisStatePanel1.Stop();
        }

        private void MotionTestSingleAxisForm_Load(object sender, EventArgs e)
        {

        }

        private void MotionTestSingleAxisForm_FormClosed(object sender, FormClosedEventArgs e)
        {
        }

        /// <summary>
        /// Mirrors the move-mode combo. 0 runs PMove or the repeat loop, 1 runs VMove, and 2 runs
        /// homing (SetHomeProfile and HomeMove) in button_Run_Click.
        /// </summary>
        private int _MoveType = 0;
        /// <summary>
        /// Set from the position-source combo: index 0 gives CmdPos and index 1 gives FbkPos.
        /// </summary>
        private PositionSources _PosSource = PositionSources.CmdPos;
        /// <summary>
        /// Passed to PMove as the absolute-coordinate flag for single fixed-length moves.
        /// </summary>
        private bool _AbsCoord = false;
        /// <summary>
        /// Passed to Motion.Stop by the Stop button: true for a decelerating stop, false for an
        /// immediate stop.
        /// </summary>
        private bool _DecStop = true;
        private bool _SCurve = true;

        /// <summary>
        /// Kept so repeated clicks reuse one open settings window instead of opening several.
        /// </summary>
        private RTEXServSetForm _RTEXServSetForm = null;

        /// <summary>
        /// The order matters. RefreshUI runs first, then GetAxesProfile reloads controller values
        /// for the newly selected mode, then row visibility and labels change. The final RefreshUI
        /// on the panel makes the visibility changes appear.
        /// </summary>
        private void comboBox_MoveMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshUI();
            GetAxesProfile();
            ComboBox cmb = sender as ComboBox;
            // Homing mode: the stop speed, target position, repeat and direction rows are hidden,
            // because the home profile built in Run uses the home rows instead.
            if (cmb.SelectedIndex == 2)
            {
                _MoveType = 2;
                _AxisProfiles.StopVel.Visible = false;
                _AxisProfiles.TargetPos.Visible = false;
                _AxisProfiles.MoveRepeat.Visible = false;

                // The start and target speed rows are relabeled because homing reuses them as the
                // home profile's StartSpeed and Speed.
                _AxisProfiles.StartVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_17", "回零低速(unit/s)");
                _AxisProfiles.TargetVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_18", "回零高速(unit/s)");
                _AxisProfiles.MoveDir.Visible = false;
                // Without EtherCAT, homing is described by direction, mode and speed mode. With
                // EtherCAT, it is described by the HomeModeInput row and the zero offset.
                if (Motion == null || (!Motion.EtherCATFeature.Enabled))
                {
                    _AxisProfiles.HomeDir.Visible = true;

                    _AxisProfiles.HomeMode.Visible = true;

                    _AxisProfiles.HomeSpeedMode.Visible = true;
                    _AxisProfiles.HomeOffsetPos.Visible = false;
                }
                else
                {
                    _AxisProfiles.HomeDir.Visible = false;
                    _AxisProfiles.HomeMode.Visible = false;
                    _AxisProfiles.HomeSpeedMode.Visible = false;
                    _AxisProfiles.HomeModeInput.Visible = true;
                    _AxisProfiles.HomeOffsetPos.Visible = true;
                }
                // The EtherCAT run-mode panel and the repeat-interval panel do not apply to
                // homing, so both are hidden.
                panel14.Visible = false;
                panel3.Visible = false;

                motionAxisStatePanel1.SetPropertyVisible(MotionControllerAxisProperty.AxisErrorCode, true); 
            }
            else
            {
                // For an index other than 0 or 1, such as -1, _MoveType keeps its previous value.
                if (cmb.SelectedIndex == 0)
                {
                    _MoveType = 0;
                }
                else if (cmb.SelectedIndex == 1)
                {
                    _MoveType = 1;
                }
                _AxisProfiles.StopVel.Visible = true;
                // Fixed-length moves need a target, the repeat flag and the interval panel.
                // Constant-speed moves need only a direction.
                if (_MoveType == 0)
                {
                    _AxisProfiles.TargetPos.Visible = true;
                    _AxisProfiles.MoveDir.Visible = false;
                    _AxisProfiles.MoveRepeat.Visible = true;
                    panel3.Visible = true;
                }
                else if (_MoveType == 1)
                {
                    _AxisProfiles.TargetPos.Visible = false;
                    _AxisProfiles.MoveDir.Visible = true;
                    _AxisProfiles.MoveRepeat.Visible = false;
                    panel3.Visible = false;
                }
                // Restores the labels that homing mode replaced.
                _AxisProfiles.StartVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_3", "起始速度(unit/s)");
                _AxisProfiles.TargetVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSingleAxisForm_4", "最大速度(unit/s)");
                _AxisProfiles.HomeDir.Visible = false;
                _AxisProfiles.HomeMode.Visible = false;
                _AxisProfiles.HomeSpeedMode.Visible = false;
                _AxisProfiles.HomeModeInput.Visible = false;
                _AxisProfiles.HomeOffsetPos.Visible = false;
                // Dereferences Motion without a null check. This handler only fires after InitUi
                // has filled the combo, which happens only when a controller exists. The run-mode
                // panel is shown only for fixed-length moves on EtherCAT.
                if (Motion.EtherCATFeature.Enabled)
                {
                    if (comboBox_MoveMode.SelectedIndex == 0)
                    {
                        panel14.Visible = true;
                    }
                    else
                    {
                        panel14.Visible = false;
                    }
                }
                else
                {
                    panel14.Visible = false;
                }

                motionAxisStatePanel1.SetPropertyVisible(MotionControllerAxisProperty.AxisErrorCode, false); 
            }
            
            this.motionControllerPropertySetPanel1.RefreshUI();
        }

        /// <summary>
        /// Maps index 0 to command position and index 1 to feedback position; any other index
        /// leaves _PosSource unchanged.
        /// </summary>
        private void comboBox_PosSource_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox cmb = sender as ComboBox;
            if (cmb.SelectedIndex == 0)
            {
                _PosSource = PositionSources.CmdPos;
            }
            else if (cmb.SelectedIndex == 1)
            {
                _PosSource = PositionSources.FbkPos;
            }
        }

        /// <summary>
        /// Maps index 0 to relative and index 1 to absolute coordinates; any other index leaves
        /// _AbsCoord unchanged.
        /// </summary>
        private void comboBox_PosMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox cmb = sender as ComboBox;
            if (cmb.SelectedIndex == 0)
            {
                _AbsCoord = false;
            }
            else if (cmb.SelectedIndex == 1)
            {
                _AbsCoord = true;
            }
        }

        /// <summary>
        /// Maps index 0 to a decelerating stop and index 1 to an immediate stop; any other index
        /// leaves _DecStop unchanged.
        /// </summary>
        private void comboBox_StopMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox cmb = sender as ComboBox;
            if (cmb.SelectedIndex == 0)
            {
                _DecStop = true;
            }
            else if (cmb.SelectedIndex == 1)
            {
                _DecStop = false;
            }
        }

        private void comboBox_VelCurve_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox cmb = sender as ComboBox;
            if (cmb.SelectedIndex == 0)
            {
                _SCurve = true;
            }
            else if (cmb.SelectedIndex == 1)
            {
                _SCurve = false;
            }
        }

        /// <summary>
        /// Only refreshes button states; button_Run_Click always applies CSP regardless of the
        /// selection.
        /// </summary>
        private void comboBox_EtherCATRunMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshUI();
        }

        /// <summary>
        /// Starts curve recording, then configures and starts every selected axis according to
        /// _MoveType. A pool thread then waits for motion to end and stops the curves. Returns
        /// without action when there is no controller or no axes.
        /// </summary>
        private void button_Run_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            int axisNum = Motion.AxisFeature.AxisNum;
            if (axisNum <= 0)
                return;
            // Recording starts before any axis moves, so the first samples of the motion are
            // captured.
            StartCurve();

            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;

            // Homing. Each selected axis gets an AxisHomeProfile built from its grid column, and
            // SetHomeProfile runs before HomeMove so the move uses the new values.
            if (_MoveType == 2)
            {
                double[] startVel = (double[])this._AxisProfiles.StartVel.Value;
                double[] endVel = (double[])this._AxisProfiles.StopVel.Value;
                double[] acc = (double[])this._AxisProfiles.AccTime.Value;
                double[] dec = (double[])this._AxisProfiles.DecTime.Value;
                double[] SCruveTime = (double[])this._AxisProfiles.STime.Value;
                
                double[] speed = (double[])this._AxisProfiles.TargetVel.Value;

                HomeModes[] homeMode = (HomeModes[])this._AxisProfiles.HomeMode.Value;
                HomeSpeedModes[] homeSpeedMode = (HomeSpeedModes[])this._AxisProfiles.HomeSpeedMode.Value;

                bool[] homeDir = (bool[])this._AxisProfiles.HomeDir.Value;

                int[] homeModeInput = (int[])this._AxisProfiles.HomeModeInput.Value;
                double[] homeOffsetPos = (double[])this._AxisProfiles.HomeOffsetPos.Value;

                for (int i = 0; i < axisNum; i++)
                {
                    if (!selectedAxes[i])
                        continue;
                    MotionControllerBase.AxisHomeProfile profile = new MotionControllerBase.AxisHomeProfile();
                    profile.StartSpeed = startVel[i];
                    // StopVel is copied even though its row is hidden in homing mode; it still
                    // holds the last value read or typed.
                    profile.EndSpeed = endVel[i];
                    profile.Acc = acc[i];
                    profile.Dec = dec[i];
                    profile.SCurve = SCruveTime[i];
                    profile.Speed = speed[i];
                    profile.HomeMode = homeMode[i];
                    profile.HomeSpeedMode = homeSpeedMode[i];
                    profile.HomeDir = homeDir[i];
                    profile.HomeModeInput = homeModeInput[i];
                    profile.SetHomePos = homeOffsetPos[i];
                    Motion.SetHomeProfile(i, profile);

                    Motion.HomeMove(i);
                }
            }
            else
            {
                double[] startVel = (double[])this._AxisProfiles.StartVel.Value;
                double[] endVel = (double[])this._AxisProfiles.StopVel.Value;
                double[] acc = (double[])this._AxisProfiles.AccTime.Value;
                double[] dec = (double[])this._AxisProfiles.DecTime.Value;
                double[] SCruveTime = (double[])this._AxisProfiles.STime.Value;
                double[] speed = (double[])this._AxisProfiles.TargetVel.Value;

                double[] endPos = (double[])this._AxisProfiles.TargetPos.Value;
                bool[] dir = (bool[])this._AxisProfiles.MoveDir.Value;

                bool[] moveRepeat = (bool[])this._AxisProfiles.MoveRepeat.Value;

                for (int i = 0; i < axisNum; i++)
                {
                    if (!selectedAxes[i])
                        continue;
                    MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
                    profile.StartSpeed = startVel[i];
                    profile.EndSpeed = endVel[i];
                    profile.Acc = acc[i];
                    profile.Dec = dec[i];
                    profile.SCurve = SCruveTime[i];
                    profile.Speed = speed[i];
                    // On EtherCAT, each axis is switched to CSP run mode before its profile is
                    // written and the move starts.
                    if (Motion.EtherCATFeature.Enabled)
                    {
                        EtherCATAxisRunModes mode = EtherCATAxisRunModes.CSP;
                        Motion.EtherCATSetAxisRunMode(i, mode);
                    }
                    Motion.SetMoveProfile(i, profile);

                    // Fixed-length mode. An axis flagged for repeat is registered with the repeat
                    // thread, which issues the first leg itself. Other axes get one PMove to the
                    // grid target, relative or absolute according to _AbsCoord.
                    if (_MoveType == 0)
                    {
                        double pos = endPos[i];
                        if (moveRepeat[i])
                        {
                            StartRepeatMove(i);
                        }
                        else
                        {
                            Motion.PMove(i, pos, _AbsCoord);
                        }
                    }
                    else if (_MoveType == 1)
                    {
                        // Constant-speed move: runs in the grid direction until a stop or
                        // speed-change command.
                        Motion.VMove(i, dir[i]);
                    }
                }
            }


            // Waits off the UI thread for the selected axes to become idle, polling every 100 ms.
            // StopCurve must run on the UI thread, so it is marshaled through Invoke. Any
            // exception from Invoke, such as after the form has closed, is swallowed.
            ThreadPool.QueueUserWorkItem(delegate(object obj)
            {
                bool isMoving;
                while (true)
                {
                    // isMoving is reset every pass and set true before each selected axis is read.
                    // The inner loop breaks on the first selected axis still moving. With no axis
                    // selected it stays false, so the poll ends.
                    isMoving = false;
                    for (int i = 0; i < axisNum; i++)
                    {
                        if (!selectedAxes[i])
                            continue;
                        isMoving = true;
                        Motion.IsMoving(i, ref isMoving);
                        if (isMoving)
                            break;
                    }
                    if (!isMoving)
                        break;
                    Thread.Sleep(100);
                }

                // Recording continues for one more second after motion ends, so the settling tail
                // is captured.
                Thread.Sleep(1000);
                try
                {
                    this.Invoke((MethodInvoker)delegate
                    {
                        this.StopCurve();
                    });
                }
                catch (Exception)
                {
                }
            });
        }

        /// <summary>
        /// Acts on every axis, not only the selected ones. It cancels each repeat, stops each axis
        /// immediately, and then issues the controller-wide EmgStop.
        /// </summary>
        private void button_EmgStop_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            int axisNum = Motion.AxisFeature.AxisNum;
            if (axisNum <= 0)
                return;

            for (int i = 0; i < axisNum; i++)
            {
                // The repeat is cancelled before the stop so the repeat thread does not issue
                // another leg to this axis.
                StopRepeatMove(i);
                Motion.Stop(i, false);
            }
            Motion.EmgStop();
        }

        /// <summary>
        /// Stops only the selected axes, using the stop mode chosen in the combo, and cancels their
        /// repeats. The loop runs over the selection array, which InitUi sized to the axis count.
        /// </summary>
        private void button_Stop_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;
            for (int i = 0; i < selectedAxes.Length; i++)
            {
                if (!selectedAxes[i])
                    continue;
                // The repeat thread also calls Stop(axis, true) when it removes a cancelled item
                // on its next pass.
                Motion.Stop(i, _DecStop);
                StopRepeatMove(i);
            }
        }

        /// <summary>
        /// Sends each selected axis its current grid target position through UpdateTargetPosition,
        /// without restarting its profile.
        /// </summary>
        private void button_ChangePos_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            int axisNum = Motion.AxisFeature.AxisNum;
            if (axisNum <= 0)
                return;

            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;
            double[] endPos = (double[])this._AxisProfiles.TargetPos.Value;
            for (int i = 0; i < axisNum; i++)
            {
                if (!selectedAxes[i])
                    continue;
                Motion.UpdateTargetPosition(i, endPos[i]);
            }
        }

        /// <summary>
        /// Sends each selected axis its grid TargetVel as the new speed and its AccTime as the
        /// acceleration value.
        /// </summary>
        private void button_ChangeSpeed_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            int axisNum = Motion.AxisFeature.AxisNum;
            if (axisNum <= 0)
                return;

            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;
            double[] acc = (double[])this._AxisProfiles.AccTime.Value;
            double[] speed = (double[])this._AxisProfiles.TargetVel.Value;

            for (int i = 0; i < axisNum; i++)
            {
                if (!selectedAxes[i])
                    continue;
                Motion.ChangeMoveSpeed(i, speed[i], acc[i]);
            }
        }

        /// <summary>
        /// Zeroes the position of each selected axis. An axis for which AxisIsServe returns true
        /// also has its encoder position set to 0; otherwise only SetPosition is called.
        /// </summary>
        private void button_ZeroPos_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;
            for (int i = 0; i < selectedAxes.Length; i++)
            {
                if (!selectedAxes[i])
                    continue;
                if (Motion.AxisIsServe(i))
                {
                    Motion.SetPosition(i, 0);
                    Motion.SetEncoderPosition(i, 0);
                }
                else
                {
                    Motion.SetPosition(i, 0);
                }
            }
        }

        /// <summary>
        /// Raises the SEVON output for each selected axis.
        /// </summary>
        private void button_sevon_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;
            for (int i = 0; i < selectedAxes.Length; i++)
            {
                if (!selectedAxes[i])
                    continue;
                Motion.WriteAxisIOOut(i, MotionControllerAxisIOOutStatusTypes.SEVON, true);
            }
        }

        /// <summary>
        /// Cancels any repeat, stops the axis immediately, and only then clears SEVON, so an axis
        /// is never released while still commanded to move.
        /// </summary>
        private void button_sevoff_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;
            for (int i = 0; i < selectedAxes.Length; i++)
            {
                if (!selectedAxes[i])
                    continue;
                StopRepeatMove(i);
                Motion.Stop(i, false);
                Motion.WriteAxisIOOut(i, MotionControllerAxisIOOutStatusTypes.SEVON, false);
            }
        }

        /// <summary>
        /// On EtherCAT or RTEX controllers, SEVON is written once with axis index 255. On other
        /// controllers every axis from 0 to AxisNum-1 is written, regardless of selection.
        /// </summary>
        private void button_sevon_all_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            if (Motion.EtherCATFeature.Enabled || Motion.RTEXFeature.Enabled)
            {
                Motion.WriteAxisIOOut(255, MotionControllerAxisIOOutStatusTypes.SEVON, true);
            }
            else
            {
                for (int i = 0; i < Motion.AxisFeature.AxisNum; i++)
                {
                    Motion.WriteAxisIOOut(i, MotionControllerAxisIOOutStatusTypes.SEVON, true);
                }
            }
        }

        /// <summary>
        /// Same split as the servo-on-all button, but clears SEVON.
        /// </summary>
        private void button_sevoff_all_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            if (Motion.EtherCATFeature.Enabled || Motion.RTEXFeature.Enabled)
            {
                Motion.WriteAxisIOOut(255, MotionControllerAxisIOOutStatusTypes.SEVON, false);
            }
            else
            {
                for (int i = 0; i < Motion.AxisFeature.AxisNum; i++)
                {
                    Motion.WriteAxisIOOut(i, MotionControllerAxisIOOutStatusTypes.SEVON, false);
                }
            }
        }
        /// <summary>
        /// Opens the speed curve window while checked and closes it when unchecked. The position,
        /// path and trace checkboxes below follow the same pattern with their own windows.
        /// </summary>
        private void checkBox_SpeedTime_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox checkBox = sender as CheckBox;
            if (checkBox.Checked)
            {
                ShowCurveSpeedForm();
            }
            else
            {
                CloseCurveSpeedForm();
            }
        }

        private void checkBox_PosTime_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox checkBox = sender as CheckBox;
            if (checkBox.Checked)
            {
                ShowCurvePositionForm();
            }
            else
            {
                CloseCurvePositionForm();
            }
        }

        private void checkBox_PlanXY_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox checkBox = sender as CheckBox;
            if (checkBox.Checked)
            {
                ShowCurvePathForm();
            }
            else
            {
                CloseCurvePathForm();
            }
        }

        private void checkBox_Trace_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox checkBox = sender as CheckBox;
            if (checkBox.Checked)
            {
                ShowTraceFileForm();
            }
            else
            {
                CloseTraceFileForm();
            }
        }

        /// <summary>
        /// Calls BusClearAxisErrorCode for each selected axis. RefreshUI enables this button only
        /// on EtherCAT or RTEX controllers.
        /// </summary>
        private void button_axiserrcodeclear_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;
            for (int i = 0; i < selectedAxes.Length; i++)
            {
                if (!selectedAxes[i])
                    continue;
                Motion.BusClearAxisErrorCode(i);
            }
        }

        /// <summary>
        /// A new settings form is created only when none exists or the last one was disposed. Owner
        /// is reassigned before each Show so the form stays tied to this tab.
        /// </summary>
        private void button_servset_Click(object sender, EventArgs e)
        {
            if (_RTEXServSetForm == null || _RTEXServSetForm.IsDisposed)
            {
                _RTEXServSetForm = new RTEXServSetForm(Motion);
            }
            _RTEXServSetForm.Owner = this;
            _RTEXServSetForm.Show();
        }

        /// <summary>
        /// Holds repeat items in an untyped CollectionBase with a typed indexer. GetItemByAxis
        /// searches linearly and returns the first item for the axis, or null. StartRepeatMove
        /// reuses an existing item, so each axis has at most one.
        /// </summary>
        private class MoveRepeatCollection : System.Collections.CollectionBase
        {
            public MoveRepeatItem this[int index]
            {
                get
                {
                    return InnerList[index] as MoveRepeatItem;
                }
            }

            public void Add(MoveRepeatItem item)
            {
                InnerList.Add(item);
            }
            public void Remove(MoveRepeatItem item)
            {
                InnerList.Remove(item);
            }
            public MoveRepeatItem GetItemByAxis(int axis)
            {
                for (int i = 0; i < Count; i++)
                {
                    MoveRepeatItem item = this[i];
                    if (item.AxisIndex == axis)
                    {
                        return item;
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// Per-axis state for the repeat loop. StartPos is where the axis stood when the repeat
        /// began, and EndPos is the grid target. IsBack selects the next leg, IsRun is cleared to
        /// request a stop, IsMoving is the last polled state, StopTime is when the axis was last
        /// seen moving or stopping, and PStart is described in StartRepeatMove.
        /// </summary>
        private class MoveRepeatItem
        {
            public int AxisIndex
            {
                get { return _AxisIndex; }
                set { _AxisIndex = value; }
            }

            public double StartPos
            {
                get { return _StartPos; }
                set { _StartPos = value; }
            }

            public double EndPos
            {
                get { return _EndPos; }
                set { _EndPos = value; }
            }

            public bool IsAbs
            {
                get { return _IsAbs; }
                set { _IsAbs = value; }
            }

            public bool Dir
            {
                get { return _Dir; }
                set { _Dir = value; }
            }

            public bool IsRun
            {
                get { return _IsRun; }
                set { _IsRun = value; }
            }

            public bool IsBack
            {
                get { return _IsBack; }
                set { _IsBack = value; }
            }
            public bool IsMoving
            {
                get { return _IsMoving; }
                set { _IsMoving = value; }
            }
            public DateTime StopTime
            {
                get { return _StopTime; }
                set { _StopTime = value; }
            }
            public bool PStart
            {
                get { return _PStart; }
                set { _PStart = value; }
            }

            private int _AxisIndex = 0;
            private double _StartPos = 0;
            private double _EndPos = 0;
            private bool _IsAbs = false;
            private bool _Dir = false;
            private bool _IsRun = false;
            private bool _IsBack = false;
            private bool _IsMoving = false;
            /// <summary>
            /// A new item starts with its creation time. Before the first leg, the interval is
            /// counted from that moment.
            /// </summary>
            private DateTime _StopTime = DateTime.Now;
            private bool _PStart = false;
        }

        /// <summary>
        /// Shared by the UI thread, which adds items and clears IsRun, and the repeat thread, which
        /// reads and removes items.
        /// </summary>
        private MoveRepeatCollection _MoveRepeats = new MoveRepeatCollection();
        /// <summary>
        /// One thread serves every axis in _MoveRepeats. It exits when the collection empties and
        /// is recreated on the next start.
        /// </summary>
        private Thread _RepeatMoveThread = null;
        private bool _RepeatMoveThreadIsRun = false;
        /// <summary>
        /// Read by the repeat thread on every pass and refreshed from the numeric box on each
        /// StartRepeatMove call.
        /// </summary>
        private double _RepeatInterval = 0;

        /// <summary>
        /// Registers or refreshes the repeat item for an axis. It snapshots the axis's current
        /// position, grid target and coordinate mode, resets the item so the next leg goes forward,
        /// and starts the shared thread if it is not alive.
        /// </summary>
        private void StartRepeatMove(int axis)
        {
            // Read before the connection check, so the interval is updated even when the method
            // returns early.
            _RepeatInterval = decimal.ToDouble(numericUpDown_RepeatInterval.Value);
            if (Motion == null || (!Motion.IsConnected))
                return;

            MoveRepeatItem item = _MoveRepeats.GetItemByAxis(axis);
            if (item == null)
            {
                item = new MoveRepeatItem();
                item.AxisIndex = axis;
                _MoveRepeats.Add(item);
            }

            double[] endPos = (double[])this._AxisProfiles.TargetPos.Value;
            bool[] dir = (bool[])this._AxisProfiles.MoveDir.Value;

            double pos = 0;
            // If the position cannot be read, the method returns. A just-created item then keeps
            // IsRun false, and a running thread stops and removes it on its next pass.
            MotionControllerResult res = Motion.GetPosition(axis, ref pos);
            if (res != MotionControllerResult.Success)
                return;

            item.StartPos = pos;
            item.EndPos = endPos[axis];
            item.Dir = dir[axis];
            // Combo index 0 means relative coordinates; any other index means absolute.
            item.IsAbs = comboBox_PosMode.SelectedIndex == 0 ? false : true;
            item.IsBack = false;
            // IsMoving and StopTime are not reset. A reused item that has been idle longer than
            // the interval gets its first leg immediately.
            item.IsRun = true;

            // PStart marks that the last PMove issued by the loop for this axis was accepted. The
            // next pass that finds the axis idle then treats the move as finished and flips the
            // leg direction.
            item.PStart = false;
            // A thread is started only when none is alive; otherwise the running thread picks up
            // the new or refreshed item on its next pass.
            if (_RepeatMoveThread == null || (!_RepeatMoveThread.IsAlive))
            {
                _RepeatMoveThread = new Thread(delegate()
                {
                    while (true)
                    {
                        // The loop ends without stopping any axis when the form is disposed or the
                        // controller disconnects.
                        if (this.IsDisposed ||
                            Motion == null || (!Motion.IsConnected))
                        {
                            return;
                        }

                        bool m_bIsMoving = false;
                        
                        for(int i=0;i<_MoveRepeats.Count;i++)
                        {
                            MoveRepeatItem it = _MoveRepeats[i];
                            // A cancelled item gets a decelerating stop and is removed. i is
                            // decremented so the item shifted into this slot is not skipped. For
                            // example, in [A, B], removing A at i = 0 sets i to -1, and the loop
                            // increment brings it back to 0, which is now B.
                            if (!it.IsRun)
                            {
                                Motion.Stop(it.AxisIndex, true);
                                _MoveRepeats.RemoveAt(i);
                                i--;
                                continue;
                            }
                            // m_bIsMoving is shared by all items in the pass and is overwritten
                            // for each one here.
                            Motion.IsMoving(it.AxisIndex, ref m_bIsMoving);

                            if (m_bIsMoving)
                            {
                                // While the axis moves, StopTime keeps advancing, so the idle wait
                                // is measured from the last poll that saw motion.
                                it.StopTime = DateTime.Now;
                            }

                            // On a transition from moving to idle, the leg counts as finished:
                            // IsBack flips and PStart is cleared, so the check below does not flip
                            // it a second time. On a transition from idle to moving, only IsMoving
                            // is updated.
                            if (m_bIsMoving != it.IsMoving)
                            {
                                if (!m_bIsMoving)
                                {
                                    it.StopTime = DateTime.Now;
                                    it.IsBack = !it.IsBack;
                                    it.PStart = false;
                                }
                                it.IsMoving = m_bIsMoving;
                            }
                            // This also catches a leg so short that it started and finished
                            // between two polls, so no moving state was ever seen. PStart alone
                            // then stands for the finished leg.
                            if (!m_bIsMoving)
                            {
                                if (it.PStart)
                                {
                                    it.StopTime = DateTime.Now;
                                    it.IsBack = !it.IsBack;
                                }
                                it.PStart = false;
                            }
                            // Once the axis has been idle for at least the interval, the next leg
                            // is issued. For example, with an interval of 0.5 and polling every 10
                            // ms, the next leg starts roughly 0.5 s after the axis is first seen
                            // idle.
                            if(!m_bIsMoving)
                            {
                                TimeSpan ts = DateTime.Now - it.StopTime;
                                if (ts.TotalSeconds >= _RepeatInterval)
                                {
                                    double curPos = 0;
                                    Motion.GetPosition(it.AxisIndex, ref curPos);
                                    // Relative mode: EndPos is a distance, sent forward as +EndPos
                                    // and back as -EndPos. For example, EndPos 10 from position 0
                                    // gives 0→10→0→10. An EndPos of 0 ends the repeat, and the
                                    // next pass stops and removes the item.
                                    if (!it.IsAbs)
                                    {
                                        if (it.EndPos == 0)
                                        {
                                            it.IsRun = false;
                                        }
                                        else
                                        {
                                            if (!it.IsBack)
                                            {
                                                // res is the local variable of StartRepeatMove
                                                // captured by this delegate; it holds only the
                                                // result of this pass's PMove.
                                                res = Motion.PMove(it.AxisIndex, it.EndPos, false);
                                            }
                                            else
                                            {
                                                res = Motion.PMove(it.AxisIndex, -it.EndPos, false);
                                            }
                                            // Only an accepted move sets PStart, so a rejected leg
                                            // is retried after the next interval without flipping
                                            // direction.
                                            if (res == MotionControllerResult.Success)
                                            {
                                                it.PStart = true;
                                            }
                                            else
                                            {
                                                it.PStart = false;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Absolute mode: the axis shuttles between its starting
                                        // position and EndPos. For example, StartPos 5 and EndPos
                                        // 20 give 5→20→5. Equal endpoints end the repeat.
                                        if (it.StartPos == it.EndPos)
                                        {
                                            it.IsRun = false;
                                        }
                                        else
                                        {
                                            if (!it.IsBack)
                                            {
                                                res = Motion.PMove(it.AxisIndex, it.EndPos, true);
                                            }
                                            else
                                            {
                                                res = Motion.PMove(it.AxisIndex, it.StartPos, true);
                                            }
                                            if (res == MotionControllerResult.Success)
                                            {
                                                it.PStart = true;
                                            }
                                            else
                                            {
                                                it.PStart = false;
                                            }
                                        }
                                    }
                                    
                                }
                            }
                        }
                        
                        // The thread exits once no items remain; the next StartRepeatMove creates
                        // a new one.
                        if (_MoveRepeats.Count <= 0)
                        {
                            return;
                        }
                        // The loop polls every 10 ms, which bounds how soon a leg ends or the
                        // interval is detected.
                        Thread.Sleep(10);
                    }
                });
                // As a background thread it does not keep the process alive after the main window
                // closes.
                _RepeatMoveThread.IsBackground = true;
                _RepeatMoveThread.Start();
            }



        }

        /// <summary>
        /// Only marks the item. The repeat thread issues the stop and removes the item on its next
        /// pass. An axis with no item is ignored.
        /// </summary>
        private void StopRepeatMove(int axis)
        {
            MoveRepeatItem item = _MoveRepeats.GetItemByAxis(axis);
            if (item != null)
            {
                item.IsRun = false;
            }
        }

        /// <summary>
        /// Set while the random test loop runs. It blocks a second start, and button2 clears it to
        /// end the loop at the next check of its while condition.
        /// </summary>
        private bool _TestRun = false;
        /// <summary>
        /// Randomized test on axes 0 to 2. It sets and reads back the equivalents, writes grid move
        /// profiles to the selected axes, and then a pool thread repeatedly makes absolute moves to
        /// randomized targets, waiting for each group of axes to finish.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            if (_TestRun)
                return;
            // The as-cast yields null if the client is of another type, and the SetEquiv calls
            // below need an LTDMC client.
            MotionClientLTDMC client = Motion == null ? null : Motion.Client as MotionClientLTDMC;
            // Returns before setting _TestRun, so a controller without this client leaves the flag
            // clear.
            if (client == null)
                return;
            _TestRun = true;
            // Equivalents for axes 0 to 2 are set to 1.0 and read back; only z_eqv is used later,
            // in the safe-parameter value.
            client.SetEquiv(0, 1.0);
            client.SetEquiv(1, 1.0);
            client.SetEquiv(2, 1.0);
            double x_eqv = 0;
            double y_eqv = 0;
            double z_eqv = 0;
            client.GetEquiv(0, ref x_eqv);
            client.GetEquiv(1, ref y_eqv);
            client.GetEquiv(2, ref z_eqv);

            int axisNum = Motion.AxisFeature.AxisNum;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;

            double[] startVel = (double[])this._AxisProfiles.StartVel.Value;
            double[] endVel = (double[])this._AxisProfiles.StopVel.Value;
            double[] acc = (double[])this._AxisProfiles.AccTime.Value;
            double[] dec = (double[])this._AxisProfiles.DecTime.Value;
            double[] SCruveTime = (double[])this._AxisProfiles.STime.Value;
            double[] speed = (double[])this._AxisProfiles.TargetVel.Value;

            double[] endPos = (double[])this._AxisProfiles.TargetPos.Value;
            bool[] dir = (bool[])this._AxisProfiles.MoveDir.Value;

            for (int i = 0; i < axisNum; i++)
            {
                if (!selectedAxes[i])
                    continue;
                MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
                profile.StartSpeed = startVel[i];
                profile.EndSpeed = endVel[i];
                profile.Acc = acc[i];
                profile.Dec = dec[i];
                profile.SCurve = SCruveTime[i];
                profile.Speed = speed[i];

                Motion.SetMoveProfile(i, profile);
            }


            // The random ranges and the checkbox state are read on the UI thread before queuing,
            // so the worker never touches controls.
            double xrand = decimal.ToDouble(numericUpDown1.Value);
            double yrand = decimal.ToDouble(numericUpDown2.Value);
            double zrand = decimal.ToDouble(numericUpDown3.Value);

            bool isSafePos = checkBox1.Checked;

            ThreadPool.QueueUserWorkItem(delegate(object obj)
                {
                    // The worker uses a local copy of the controller.
                    MotionControllerBase motion = Motion;
                    MotionControllerResult res = MotionControllerResult.Fail;

                    // Every target is multiplied by this factor before PMove. For example,
                    // x_target 15.195 is sent as 15195.
                    double checkEquiv = 1000;
                    double x_target = 0;
                    double y_target = 0;
                    double z_target = 0;
                    Random rand = new Random();
                    // When the checkbox was set, safe parameters 0 and 1 are written as (0, 0) and
                    // read back before the loop begins.
                    if (isSafePos)
                    {
                        client.SetSafeParam(0, 0, 0);
                        ushort type = 0;
                        int value = 0;
                        client.GetSafeParam(0, ref type, ref value);
                    }

                    if (isSafePos)
                    {
                        client.SetSafeParam(1, 0, 0);
                        ushort type = 0;
                        int value = 0;
                        client.GetSafeParam(1, ref type, ref value);
                    }

                    // The loop repeats until _TestRun is cleared or a PMove returns Fail.
                    // Returning on Fail leaves _TestRun set, so button1 does nothing until button2
                    // is pressed.
                    while (_TestRun)
                    {
                        // The target is the base value plus NextDouble times the range from the
                        // UI. For example, xrand 2 and NextDouble 0.25 give 14.695, sent as 14695.
                        x_target = 14.195 + (rand.NextDouble() * xrand);
                        res = motion.PMove(0, x_target * checkEquiv, true);
                        if (res == MotionControllerResult.Fail)
                        {
                            return;
                        }

                        y_target = 75.237 + (rand.NextDouble() * yrand);
                        res = motion.PMove(1, y_target * checkEquiv, true);
                        if (res == MotionControllerResult.Fail)
                        {
                            return;
                        }

                        bool xIsMoving = false;
                        bool yIsMoving = false;
                        // Spins with no sleep until both axis 0 and axis 1 report idle; axis 2
                        // moves only afterward.
                        while (true)
                        {
                            motion.IsMoving(0, ref xIsMoving);
                            motion.IsMoving(1, ref yIsMoving);
                            if (xIsMoving || yIsMoving)
                            {
                            }
                            else
                            {
                                break;
                            }
                        }

                        z_target = 32.191 + (rand.NextDouble() * zrand);
                        res = motion.PMove(2, z_target * checkEquiv, true);
                        if (res == MotionControllerResult.Fail)
                        {
                            return;
                        }

                        bool zIsMoving = false;
                        while (true)
                        {
                            motion.IsMoving(2, ref zIsMoving);
                            if (zIsMoving)
                            {
                            }
                            else
                            {
                                break;
                            }
                        }

                        if (isSafePos)
                        {
                            // Safe parameter 2 is written with type 1 and the value (z_target + 2)
                            // × z_eqv × 1000, truncated to int. For example, z_target 32.5 and
                            // z_eqv 1.0 give 34500.
                            client.SetSafeParam(2, 1, (int)((z_target + 2) * z_eqv * checkEquiv));
                            ushort type = 0;
                            int value = 0;
                            client.GetSafeParam(2, ref type, ref value);
                        }

                        // Each axis then moves to its target plus a further NextDouble offset in
                        // [0, 1), and all three are awaited together.
                        res = motion.PMove(0, (x_target + rand.NextDouble()) * checkEquiv, true);
                        if (res == MotionControllerResult.Fail)
                        {
                            return;
                        }

                        res = motion.PMove(1, (y_target + rand.NextDouble()) * checkEquiv, true);
                        if (res == MotionControllerResult.Fail)
                        {
                            return;
                        }

                        res = motion.PMove(2, (z_target + rand.NextDouble()) * checkEquiv, true);
                        if (res == MotionControllerResult.Fail)
                        {
                            return;
                        }

                        xIsMoving = false;
                        yIsMoving = false;
                        zIsMoving = false;
                        while (true)
                        {
                            motion.IsMoving(0, ref xIsMoving);
                            motion.IsMoving(1, ref yIsMoving);
                            motion.IsMoving(2, ref zIsMoving);
                            if (xIsMoving || yIsMoving || zIsMoving)
                            {
                            }
                            else
                            {
                                break;
                            }
                        }

                        if (isSafePos)
                        {
                            // After the combined move, safe parameter 2 is returned to (0, 0)
                            // before the next iteration.
                            client.SetSafeParam(2, 0, 0);
                            ushort type = 0;
                            int value = 0;
                            client.GetSafeParam(2, ref type, ref value);
                        }
                    }
                });

        }

        /// <summary>
        /// Only clears the flag. The worker finishes its current iteration, including its wait
        /// loops, before it exits.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            _TestRun = false;
        }

        /// <summary>
        /// The dialog receives the SelectedAxis array itself, not a copy. Only a grid refresh
        /// follows OK, so any change reaches the buttons through that shared array.
        /// </summary>
        private void toolStripMenuItem_selectaxis_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            int axisNum = Motion.AxisFeature.AxisNum;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;

            MotionTestSelectAxisForm form = new MotionTestSelectAxisForm();
            form.AxisSelected = selectedAxes;
            DialogResult ret = form.ShowDialog();
            if (ret == DialogResult.OK)
            {
                motionControllerPropertySetPanel1.RefreshUI();
            }
        }

        /// <summary>
        /// Opens a dialog for editing many axes at once. It is seeded from the first selected axis,
        /// and on OK its values are written to every selected axis for the current move mode.
        /// Nothing changes on cancel.
        /// </summary>
        private void toolStripMenuItem_mutiset_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            int axisNum = Motion.AxisFeature.AxisNum;
            bool[] selectedAxes = (bool[])this._AxisProfiles.SelectedAxis.Value;

            // The move-mode index is passed in, and form.Mode selects which mode-specific fields
            // are exchanged.
            MotionTestSingleAxisMutiSetForm form = new MotionTestSingleAxisMutiSetForm(Motion, comboBox_MoveMode.SelectedIndex);
            form.AxisSelected = selectedAxes;

            for (int i = 0; i < axisNum; i++)
            {
                if (selectedAxes[i])
                {
                    form.StartSpeed = (double)_AxisProfiles.StartVel.GetValue(i);
                    form.Speed = (double)_AxisProfiles.TargetVel.GetValue(i);
                    form.EndSpeed = (double)_AxisProfiles.StopVel.GetValue(i);
                    form.SCurve = (double)_AxisProfiles.STime.GetValue(i);
                    form.Acc = (double)_AxisProfiles.AccTime.GetValue(i);
                    form.Dec = (double)_AxisProfiles.DecTime.GetValue(i);

                    if (form.Mode == 0)
                    {
                        form.Pos = (double)_AxisProfiles.TargetPos.GetValue(i);
                        form.Repeat = (bool)_AxisProfiles.MoveRepeat.GetValue(i);
                    }
                    else if (form.Mode == 1)
                    {
                        form.Dir = (bool)_AxisProfiles.MoveDir.GetValue(i);
                    }
                    else if (form.Mode == 2)
                    {
                        form.Dir = (bool)_AxisProfiles.HomeDir.GetValue(i);
                        
                        form.HomeSpeedMode = (HomeSpeedModes)_AxisProfiles.HomeSpeedMode.GetValue(i);
                        form.HomeMode = (HomeModes)_AxisProfiles.HomeMode.GetValue(i);
                        form.HomeModeInput = (int)_AxisProfiles.HomeModeInput.GetValue(i);
                    }
                    // Only the first selected axis seeds the dialog. For example, with axes 1 and
                    // 3 selected, axis 1's values are shown.
                    break;
                }
            }

            DialogResult ret = form.ShowDialog();
            if (ret == DialogResult.OK)
            {
                for (int i = 0; i < axisNum; i++)
                {
                    if (selectedAxes[i])
                    {
                        _AxisProfiles.StartVel.SetValue(i, form.StartSpeed);
                        _AxisProfiles.TargetVel.SetValue(i, form.Speed);
                        _AxisProfiles.StopVel.SetValue(i, form.EndSpeed);
                        _AxisProfiles.STime.SetValue(i, form.SCurve);
                        _AxisProfiles.AccTime.SetValue(i, form.Acc);
                        _AxisProfiles.DecTime.SetValue(i, form.Dec);

                        if (form.Mode == 0)
                        {
                            _AxisProfiles.TargetPos.SetValue(i, form.Pos);
                            _AxisProfiles.MoveRepeat.SetValue(i, form.Repeat);
                        }
                        else if (form.Mode == 1)
                        {
                            _AxisProfiles.MoveDir.SetValue(i, form.Dir);
                        }
                        else if (form.Mode == 2)
                        {
                            // In homing mode the dialog's Dir is written to HomeDir rather than
                            // MoveDir.
                            _AxisProfiles.HomeDir.SetValue(i, form.Dir);

                            _AxisProfiles.HomeSpeedMode.SetValue(i, form.HomeSpeedMode);
                            _AxisProfiles.HomeMode.SetValue(i, form.HomeMode);
                            _AxisProfiles.HomeModeInput.SetValue(i, form.HomeModeInput);
                        }
                    }
                }

                motionControllerPropertySetPanel1.RefreshUI();
            }
        }

        /// <summary>
        /// Opens the gear editor modally; nothing here reads its result.
        /// </summary>
        private void button_gear_set_Click(object sender, EventArgs e)
        {
            MotionTestGearEditForm form = new MotionTestGearEditForm(Motion);
            form.ShowDialog();
        }

        /// <summary>
        /// Runs on the designer-enabled timer. On EtherCAT controllers it reads every axis state
        /// machine in one call, and any axis reported as HomeDone has its repeat cancelled. If the
        /// read fails, the tick is skipped.
        /// </summary>
        private void worktimer_Tick(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            MotionControllerBase motion = this.Motion;

            MotionControllerResult res = MotionControllerResult.Fail;
            if (motion.EtherCATFeature.Enabled)
            {
                int axisNum = motion.AxisFeature.AxisNum;
                MotionControllerAxisStateMachines[] stateMachines = new MotionControllerAxisStateMachines[axisNum];
                res = motion.EtherCATGetAxisStateMachine(stateMachines);
                if (res == MotionControllerResult.Success)
                {
                    for (int i = 0; i < axisNum; i++)
                    {
                        if (stateMachines[i] == MotionControllerAxisStateMachines.HomeDone)
                        {
                            StopRepeatMove(i);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Starts tracing, but only when a controller with at least one axis exists; button4 stops
        /// tracing unconditionally.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            if (Motion == null)
                return;
            int axisNum = Motion.AxisFeature.AxisNum;
            if (axisNum <= 0)
                return;
            StartTrace();
        }

        private void button4_Click(object sender, EventArgs e)
        {
            StopTrace();
        }

    }
}
