/*
 * Runs a motion-test tab that moves latch-capable axes at constant velocity, configures each latch
 * unit, and shows latched values in a grid that a background thread keeps up to date. The
 * constructor loads the saved axis selections and directions. InitUi builds two editable property
 * grids over per-axis and per-latch arrays. OnTabLoad fills those arrays from the controller,
 * builds the value table and starts the refresh thread, and the buttons read the same arrays back
 * to push latch settings, start or stop motion, zero positions or clear latch flags. OnTabClose
 * saves the selections and blocks until the refresh thread has ended.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using DY.Core.Configs;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 高速锁存测试窗体
    /// </summary>
    public class MotionTestHighLatchForm : MotionTestTabFormBase
    {
        #region 定义

        private System.Windows.Forms.Button button_Find;

        private System.Windows.Forms.Panel panel1;

        private DataGridView dataGridView_LatchValue;

        private MotionControllerPropertySetPanel motionControllerPropertySetPanel1;

        private Panel panel2;

        private Button button_Config;

        private Button button_Reset;

        private Button button_Stop;

        private Button button_Run;

        private MotionControllerPropertySetPanel motionControllerPropertySetPanel2;

        private Panel panel3;

        private MotionAxisStatePanel motionAxisStatePanel1;

        private Button button_ZeroPos;

        /// <summary>
        /// Holds the per-axis motion settings as PropertyItem objects whose Value is an array with
        /// one slot per latch-capable axis. Other methods cast Value back to bool[] or double[], so
        /// the array types created here must keep matching those casts.
        /// </summary>
        protected class PropertyData
        {
            #region 属性定义

            private int _AxisNum = 0;

            private PropertyItem _SelectedAxis = new PropertyItem();

            private PropertyItem _StartVel = new PropertyItem();

            private PropertyItem _TargetVel = new PropertyItem();

            private PropertyItem _StopVel = new PropertyItem();

            private PropertyItem _AccTime = new PropertyItem();

            private PropertyItem _DecTime = new PropertyItem();

            private PropertyItem _STime = new PropertyItem();

            private PropertyItem _MoveDir = new PropertyItem();

            #endregion

            #region 构造与解构

            /// <summary>
            /// Every array gets axisNum zeroed slots, so velocities and times start at 0.0 and
            /// selection and direction start at false until GetAxesProfile or the saved config
            /// fills them. An axisNum of zero gives empty arrays.
            /// </summary>
            public PropertyData(int axisNum)
            {
                _AxisNum = axisNum;

                _SelectedAxis.CategoryName = "";
                _SelectedAxis.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_2", "轴选择");
                _SelectedAxis.EditType = PropertyEditTypes.Bool;
                _SelectedAxis.Value = new bool[_AxisNum];

                _StartVel.CategoryName = "";
                _StartVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_3", "起始速度");
                _StartVel.EditType = PropertyEditTypes.Double;
                _StartVel.Value = new double[_AxisNum];

                _TargetVel.CategoryName = "";
                _TargetVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_4", "最大速度");
                _TargetVel.EditType = PropertyEditTypes.Double;
                _TargetVel.Value = new double[_AxisNum];

                _StopVel.CategoryName = "";
                _StopVel.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_5", "终止速度");
                _StopVel.EditType = PropertyEditTypes.Double;
                _StopVel.Value = new double[_AxisNum];

                _AccTime.CategoryName = "";
                _AccTime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_6", "加速时间 (s)");
                _AccTime.EditType = PropertyEditTypes.Double;
                _AccTime.Value = new double[_AxisNum];

                _DecTime.CategoryName = "";
                _DecTime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_7", "减速时间 (s)");
                _DecTime.EditType = PropertyEditTypes.Double;
                _DecTime.Value = new double[_AxisNum];

                _STime.CategoryName = "";
                _STime.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_8", "S 段时间 (s)");
                _STime.EditType = PropertyEditTypes.Double;
                _STime.Value = new double[_AxisNum];

                _MoveDir.CategoryName = "";
                _MoveDir.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_9", "运动方向");
                // The Direction edit type still stores plain bools, and button_Run passes each one
                // straight to VMove as the move direction.
                _MoveDir.EditType = PropertyEditTypes.Direction;
                _MoveDir.Value = new bool[_AxisNum];
            }

            #endregion

            #region 接口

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

            public PropertyItem MoveDir
            {
                get { return _MoveDir; }
            }

            #endregion
        }

        /// <summary>
        /// Holds the settings of each latch unit, with one array slot per unit counted by
        /// LTCFeature.LTCNum. Config and RefreshLatchState index these arrays by the latch number
        /// that LatchGetLTC reports for an axis, not by the axis number.
        /// </summary>
        protected class LatchData
        {
            #region 定义

            private int _LatchNum = 0;

            private PropertyItem _LatchMode = new PropertyItem();

            private PropertyItem _LatchSource = new PropertyItem();

            private PropertyItem _LatchLogic = new PropertyItem();

            private PropertyItem _LatchOutEnable = new PropertyItem();

            private PropertyItem _LatchOutNo = new PropertyItem();

            #endregion

            #region 构造与解构

            public LatchData(int ltcNum)
            {
                _LatchNum = ltcNum;

                _LatchMode.CategoryName = "";
                _LatchMode.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_10", "锁存方式");
                _LatchMode.EditType = PropertyEditTypes.LatchMode;
                _LatchMode.Value = new LatchModes[_LatchNum];

                _LatchSource.CategoryName = "";
                _LatchSource.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_11", "锁存位置源");
                _LatchSource.EditType = PropertyEditTypes.PosSrc;
                _LatchSource.Value = new PositionSources[_LatchNum];

                _LatchLogic.CategoryName = "";
                _LatchLogic.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_12", "锁存触发方式");
                _LatchLogic.EditType = PropertyEditTypes.LatchLogic;
                _LatchLogic.Value = new bool[_LatchNum];

                _LatchOutEnable.CategoryName = "";
                _LatchOutEnable.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_13", "反向输出使能");
                _LatchOutEnable.EditType = PropertyEditTypes.Bool;
                // InitUi hides this item and LatchOutNo when the controller does not report
                // LTCOutModeEnabled, and GetLatchProfile and Config then skip the output calls.
                _LatchOutEnable.Value = new bool[_LatchNum];

                _LatchOutNo.CategoryName = "";
                _LatchOutNo.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_14", "DO 端口号");
                _LatchOutNo.EditType = PropertyEditTypes.Int;
                _LatchOutNo.Value = new int[_LatchNum];
            }

            #endregion

            #region 接口

            public PropertyItem LatchMode
            {
                get { return _LatchMode; }
            }

            public PropertyItem LatchSource
            {
                get { return _LatchSource; }
            }

            public PropertyItem LatchLogic
            {
                get { return _LatchLogic; }
            }

            public PropertyItem LatchOutEnable
            {
                get { return _LatchOutEnable; }
            }

            public PropertyItem LatchOutNo
            {
                get { return _LatchOutNo; }
            }

            #endregion
        }

        /// <summary>
        /// Persists only the axis selection and move direction flags, stored in the order of the
        /// latch-capable axes as OnTabClose writes them. Velocities, times and latch settings are
        /// not kept here; OnTabLoad reads them again from the controller.
        /// </summary>
        [Serializable]
        public class HighLatchConfig : ConfigBase
        {
            #region 定义

            private List<bool> _Checked = new List<bool>();

            private List<bool> _MoveDir = new List<bool>();

            #endregion

            #region 接口

            public List<bool> Checked
            {
                get { return _Checked; }
            }

            public List<bool> MoveDir
            {
                get { return _MoveDir; }
            }

            #endregion

            #region 实现

            public override bool Save()
            {
                return base.Save(MotionContext.GetSetPath("highlatch.config"));
            }

            /// <summary>
            /// The as-cast turns a missing file or an object of another type into null, and a fresh
            /// empty config replaces it, so callers never get null. Empty lists then leave every
            /// axis unselected with direction false.
            /// </summary>
            public static HighLatchConfig Load()
            {
                HighLatchConfig config = ConfigBase.Load(MotionContext.GetSetPath("highlatch.config")) as HighLatchConfig;
                if (config == null)
                {
                    config = new HighLatchConfig();
                }
                return config;
            }

            #endregion
        }

        #endregion

        #region 字段

        private System.ComponentModel.IContainer components = null;

        private HighLatchConfig _Config = null;

        /// <summary>
        /// Created in InitUi only when a controller is present; the later methods read it behind
        /// their Motion null checks.
        /// </summary>
        private PropertyData _AxisProfiles = null;

        private LatchData _LatchProfiles = null;

        /// <summary>
        /// Shared by the UI and the refresh thread. The thread adds rows and writes cells only
        /// through Invoke, so all changes happen on the UI thread. InitLatchValueTable rebuilds its
        /// columns and Reset clears its rows.
        /// </summary>
        private DataTable _LatchValueTable = new DataTable();

        /// <summary>
        /// Created as a background thread so it cannot keep the process alive after the window
        /// closes.
        /// </summary>
        private Thread _AutoRefreshThread = null;

        /// <summary>
        /// true为自动刷新
        /// </summary>
        private bool _IsAutoRefresh = false;

        /// <summary>
        /// 结束自动刷新
        /// </summary>
        private bool _IsAutoRefreshEnd = true;

        /// <summary>
        /// true为自动刷新暂停
        /// </summary>
        private bool _IsAutoRefreshPause = false;

        #endregion

        #region 构造

        /// <summary>
        /// Without a controller, InitUi is skipped and both profile objects stay null. The Motion
        /// checks in the other methods keep them from being used.
        /// </summary>
        public MotionTestHighLatchForm(MotionControllerBase motion)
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

        #region Private

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Places the axis state panel, latch value grid and axis property panel in panel1, and the
        /// latch property panel and the button bar panel3 in panel2. It also wires each button's
        /// Click and the form's Load and FormClosed events to the handlers below.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestHighLatchForm));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this.button_Find = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.motionAxisStatePanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel();
            this.dataGridView_LatchValue = new System.Windows.Forms.DataGridView();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.motionControllerPropertySetPanel2 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.button_ZeroPos = new System.Windows.Forms.Button();
            this.button_Config = new System.Windows.Forms.Button();
            this.button_Stop = new System.Windows.Forms.Button();
            this.button_Reset = new System.Windows.Forms.Button();
            this.button_Run = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_LatchValue)).BeginInit();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // button_Find
            // 
            resources.ApplyResources(this.button_Find, "button_Find");
            this.button_Find.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Find.Name = "button_Find";
            this.button_Find.UseVisualStyleBackColor = true;
            this.button_Find.Click += new System.EventHandler(this.button_Find_Click);
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.motionAxisStatePanel1);
            this.panel1.Controls.Add(this.dataGridView_LatchValue);
            this.panel1.Controls.Add(this.motionControllerPropertySetPanel1);
            this.panel1.Name = "panel1";
            // 
            // motionAxisStatePanel1
            // 
            resources.ApplyResources(this.motionAxisStatePanel1, "motionAxisStatePanel1");
            this.motionAxisStatePanel1.AxisProperties = Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.None;
            this.motionAxisStatePanel1.Name = "motionAxisStatePanel1";
            // 
            // dataGridView_LatchValue
            // 
            resources.ApplyResources(this.dataGridView_LatchValue, "dataGridView_LatchValue");
            this.dataGridView_LatchValue.AllowUserToAddRows = false;
            this.dataGridView_LatchValue.AllowUserToDeleteRows = false;
            this.dataGridView_LatchValue.AllowUserToResizeColumns = false;
            this.dataGridView_LatchValue.AllowUserToResizeRows = false;
            this.dataGridView_LatchValue.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView_LatchValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView_LatchValue.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridView_LatchValue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridView_LatchValue.DefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridView_LatchValue.MultiSelect = false;
            this.dataGridView_LatchValue.Name = "dataGridView_LatchValue";
            this.dataGridView_LatchValue.ReadOnly = true;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView_LatchValue.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dataGridView_LatchValue.RowHeadersVisible = false;
            this.dataGridView_LatchValue.RowTemplate.Height = 23;
            // 
            // motionControllerPropertySetPanel1
            // 
            resources.ApplyResources(this.motionControllerPropertySetPanel1, "motionControllerPropertySetPanel1");
            this.motionControllerPropertySetPanel1.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel1.ColumnNames = null;
            this.motionControllerPropertySetPanel1.EditObject = null;
            this.motionControllerPropertySetPanel1.Motion = null;
            this.motionControllerPropertySetPanel1.Name = "motionControllerPropertySetPanel1";
            // 
            // motionControllerPropertySetPanel2
            // 
            resources.ApplyResources(this.motionControllerPropertySetPanel2, "motionControllerPropertySetPanel2");
            this.motionControllerPropertySetPanel2.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel2.ColumnNames = null;
            this.motionControllerPropertySetPanel2.EditObject = null;
            this.motionControllerPropertySetPanel2.Motion = null;
            this.motionControllerPropertySetPanel2.Name = "motionControllerPropertySetPanel2";
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.motionControllerPropertySetPanel2);
            this.panel2.Controls.Add(this.panel3);
            this.panel2.Name = "panel2";
            // 
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Controls.Add(this.button_ZeroPos);
            this.panel3.Controls.Add(this.button_Config);
            this.panel3.Controls.Add(this.button_Stop);
            this.panel3.Controls.Add(this.button_Reset);
            this.panel3.Controls.Add(this.button_Run);
            this.panel3.Controls.Add(this.button_Find);
            this.panel3.Name = "panel3";
            // 
            // button_ZeroPos
            // 
            resources.ApplyResources(this.button_ZeroPos, "button_ZeroPos");
            this.button_ZeroPos.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_ZeroPos.Name = "button_ZeroPos";
            this.button_ZeroPos.UseVisualStyleBackColor = true;
            this.button_ZeroPos.Click += new System.EventHandler(this.button_ZeroPos_Click);
            // 
            // button_Config
            // 
            resources.ApplyResources(this.button_Config, "button_Config");
            this.button_Config.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Config.Name = "button_Config";
            this.button_Config.UseVisualStyleBackColor = true;
            this.button_Config.Click += new System.EventHandler(this.button_Config_Click);
            // 
            // button_Stop
            // 
            resources.ApplyResources(this.button_Stop, "button_Stop");
            this.button_Stop.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Stop.Name = "button_Stop";
            this.button_Stop.UseVisualStyleBackColor = true;
            this.button_Stop.Click += new System.EventHandler(this.button_Stop_Click);
            // 
            // button_Reset
            // 
            resources.ApplyResources(this.button_Reset, "button_Reset");
            this.button_Reset.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Reset.Name = "button_Reset";
            this.button_Reset.UseVisualStyleBackColor = true;
            this.button_Reset.Click += new System.EventHandler(this.button_Reset_Click);
            // 
            // button_Run
            // 
            resources.ApplyResources(this.button_Run, "button_Run");
            this.button_Run.Cursor = System.Windows.Forms.Cursors.Hand;
            this.button_Run.Name = "button_Run";
            this.button_Run.UseVisualStyleBackColor = true;
            this.button_Run.Click += new System.EventHandler(this.button_Run_Click);
            // 
            // MotionTestHighLatchForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "MotionTestHighLatchForm";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MotionTestHighLatchForm_FormClosed);
            this.Load += new System.EventHandler(this.MotionTestHighLatchForm_Load);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_LatchValue)).EndInit();
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// The first pass counts the axes for which AxisHasLTC is true, and that count sizes the
        /// column names and every per-axis array. For example, eight axes with latch hardware on
        /// axes 0, 1, 4 and 5 give four columns. The latch grid then gets one column per latch
        /// unit.
        /// </summary>
        private void InitUi()
        {
            int axisNum = Motion.AxisFeature.AxisNum;
            int latchAxisNum = 0;
            for (int i = 0; i < Motion.AxisFeature.AxisNum; i++)
            {
                if (!Motion.AxisHasLTC(i))
                {
                    continue;
                }
                latchAxisNum++;
            }
            // From here on axisNum is the number of latch-capable axes, not the controller's axis
            // count.
            axisNum = latchAxisNum;
            string[] axisNames = new string[axisNum];
            for (int i = 0; i < axisNum; i++)
            {
                if (!Motion.AxisHasLTC(i))
                {
                    continue;
                }
                axisNames[i] = MotionContext.GetAxisName(i);
            }
            _AxisProfiles = new PropertyData(axisNum);
            for (int i = 0; i < axisNum; i++)
            {
                bool[] axisFlags = (bool[])_AxisProfiles.SelectedAxis.Value;
                // The bounds check lets a config saved with fewer entries, or none, load without
                // error. Slots beyond the saved count keep false, and extra saved entries are
                // ignored.
                if (i >= 0 && i < _Config.Checked.Count)
                {
                    axisFlags[i] = _Config.Checked[i];
                }
                // The variable is reused for the direction array. The copy follows the same
                // position-by-position order that OnTabClose uses when saving.
                axisFlags = (bool[])_AxisProfiles.MoveDir.Value;
                if (i >= 0 && i < _Config.MoveDir.Count)
                {
                    axisFlags[i] = _Config.MoveDir[i];
                }
            }
            motionControllerPropertySetPanel1.Motion = Motion;
            motionControllerPropertySetPanel1.ColumnNames = axisNames;
            motionControllerPropertySetPanel1.EditObject = _AxisProfiles;
            int ltcNum = Motion.LTCFeature.LTCNum;
            string[] ltcNames = new string[ltcNum];
            for (int i = 0; i < ltcNum; i++)
            {
                // Gives the latch columns the labels LTC0, LTC1 and so on, in latch-number order.
                ltcNames[i] = $"LTC{i}";
            }
            _LatchProfiles = new LatchData(ltcNum);
            for (int i = 0; i < ltcNum; i++)
            {
                // Every pass writes the same controller-wide value, so the two output rows are
                // either shown for all latch units or hidden for all.
                _LatchProfiles.LatchOutEnable.Visible = Motion.LTCFeature.LTCOutModeEnabled;
                _LatchProfiles.LatchOutNo.Visible = Motion.LTCFeature.LTCOutModeEnabled;
            }
            motionControllerPropertySetPanel2.Motion = Motion;
            motionControllerPropertySetPanel2.ColumnNames = ltcNames;
            motionControllerPropertySetPanel2.EditObject = _LatchProfiles;
        }

        /// <summary>
        /// The profile arrays must be filled before RefreshUI so the grids show controller values
        /// rather than zeros. The value table must be built before RunAutoRefresh, because the
        /// refresh thread writes into its columns by name.
        /// </summary>
        protected override void OnTabLoad()
        {
            GetAxesProfile();
            motionControllerPropertySetPanel1.DataGridView.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            motionControllerPropertySetPanel1.DataGridView.Columns[0].Width = 100;
            motionControllerPropertySetPanel1.RefreshUI();
            GetLatchProfile();
            motionControllerPropertySetPanel2.DataGridView.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            motionControllerPropertySetPanel2.DataGridView.Columns[0].Width = 100;
            motionControllerPropertySetPanel2.RefreshUI();
            motionAxisStatePanel1.AxisProperties = (MotionControllerAxisProperty.Pos | MotionControllerAxisProperty.Vel | MotionControllerAxisProperty.MoveState | MotionControllerAxisProperty.ErrCode);
            motionAxisStatePanel1.Start(Motion);
            InitLatchValueTable();
            RunAutoRefresh();
        }

        /// <summary>
        /// Pauses both the axis state panel and the latch refresh loop while another tab is shown,
        /// and resumes them when this tab becomes current again. The refresh thread keeps running
        /// and only sleeps.
        /// </summary>
        protected override void OnCurrentTabChanged()
        {
            if (IsCurrentTab)
            {
                motionAxisStatePanel1.Resume();
                Resume();
            }
            else
            {
                motionAxisStatePanel1.Pause();
                Pause();
            }
        }

        /// <summary>
        /// Rebuilds the saved lists from the current grid values in latch-axis order before saving,
        /// then stops the state panel and waits for the refresh thread to finish.
        /// </summary>
        protected override void OnTabClose()
        {
            if (Motion != null)
            {
                _Config.Checked.Clear();
                _Config.MoveDir.Clear();
                int axisNum = Motion.AxisFeature.AxisNum;
                int n = 0;
                for (int i = 0; i < axisNum; i++)
                {
                    if (!Motion.AxisHasLTC(i))
                    {
                        continue;
                    }
                    bool[] axisFlags = (bool[])_AxisProfiles.SelectedAxis.Value;
                    // n counts only latch-capable axes, so it matches the compact array slot. For
                    // example, latch axes 0 and 3 are saved as list entries 0 and 1.
                    _Config.Checked.Add(axisFlags[n]);
                    axisFlags = (bool[])_AxisProfiles.MoveDir.Value;
                    _Config.MoveDir.Add(axisFlags[n]);
                    n++;
                }
                _Config.Save();
            }
            motionAxisStatePanel1.Stop();
            Stop();
        }

        /// <summary>
        /// Reads the current move profile of each latch-capable axis into the next compact slot.
        /// For example, if only axes 2 and 5 have latch hardware, they fill slots 0 and 1. This
        /// overwrites anything typed into the grid earlier.
        /// </summary>
        private void GetAxesProfile()
        {
            if (Motion != null && Motion.AxisFeature.AxisNum > 0)
            {
                int axisNum = Motion.AxisFeature.AxisNum;
                double[] startVel = (double[])_AxisProfiles.StartVel.Value;
                double[] targetVel = (double[])_AxisProfiles.TargetVel.Value;
                double[] stopVel = (double[])_AxisProfiles.StopVel.Value;
                double[] accTime = (double[])_AxisProfiles.AccTime.Value;
                double[] decTime = (double[])_AxisProfiles.DecTime.Value;
                double[] sTime = (double[])_AxisProfiles.STime.Value;
                int n = 0;
                for (int i = 0; i < axisNum; i++)
                {
                    if (!Motion.AxisHasLTC(i))
                    {
                        continue;
                    }
                    MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
                    Motion.GetMoveProfile(i, profile);
                    startVel[n] = profile.StartSpeed;
                    targetVel[n] = profile.Speed;
                    stopVel[n] = profile.EndSpeed;
                    accTime[n] = profile.Acc;
                    decTime[n] = profile.Dec;
                    sTime[n] = profile.SCurve;
                    n++;
                }
            }
        }

        /// <summary>
        /// Reads the settings of each latch unit i from axis i * 4. For example, unit 2 reads from
        /// axis 8. Output enable and port are read only when the controller supports output mode;
        /// otherwise they keep their zero defaults.
        /// </summary>
        private void GetLatchProfile()
        {
            if (Motion != null && Motion.LTCFeature.LTCNum > 0)
            {
                int ltcNum = Motion.LTCFeature.LTCNum;
                LatchModes[] latchModes = (LatchModes[])_LatchProfiles.LatchMode.Value;
                PositionSources[] latchSources = (PositionSources[])_LatchProfiles.LatchSource.Value;
                bool[] latchLogics = (bool[])_LatchProfiles.LatchLogic.Value;
                bool[] latchOutEnables = (bool[])_LatchProfiles.LatchOutEnable.Value;
                int[] latchOutNos = (int[])_LatchProfiles.LatchOutNo.Value;
                for (int i = 0; i < ltcNum; i++)
                {
                    int firstAxis = i * 4;
                    Motion.LatchGetMode(firstAxis, ref latchModes[i], ref latchSources[i]);
                    Motion.LatchGetLTCMode(firstAxis, ref latchLogics[i]);
                    if (Motion.LTCFeature.LTCOutModeEnabled)
                    {
                        Motion.LatchGetOutMode(firstAxis, ref latchOutEnables[i], ref latchOutNos[i]);
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the value table and grid columns from scratch. The first column is a frozen row
        /// number, followed by one text column for each latch-capable axis. AutoGenerateColumns is
        /// off, so only these columns appear even though the table is bound.
        /// </summary>
        private void InitLatchValueTable()
        {
            DataTable dataTable = _LatchValueTable;
            dataTable.Columns.Clear();
            DataGridView dataGridView = dataGridView_LatchValue;
            dataGridView.AutoGenerateColumns = false;
            dataGridView.Columns.Clear();
            DataColumn dataColumn = new DataColumn("Id", typeof(string));
            dataTable.Columns.Add(dataColumn);
            dataTable.Columns[0].AutoIncrement = true;
            dataTable.Columns[0].AutoIncrementSeed = 1L;
            dataTable.Columns[0].AutoIncrementStep = 1L;
            DataGridViewColumn dataGridViewColumn = new DataGridViewTextBoxColumn();
            dataGridViewColumn.HeaderText = "";
            dataGridViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dataGridViewColumn.DataPropertyName = dataColumn.ColumnName;
            dataGridViewColumn.SortMode = DataGridViewColumnSortMode.NotSortable;
            dataGridViewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dataGridViewColumn.Width = 100;
            dataGridViewColumn.Frozen = true;
            dataGridViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dataGridViewColumn.DefaultCellStyle.BackColor = Color.LightGray;
            dataGridView.Columns.Add(dataGridViewColumn);
            if (Motion != null && Motion.AxisFeature.AxisNum > 0)
            {
                int axisNum = Motion.AxisFeature.AxisNum;
                for (int i = 0; i < axisNum; i++)
                {
                    if (!Motion.AxisHasLTC(i))
                    {
                        continue;
                    }
                    // The column name uses the raw axis index, for example Axis4_Text, and must
                    // stay identical to the key RefreshLatchState writes to.
                    DataColumn column = new DataColumn($"Axis{i}_Text", typeof(string));
                    dataTable.Columns.Add(column);
                    DataGridViewColumn axisGridColumn = new DataGridViewTextBoxColumn();
                    axisGridColumn.HeaderText = MotionContext.GetAxisName(i);
                    axisGridColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    axisGridColumn.DataPropertyName = column.ColumnName;
                    axisGridColumn.SortMode = DataGridViewColumnSortMode.NotSortable;
                    axisGridColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    axisGridColumn.FillWeight = 100f;
                    axisGridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                    axisGridColumn.DefaultCellStyle.BackColor = Color.LightGray;
                    dataGridView.Columns.Add(axisGridColumn);
                }
                // The grid is bound to the table only when the controller has axes; otherwise it
                // keeps just the row-number column.
                dataGridView.DataSource = dataTable;
            }
        }

        /// <summary>
        /// Starts at most one refresh thread. The flag is set before the thread starts, so a second
        /// call returns early until the loop has ended and cleared the flag. The thread waits 100
        /// ms, then runs RefreshLatchState until it exits, and finally resets both flags.
        /// </summary>
        private void RunAutoRefresh()
        {
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0)
            {
                return;
            }
            if (_IsAutoRefresh)
            {
                return;
            }
            _IsAutoRefresh = true;
            _IsAutoRefreshEnd = false;
            _AutoRefreshThread = new Thread(delegate ()
            {
                Thread.Sleep(100);
                RefreshLatchState();
                // Resetting both flags ends the wait in StopAutoRefresh and allows a later
                // RunAutoRefresh to start a new thread.
                _IsAutoRefresh = false;
                _IsAutoRefreshEnd = true;
            });
            _AutoRefreshThread.IsBackground = true;
            _AutoRefreshThread.Start();
        }

        /// <summary>
        /// Clears the run flag and blocks until the thread reports that it has ended. DoEvents
        /// keeps the message loop pumping while waiting, because the thread's Invoke calls need the
        /// UI thread. A Sleep alone would leave an Invoke waiting, and the loop could never reach
        /// its exit check.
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
        /// Polls every latch-capable axis about every 100 ms and updates the grid only when an
        /// axis's latch count changes. When the count grows, it adds rows and then rewrites all of
        /// that axis's values. It pauses for 100 ms while the manager is frozen, and for 1 s while
        /// the controller is disconnected or the tab is paused.
        /// </summary>
        private void RefreshLatchState()
        {
            int axisNum = Motion.AxisFeature.AxisNum;
            DataTable dt = _LatchValueTable;
            // Holds the last seen latch count for each raw axis index. It starts at zero, so an
            // axis that still reports zero latches causes no grid work.
            int[] ltcNums = new int[axisNum];
            while (true)
            {
                if (IsDisposed || !_IsAutoRefresh)
                {
                    break;
                }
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
                // The modes are read again on every pass, so a mode change made in the latch grid
                // affects the next update.
                LatchModes[] latchModes = (LatchModes[])_LatchProfiles.LatchMode.Value;
                for (int i = 0; i < axisNum; i++)
                {
                    MethodInvoker addRows = null;
                    if (!Motion.AxisHasLTC(i))
                    {
                        continue;
                    }
                    int flag = 0;
                    int latchNum = 0;
                    Motion.LatchGetFlag(i, ref flag);
                    Motion.LatchGetNum(i, ref latchNum);
                    int ltcNo = -1;
                    Motion.LatchGetLTC(i, ref ltcNo);
                    // This row count is taken before any rows are added and is captured by the
                    // addRows delegate. Because Invoke runs synchronously, the value the delegate
                    // uses is the current one.
                    int rowNum = dt.Rows.Count;
                    if (latchNum != ltcNums[i])
                    {
                        ltcNums[i] = latchNum;
                        // Rows are shared by all axes, so the table only grows to the largest
                        // count seen. For example, with 3 rows and a new count of 5, two rows are
                        // added with Id values "4" and "5". This loop never removes rows.
                        if (ltcNums[i] > rowNum)
                        {
                            try
                            {
                                if (addRows == null)
                                {
                                    addRows = delegate
                                    {
                                        for (int j = 0; j < ltcNums[i] - rowNum; j++)
                                        {
                                            DataRow dataRow = dt.NewRow();
                                            dt.Rows.Add(dataRow);
                                            dt.Rows[rowNum + j]["Id"] = (rowNum + j + 1).ToString();
                                        }
                                    };
                                }
                                // Invoke blocks until the delegate has run on the UI thread. Any
                                // exception, such as one caused by the form closing during the
                                // call, is swallowed, and the loop then stops at its IsDisposed
                                // check.
                                Invoke(addRows);
                            }
                            catch (Exception)
                            {
                            }
                        }
                        for (int k = 0; k < ltcNums[i]; k++)
                        {
                            MethodInvoker showValue = null;
                            double ltcValue = 0.0;
                            // The read method depends on the mode of the axis's own latch unit. An
                            // ltcNo outside the mode array is treated as None, which leaves the
                            // value at 0.0 and shows it as "0".
                            switch ((ltcNo >= 0 && ltcNo < latchModes.Length) ? latchModes[ltcNo] : LatchModes.None)
                            {
                                case LatchModes.None:
                                    break;
                                // TimerValue reads a single value with no index, so every row of
                                // this axis gets the same number. CurveValue reads the k-th
                                // latched value instead.
                                case LatchModes.TimerValue:
                                    Motion.LatchGetValue(i, ref ltcValue);
                                    break;
                                case LatchModes.CurveValue:
                                    Motion.LatchGetValue(i, k, ref ltcValue);
                                    break;
                                case LatchModes.SoftwareMark:
                                    break;
                            }
                            try
                            {
                                if (showValue == null)
                                {
                                    showValue = delegate
                                    {
                                        // This guard skips the write when the table holds fewer
                                        // rows than k, for example after Reset has cleared the
                                        // rows on the UI thread.
                                        if (k >= 0 && k < dt.Rows.Count)
                                        {
                                            // Values show at most three decimals. For example,
                                            // 12.34567 is shown as "12.346" and 5.0 as "5".
                                            dt.Rows[k][$"Axis{i}_Text"] = ltcValue.ToString("0.###");
                                        }
                                    };
                                }
                                Invoke(showValue);
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                }
                Thread.Sleep(100);
            }
        }

        private void Resume()
        {
            _IsAutoRefreshPause = false;
        }

        /// <summary>
        /// Only sets the flag. The refresh thread notices it on its next pass and then checks again
        /// once per second.
        /// </summary>
        private void Pause()
        {
            _IsAutoRefreshPause = true;
        }

        /// <summary>
        /// Clears any pause first, so a later RunAutoRefresh does not begin in the paused state,
        /// then blocks until the refresh thread has exited.
        /// </summary>
        private void Stop()
        {
            _IsAutoRefreshPause = false;
            StopAutoRefresh();
        }

        private void MotionTestHighLatchForm_Load(object sender, EventArgs e)
        {
        }

        private void MotionTestHighLatchForm_FormClosed(object sender, FormClosedEventArgs e)
        {
        }

        private void button_Config_Click(object sender, EventArgs e)
        {
            Config();
        }

        /// <summary>
        /// For each latch-capable axis, it asks which latch unit the axis belongs to and writes
        /// that unit's mode, source, trigger logic and, if supported, output settings to the axis.
        /// Axes that share a unit get the same settings, and an axis reporting a unit outside the
        /// grid is skipped.
        /// </summary>
        private void Config()
        {
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0)
            {
                return;
            }
            int axisNum = Motion.AxisFeature.AxisNum;
            int ltcNum = Motion.LTCFeature.LTCNum;
            LatchModes[] latchModes = (LatchModes[])_LatchProfiles.LatchMode.Value;
            PositionSources[] latchSources = (PositionSources[])_LatchProfiles.LatchSource.Value;
            bool[] latchLogics = (bool[])_LatchProfiles.LatchLogic.Value;
            bool[] latchOutEnables = (bool[])_LatchProfiles.LatchOutEnable.Value;
            int[] latchOutNos = (int[])_LatchProfiles.LatchOutNo.Value;
            for (int i = 0; i < axisNum; i++)
            {
                if (!Motion.AxisHasLTC(i))
                {
                    continue;
                }
                int ltc = 0;
                Motion.LatchGetLTC(i, ref ltc);
                if (ltc >= 0 && ltc < ltcNum)
                {
                    Motion.LatchSetMode(i, latchModes[ltc], latchSources[ltc]);
                    Motion.LatchSetLTCMode(i, latchLogics[ltc]);
                    if (Motion.LTCFeature.LTCOutModeEnabled)
                    {
                        Motion.LatchSetOutMode(i, latchOutEnables[ltc], latchOutNos[ltc]);
                    }
                }
            }
        }

        private void button_Reset_Click(object sender, EventArgs e)
        {
            Reset();
        }

        /// <summary>
        /// Clears the latch flag of every latch-capable axis, then empties the value table. The
        /// refresh thread keeps its last counts, so rows come back only after an axis reports a
        /// different latch count.
        /// </summary>
        private void Reset()
        {
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0)
            {
                return;
            }
            int axisNum = Motion.AxisFeature.AxisNum;
            for (int i = 0; i < axisNum; i++)
            {
                if (!Motion.AxisHasLTC(i))
                {
                    continue;
                }
                Motion.LatchResetFlag(i);
            }
            _LatchValueTable.Rows.Clear();
        }

        /// <summary>
        /// Starts a constant-velocity move on each selected latch-capable axis, using the velocity
        /// and timing values from the axis grid.
        /// </summary>
        private void button_Run_Click(object sender, EventArgs e)
        {
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0)
            {
                return;
            }
            int axisNum = Motion.AxisFeature.AxisNum;
            bool[] selectedAxis = (bool[])_AxisProfiles.SelectedAxis.Value;
            double[] startVel = (double[])_AxisProfiles.StartVel.Value;
            double[] stopVel = (double[])_AxisProfiles.StopVel.Value;
            double[] accTime = (double[])_AxisProfiles.AccTime.Value;
            double[] decTime = (double[])_AxisProfiles.DecTime.Value;
            double[] sTime = (double[])_AxisProfiles.STime.Value;
            double[] targetVel = (double[])_AxisProfiles.TargetVel.Value;
            bool[] moveDir = (bool[])_AxisProfiles.MoveDir.Value;
            int n = 0;
            for (int i = 0; i < axisNum; i++)
            {
                if (!Motion.AxisHasLTC(i))
                {
                    continue;
                }
                // The slot index advances before the selection check, so unselected axes still use
                // up their slot and later axes stay lined up with their grid columns.
                int idx = n++;
                if (!selectedAxis[idx])
                {
                    continue;
                }
                MotionControllerBase.AxisMoveProfile lparam = new MotionControllerBase.AxisMoveProfile
                {
                    StartSpeed = startVel[idx],
                    EndSpeed = stopVel[idx],
                    Acc = accTime[idx],
                    Dec = decTime[idx],
                    SCurve = sTime[idx],
                    Speed = targetVel[idx]
                };
                // The profile must be set before VMove so that the move uses the values edited in
                // the grid rather than the axis's previous profile.
                Motion.SetMoveProfile(i, lparam);
                Motion.VMove(i, moveDir[idx]);
            }
        }

        /// <summary>
        /// Stops every latch-capable axis, whether or not it is selected in the grid.
        /// </summary>
        private void button_Stop_Click(object sender, EventArgs e)
        {
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0)
            {
                return;
            }
            int axisNum = Motion.AxisFeature.AxisNum;
            for (int i = 0; i < axisNum; i++)
            {
                if (!Motion.AxisHasLTC(i))
                {
                    continue;
                }
                Motion.Stop(i, true);
            }
        }

        private void button_Find_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Sets the position of every latch-capable axis to 0.0, whether or not it is selected in
        /// the grid.
        /// </summary>
        private void button_ZeroPos_Click(object sender, EventArgs e)
        {
            if (Motion == null || Motion.AxisFeature.AxisNum <= 0)
            {
                return;
            }
            int axisNum = Motion.AxisFeature.AxisNum;
            for (int i = 0; i < axisNum; i++)
            {
                if (!Motion.AxisHasLTC(i))
                {
                    continue;
                }
                Motion.SetPosition(i, 0.0);
            }
        }
        #endregion

        /// <summary>
        /// Returns the localized tab caption, and uses the built-in Chinese text when no localized
        /// string is found.
        /// </summary>
        public override string TabText
        {
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestHighLatchForm_1", "高速锁存"); }
        }
    }
}
