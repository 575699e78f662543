/*
 * Builds a test tab that runs one multi-axis interpolation move on a motion controller and saves
 * the tab's settings between sessions. The constructor loads MutiAxisConfig and copies its
 * per-axis lists into a PropertyData object, which the property panel edits. OnTabLoad fills the
 * combo boxes, then lays out the inputs that fit the chosen interpolation type. Run reads the
 * current inputs, checks them, and builds one LinerItem; the controller calls then run on a
 * thread-pool thread. OnTabClose writes the edited values back into the same config object and
 * saves it. While the tab is loaded, two status panels poll the controller; they pause when the
 * tab is hidden.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;
using DY.Core.Configs;
using DY.Core.Forms;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 电机测试窗口
    /// </summary>
    public partial class MotionTestMutiAxisForm : MotionTestTabFormBase
    {

        #region getter
        /// <summary>
        /// Tab caption, looked up by resource key, with the Chinese text as the fallback when the
        /// key is missing.
        /// </summary>
        public override string TabText
        {
            get
            {
                return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_1", "多轴测试");
            }
        }
        #endregion

        #region PropertyGridData
        /// <summary>
        /// Holds the per-axis values shown in the property set panel as three PropertyItems. Each
        /// item's Value is an array with one slot per axis, so the panel shows one column per axis.
        /// </summary>
        protected class PropertyData
        {
            private int _AxisNum = 0;
            /// <summary>
            /// Per-axis check flags; its Value is a bool[] whose index is the axis number. Run
            /// moves only the axes flagged here.
            /// </summary>
            private PropertyItem _SelectedAxis = new PropertyItem();
            private PropertyItem _EndPos = new PropertyItem();
            /// <summary>
            /// Centre or middle-point coordinates per axis. LayoutUI shows or hides this item and
            /// changes its caption to suit the chosen arc type.
            /// </summary>
            private PropertyItem _MidPos = new PropertyItem();
            /// <summary>
            /// Every array is sized by axisnum and starts all false or all zero. The constructor of
            /// the form then overwrites entries from the saved config.
            /// </summary>
            public PropertyData(int axisnum)
            {
                this._AxisNum = axisnum;
                this._SelectedAxis.CategoryName = "";
                this._SelectedAxis.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_17", "选择轴");
                this._SelectedAxis.EditType = PropertyEditTypes.Bool;
                this._SelectedAxis.Value = new bool[this._AxisNum];
                this._EndPos.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_18", "位置设置(unit)");
                this._EndPos.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_19", "终点位置(unit)");
                this._EndPos.EditType = PropertyEditTypes.Double;
                this._EndPos.Value = new double[this._AxisNum];
                this._MidPos.CategoryName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_18", "位置设置(unit)");
                this._MidPos.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_20", "中心位置(unit)");
                this._MidPos.EditType = PropertyEditTypes.Double;
                this._MidPos.Value = new double[this._AxisNum];
            }

            public PropertyItem SelectedAxis
            {
                get
                {
                    return this._SelectedAxis;
                }
            }

            public PropertyItem EndPos
            {
                get
                {
                    return this._EndPos;
                }
            }

            public PropertyItem MidPos
            {
                get
                {
                    return this._MidPos;
                }
            }
        }
        #endregion

        #region Config
        /// <summary>
        /// 配置信息
        /// </summary>
        [Serializable]
        protected class MutiAxisConfig : ConfigBase
        {
            /// <summary>
            /// Saved check flags, indexed by axis. OnTabClose clears and rebuilds this list, so its
            /// length is the axis count at the last save.
            /// </summary>
            private List<bool> _Checked = new List<bool>();
            public List<bool> Checked
            {
                get
                {
                    return this._Checked;
                }
            }
            /// <summary>
            /// Saved end positions, one per axis, in the same axis order as Checked.
            /// </summary>
            private List<double> _EndPos = new List<double>();
            public List<double> EndPos
            {
                get
                {
                    return this._EndPos;
                }
            }

            /// <summary>
            /// Saved centre or middle positions, one per axis. The value is stored whatever
            /// interpolation type was in use.
            /// </summary>
            private List<double> _MidPos = new List<double>();
            public List<double> MidPos
            {
                get
                {
                    return this._MidPos;
                }
            }

            /// <summary>
            /// Stored as a combo-box index, not an enum value. InitUI applies it only when it is a
            /// valid index.
            /// </summary>
            private int _PosMode = 0;
            /// <summary>
            /// 运动模式
            /// </summary>
            public int PosMode
            {
                set
                {
                    this._PosMode = value;
                }
                get
                {
                    return this._PosMode;
                }
            }

            private int _StopMode = 0;
            /// <summary>
            /// 停止模式
            /// </summary>
            public int StopMode
            {
                set
                {
                    this._StopMode = value;
                }
                get
                {
                    return this._StopMode;
                }
            }

            /// <summary>
            /// A position in comboBox_linermode, not a LinerTypes value. That list holds only the
            /// types the controller reports, so the same index can name a different type on a
            /// controller with other features.
            /// </summary>
            private int _LinerMode = 0;
            /// <summary>
            /// 插补模式
            /// </summary>
            public int LinerMode
            {
                set
                {
                    this._LinerMode = value;
                }
                get
                {
                    return this._LinerMode;
                }
            }

            private int _ArcDir = 0;
            /// <summary>
            /// 圆弧方向
            /// </summary>
            public int ArcDir
            {
                get
                {
                    return this._ArcDir;
                }
                set
                {
                    this._ArcDir = value;
                }
            }

            /// <summary>
            /// Coordinate system index, checked against the current CoordinateNum before InitUI
            /// uses it.
            /// </summary>
            private int _Crd = 0;
            /// <summary>
            /// 坐标系号
            /// </summary>
            public int Crd
            {
                get
                {
                    return this._Crd;
                }
                set
                {
                    this._Crd = value;
                }
            }

            /// <summary>
            /// Writes to the "mutiaxis.config" file in the path from MotionContext.GetSetPath. Load
            /// reads the same name.
            /// </summary>
            public override bool Save()
            {
                return base.Save(MotionContext.GetSetPath("mutiaxis.config"));
            }

            public static MutiAxisConfig Load()
            {
                // The "as" cast gives null if the file yields no object or an object of another
                // type. Both cases fall through to a new config with empty lists and zero indexes.
                MutiAxisConfig config = ConfigBase.Load(MotionContext.GetSetPath("mutiaxis.config")) as MutiAxisConfig;
                if (config == null)
                {
                    config = new MutiAxisConfig();
                }
                return config;
            }
        }
        #endregion

        #region fields
        /// <summary>
        /// 类型项
        /// </summary>
        private class ComboBoxLinerTypeItem
        {
            private LinerTypes _LinerType = LinerTypes.None;
            /// <summary>
            /// 插补类型
            /// </summary>
            public LinerTypes LinerType
            {
                get
                {
                    return this._LinerType;
                }
            }

            /// <summary>
            /// Wraps one LinerTypes value so the combo box can hold the enum and show localized
            /// text for it.
            /// </summary>
            public ComboBoxLinerTypeItem(LinerTypes linertype)
            {
                this._LinerType = linertype;
            }

            /// <summary>
            /// The combo box shows this string as the item text. Any type not listed here shows as
            /// an empty entry.
            /// </summary>
            public override string ToString()
            {
                switch (this._LinerType)
                {
                    case LinerTypes.Line:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_21", "直线插补");
                    case LinerTypes.ArcCenterOffset3:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_22", "中心圆弧");
                    case LinerTypes.ArcCenter:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_23", "圆心终点圆弧/螺旋线");
                    case LinerTypes.ArcRadius:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_24", "半径终点圆弧/螺旋线");
                    case LinerTypes.Arc3Points:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_25", "三点圆弧/螺旋线");
                }
                return "";
            }
        }
        #endregion

        #region controls
        /// <summary>
        /// Control fields that the designer's InitializeComponent creates and wires up. The layout
        /// code refers to the panels by number: panel16 holds the arc direction, panel17 the circle
        /// count, and panel18 the radius.
        /// </summary>
        private System.Windows.Forms.GroupBox picShow2;
        private System.Windows.Forms.CheckBox checkBox_curve_path;
        private System.Windows.Forms.CheckBox checkBox_curve_position;
        private System.Windows.Forms.CheckBox checkBox_curve_speed;
        private System.Windows.Forms.GroupBox statusGroup2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Panel panel6;
        private ComboBoxEx comboBox_posmode;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel7;
        private ComboBoxEx comboBox_stopmode;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel panel8;
        private ComboBoxEx comboBox_linermode;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel panel9;
        private ComboBoxEx comboBox_crd;
        private System.Windows.Forms.Label label5;
        private Panel panel10;
        private NumericUpDownEx numericUpDown_speedstart;
        private Label label6;
        private Panel panel11;
        private NumericUpDownEx numericUpDown_speed;
        private Label label7;
        private Panel panel12;
        private NumericUpDownEx numericUpDown_speedend;
        private Label label8;
        private Panel panel13;
        private NumericUpDownEx numericUpDown_acc;
        private Label label9;
        private Panel panel14;
        private NumericUpDownEx numericUpDown5;
        private Label label10;
        private Panel panel15;
        private NumericUpDownEx numericUpDown_scurve;
        private Label label11;
        private Panel panel16;
        private ComboBoxEx comboBox_dir;
        private Label label12;
        private Panel panel17;
        private NumericUpDownEx numericUpDown_circle;
        private Label label13;
        private Panel panel18;
        private NumericUpDownEx numericUpDown_radius;
        private Label label14;
        private Panel panel19;
        private NumericUpDownEx numericUpDown_dec;
        private Label label15;
        private Panel panel20;
        private NumericUpDownEx numericUpDown2;
        private Label label16;
        private Controls.MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
        private Controls.MotionAxisIOInPanel motionAxisIOInPanel1;
        private Controls.MotionAxisStatePanel motionAxisStatePanel1;
        private Button button_emgstop;
        private Button button_zero;
        private Button button_stop;
        private Button button_run;
        private Panel panel_end;
        private CheckBox checkBox_tracefile;
        private Panel panel5;
        private Label label1;
        private Button button_gear_set;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem toolStripMenuItem_selectaxis;
        #endregion

        #region members
        /// <summary>
        /// Stays null when the form is built without a controller. The code that reads it is
        /// guarded by a Motion null check or reached only through LayoutUI, which returns early
        /// when Motion is null.
        /// </summary>
        private PropertyData _Data = null;
        /// <summary>
        /// Loaded once in the constructor and reused by InitUI for the combo indexes and by
        /// OnTabClose for saving, so edits between load and close all land in this one object.
        /// </summary>
        private MutiAxisConfig _Config = null;
        /// <summary>
        /// 是否初始化界面
        /// </summary>
        private bool _IsInitUI = false;
        #endregion

        public MotionTestMutiAxisForm(MotionControllerBase motion)
            : base(motion)
        {
            // The controls must exist before the property panel gets its Motion, column names and
            // EditObject below.
            InitializeComponent();

            this._Config = MutiAxisConfig.Load();
            if (this.Motion != null)
            {
                this.motionControllerPropertySetPanel1.Motion = this.Motion;

                // Every axis gets one column header from MotionContext.GetAxisName, in the same
                // index order as the PropertyData arrays.
                int axisnum = this.Motion.AxisFeature.AxisNum;
                string[] columnnames = new string[axisnum];
                for (int i = 0; i < columnnames.Length; i++)
                    columnnames[i] = MotionContext.GetAxisName(i);
                this.motionControllerPropertySetPanel1.ColumnNames = columnnames;

                this._Data = new PropertyData(axisnum);
                // Copies saved values only where the config has an entry for that axis. Example: a
                // config saved with 4 axes on a 6-axis controller fills axes 0 to 3; axes 4 and 5
                // keep false and 0.0. Entries past axisnum are ignored.
                for (int i = 0; i < axisnum; i++)
                {
                    bool[] selectedaxis = (bool[])this._Data.SelectedAxis.Value;
                    if (i < this._Config.Checked.Count)
                    {
                        selectedaxis[i] = this._Config.Checked[i];
                    }
                    double[] endpos = (double[])this._Data.EndPos.Value;
                    if (i < this._Config.EndPos.Count)
                    {
                        endpos[i] = this._Config.EndPos[i];
                    }
                    double[] midpos = (double[])this._Data.MidPos.Value;
                    if (i < this._Config.MidPos.Count)
                    {
                        midpos[i] = this._Config.MidPos[i];
                    }
                }
                // EditObject is set last, after the arrays hold the saved values, so the panel
                // receives them already filled.
                this.motionControllerPropertySetPanel1.EditObject = this._Data;
            }
        }

        #region form event
        private void MotionTestMutiAxisForm_Load(object sender, EventArgs e)
        {
        }

        private void MotionTestMutiAxisForm_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        protected override void OnTabLoad()
        {
            // InitUI runs first so the combo boxes have items and selections before LayoutUI reads
            // the selected interpolation type.
            InitUI();
            // Both flag sets are assigned before Start, so each panel begins polling with the
            // chosen I/O bits (alarm, both limits, origin, latch) and axis properties (two
            // positions and two speeds).
            this.motionAxisIOInPanel1.StatusTypes = MotionControllerAxisIOInStatusTypes.AlmOn | MotionControllerAxisIOInStatusTypes.PelOn
                | MotionControllerAxisIOInStatusTypes.MelOn | MotionControllerAxisIOInStatusTypes.OrgOn | MotionControllerAxisIOInStatusTypes.LtcOn;
            this.motionAxisStatePanel1.AxisProperties = MotionControllerAxisProperty.MPos | MotionControllerAxisProperty.EPos
                | MotionControllerAxisProperty.VSpeed | MotionControllerAxisProperty.CSpeed;
            // Start runs here and Stop in OnTabClose. OnCurrentTabChanged switches between Pause
            // and Resume in between, so polling is paused while another tab is in front.
            this.motionAxisIOInPanel1.Start(this.Motion);
            this.motionAxisStatePanel1.Start(this.Motion);

            LayoutUI();
        }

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

        protected override void OnTabClose()
        {
            // The base close logic runs before the settings are saved and before the status panels
            // stop.
            base.OnTabClose();
            //保存
            if (this.Motion != null)
            {
                int axisnum = this.Motion.AxisFeature.AxisNum;
                // The lists are cleared and rebuilt from the PropertyData arrays, so the saved
                // length always equals the current axis count.
                this._Config.Checked.Clear();
                this._Config.EndPos.Clear();
                this._Config.MidPos.Clear();
                for (int i = 0; i < axisnum; i++)
                {
                    bool[] selectedaxis = (bool[])this._Data.SelectedAxis.Value;
                    this._Config.Checked.Add(selectedaxis[i]);
                    double[] endpos = (double[])this._Data.EndPos.Value;
                    this._Config.EndPos.Add(endpos[i]);
                    double[] midpos = (double[])this._Data.MidPos.Value;
                    this._Config.MidPos.Add(midpos[i]);
                }
                // Each combo box's SelectedIndex is stored as is. It can be -1 if nothing is
                // selected, and InitUI's range checks skip such a value on the next load.
                this._Config.PosMode = this.comboBox_posmode.SelectedIndex;
                this._Config.StopMode = this.comboBox_stopmode.SelectedIndex;
                this._Config.LinerMode = this.comboBox_linermode.SelectedIndex;
                this._Config.ArcDir = this.comboBox_dir.SelectedIndex;
                this._Config.Crd = this.comboBox_crd.SelectedIndex;
                this._Config.Save();
            }

            this.motionAxisIOInPanel1.Stop();
            this.motionAxisStatePanel1.Stop();
        }
        #endregion

        #region event
        #endregion

        #region private method
        private void InitUI()
        {
            // Stays set until the method ends. The early return for a missing controller clears it
            // too.
            this._IsInitUI = true;

            MotionControllerBase motion = this.Motion;

            //运动模式
            this.comboBox_posmode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_2", "绝对定位"));
            this.comboBox_posmode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_3", "相对定位"));
            // Each list first falls back to its first entry. A saved index then replaces it only
            // if it lies inside the list, so a stale or -1 value from the config is ignored.
            this.comboBox_posmode.SelectedIndex = 0;
            if (this._Config.PosMode >= 0 && this._Config.PosMode < this.comboBox_posmode.Items.Count)
            {
                this.comboBox_posmode.SelectedIndex = this._Config.PosMode;
            }

            //停止模式
            this.comboBox_stopmode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_4", "立即停止"));
            this.comboBox_stopmode.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_5", "减速停止"));
            this.comboBox_stopmode.SelectedIndex = 0;
            if (this._Config.StopMode >= 0 && this._Config.StopMode < this.comboBox_stopmode.Items.Count)
            {
                this.comboBox_stopmode.SelectedIndex = this._Config.StopMode;
            }

            //插补类型
            if (motion == null)
            {
                this._IsInitUI = false;
                return;
            }
            // Only the interpolation types the controller reports are offered, always in this
            // order: line, centre arc, centre offset arc, radius arc, three-point arc.
            if (motion.LinerFeature.LinerSingleTypesHas(LinerTypes.Line))
            {
                this.comboBox_linermode.Items.Add(new ComboBoxLinerTypeItem(LinerTypes.Line));
            }
            if (motion.LinerFeature.LinerSingleTypesHas(LinerTypes.ArcCenter))
            {
                this.comboBox_linermode.Items.Add(new ComboBoxLinerTypeItem(LinerTypes.ArcCenter));
            }
            if (motion.LinerFeature.LinerSingleTypesHas(LinerTypes.ArcCenterOffset3))
            {
                this.comboBox_linermode.Items.Add(new ComboBoxLinerTypeItem(LinerTypes.ArcCenterOffset3));
            }
            if (motion.LinerFeature.LinerSingleTypesHas(LinerTypes.ArcRadius))
            {
                this.comboBox_linermode.Items.Add(new ComboBoxLinerTypeItem(LinerTypes.ArcRadius));
            }
            if (motion.LinerFeature.LinerSingleTypesHas(LinerTypes.Arc3Points))
            {
                this.comboBox_linermode.Items.Add(new ComboBoxLinerTypeItem(LinerTypes.Arc3Points));
            }
            this.comboBox_linermode.SelectedIndex = 0;
            if (this._Config.LinerMode >= 0 && this._Config.LinerMode < this.comboBox_linermode.Items.Count)
            {
                this.comboBox_linermode.SelectedIndex = this._Config.LinerMode;
            }

            this.comboBox_dir.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_6", "顺时针"));
            this.comboBox_dir.Items.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_7", "逆时针"));
            this.comboBox_dir.SelectedIndex = 0;
            if (this._Config.ArcDir >= 0 && this._Config.ArcDir < this.comboBox_dir.Items.Count)
            {
                this.comboBox_dir.SelectedIndex = this._Config.ArcDir;
            }

            // Only has a value other than zero when a controller is present. Example:
            // CoordinateNum 2 gives entries numbered 0 and 1. If the count is zero the list stays
            // empty and no index is selected.
            int num = 0;
            if (this.Motion != null)
            {
                num = motion.LinerFeature.CoordinateNum;
            }
            for (int i = 0; i < num; i++)
            {
                this.comboBox_crd.Items.Add(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_8", "坐标系{0}"), i));
            }
            if (this.comboBox_crd.Items.Count > 0)
            {
                this.comboBox_crd.SelectedIndex = 0;
            }
            if (this._Config.Crd >= 0 && this._Config.Crd < this.comboBox_crd.Items.Count)
            {
                this.comboBox_crd.SelectedIndex = this._Config.Crd;
            }

            //参数
            if (motion != null)
            {
                // Each profile input row is shown only if the controller supports that parameter.
                // The two second inputs inside panel13 and panel19 follow their outer panel.
                this.panel10.Visible = motion.LinerFeature.LinerProfileTypeHas(MotionControllerLinerProfileTypes.StartSpeed);
                this.panel11.Visible = motion.LinerFeature.LinerProfileTypeHas(MotionControllerLinerProfileTypes.Speed);
                this.panel12.Visible = motion.LinerFeature.LinerProfileTypeHas(MotionControllerLinerProfileTypes.EndSpeed);
                this.panel13.Visible = motion.LinerFeature.LinerProfileTypeHas(MotionControllerLinerProfileTypes.Acc);
                this.panel19.Visible = motion.LinerFeature.LinerProfileTypeHas(MotionControllerLinerProfileTypes.Dec);
                this.panel15.Visible = motion.LinerFeature.LinerProfileTypeHas(MotionControllerLinerProfileTypes.SCurve);
                // The numeric boxes are loaded from the controller's current profile only when it
                // is connected and a valid coordinate system is selected. Otherwise they keep
                // their designer value of 0.
                if (motion.IsConnected)
                {
                    // Profile mode is set before the profile is read. Run sets it again before
                    // writing.
                    motion.LinerMode = LinerModes.Profile;
                    MotionControllerResult ret = MotionControllerResult.Failed;
                    int linercrd = this.comboBox_crd.SelectedIndex;
                    if (linercrd >= 0 && linercrd < num)
                    {
                        MotionControllerBase.LinerProfile profile = new MotionControllerBase.LinerProfile();
                        ret = motion.GetLinerProfile(linercrd, profile);
                        if (ret == MotionControllerResult.Success)
                        {
                            // Each double is cast to decimal for NumericUpDown. The values are
                            // applied only when the read returned Success.
                            this.numericUpDown_speedstart.Value = (decimal)profile.StartSpeed;
                            this.numericUpDown_speed.Value = (decimal)profile.Speed;
                            this.numericUpDown_speedend.Value = (decimal)profile.EndSpeed;
                            this.numericUpDown_acc.Value = (decimal)profile.Acc;
                            this.numericUpDown_dec.Value = (decimal)profile.Dec;
                            this.numericUpDown_scurve.Value = (decimal)profile.SCurve;
                        }
                    }
                }
            }

            //数据文件
            this.checkBox_tracefile.Visible = this.Motion.TraceFeature.Enabled;

            //电子齿轮设置
            this.panel5.Visible = this.Motion.GearFeature.Enabled;

            this._IsInitUI = false;
        }

        /// <summary>
        /// Shows only the inputs the selected interpolation type uses. Line needs end positions
        /// only. The centre arc uses direction, circle count and centre positions. The centre
        /// offset arc uses direction and centre positions. The radius arc uses direction, circle
        /// count and radius. The three-point arc uses circle count and middle-point positions.
        /// </summary>
        private void LayoutUI()
        {
            if (this.Motion == null) return;
            ComboBoxLinerTypeItem linertypeitem = this.comboBox_linermode.SelectedItem as ComboBoxLinerTypeItem;
            // Returns without changes when nothing is selected or the list is empty.
            if (linertypeitem == null) return;
            switch (linertypeitem.LinerType)
            {
                case LinerTypes.Line:
                    this.panel16.Visible = false;
                    this.panel17.Visible = false;
                    this.panel18.Visible = false;
                    // The property panel reads Visible and DisplayName from these items, so the
                    // caption of the middle row changes to suit the arc type.
                    this._Data.MidPos.Visible = false;
                    break;
                case LinerTypes.ArcCenter:
                    this.panel16.Visible = true;
                    this.panel17.Visible = true;
                    this.panel18.Visible = false;
                    this._Data.MidPos.Visible = true;
                    this._Data.MidPos.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_9", "圆心位置(unit)");
                    break;
                case LinerTypes.ArcCenterOffset3:
                    this.panel16.Visible = true;
                    this.panel17.Visible = false;
                    this.panel18.Visible = false;
                    this._Data.MidPos.Visible = true;
                    this._Data.MidPos.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_9", "圆心位置(unit)");
                    break;
                case LinerTypes.ArcRadius:
                    this.panel16.Visible = true;
                    this.panel17.Visible = true;
                    this.panel18.Visible = true;
                    this._Data.MidPos.Visible = false;
                    break;
                case LinerTypes.Arc3Points:
                    this.panel16.Visible = false;
                    this.panel17.Visible = true;
                    this.panel18.Visible = false;
                    this._Data.MidPos.Visible = true;
                    this._Data.MidPos.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_10", "中间点位置(unit)");
                    break;
            }
            // The property panel is refreshed so it picks up the changed visibility and caption of
            // MidPos.
            this.motionControllerPropertySetPanel1.RefreshUI();
            // panel_end is the last child of the flow panel. Setting the height to its Bottom
            // resizes the flow area to end after the last row that is still visible.
            this.flowLayoutPanel1.Height = this.panel_end.Bottom;
        }

        /// <summary>
        /// Skipped during InitUI; OnTabLoad calls LayoutUI once the list is complete.
        /// </summary>
        private void comboBox_linermode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this._IsInitUI) return;
            LayoutUI();
        }

        private void Run()
        {
            MotionControllerBase motion = this.Motion;
            int crd = this.comboBox_crd.SelectedIndex;
            // The selected index is also the controller's coordinate system number, so it must
            // fall within 0 to CoordinateNum - 1.
            if (crd < 0 || crd >= motion.LinerFeature.CoordinateNum)
            {
                MessageBoxEx.ShowErrorMessage( AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_11", "插补坐标系号错误!"));
                return;
            }
            motion.LinerMode = LinerModes.Profile;
            LinerStates linerstate = LinerStates.Stop;
            // Only two results stop the run: Success with a Running state, or Failed. Any other
            // result lets the run continue.
            MotionControllerResult result = motion.LinerGetState(crd, ref linerstate);
            if (result == MotionControllerResult.Success)
            {
                if (linerstate == LinerStates.Running)
                {
                    MessageBoxEx.ShowErrorMessage( AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_12", "插补系运动中."));
                    return;
                }
            }
            else if (result == MotionControllerResult.Failed)
            {
                MessageBoxEx.ShowErrorMessage( AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_13", "获取插补系状态失败!"));
                return;
            }
            // The profile comes from the numeric boxes even for rows hidden by InitUI. A hidden
            // row keeps its last value, 0 unless the controller profile loaded one.
            MotionControllerBase.LinerProfile lprofile = new MotionControllerBase.LinerProfile();
            lprofile.StartSpeed = Decimal.ToDouble(this.numericUpDown_speedstart.Value);
            lprofile.Speed = Decimal.ToDouble(this.numericUpDown_speed.Value);
            lprofile.EndSpeed = Decimal.ToDouble(this.numericUpDown_speedend.Value);
            lprofile.Acc = Decimal.ToDouble(this.numericUpDown_acc.Value);
            lprofile.Dec = Decimal.ToDouble(this.numericUpDown_dec.Value);
            lprofile.SCurve = Decimal.ToDouble(this.numericUpDown_scurve.Value);
            result = motion.SetLinerProfile(crd, lprofile);
            // Only Failed aborts here, the same rule as the state check above.
            if (result == MotionControllerResult.Failed)
            {
                MessageBoxEx.ShowErrorMessage( AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_14", "设置插补系参数失败!"));
                return;
            }

            int axisnum = motion.AxisFeature.AxisNum;
            // Index 0 of the mode list is absolute positioning, and index 1 of the direction list
            // is counter-clockwise.
            bool isabs = this.comboBox_posmode.SelectedIndex == 0 ? true : false;
            bool ccw = this.comboBox_dir.SelectedIndex == 1 ? true : false;
            // The circle count is truncated toward zero. Example: 2.9 gives 2.
            int circle = Decimal.ToInt32(this.numericUpDown_circle.Value);
            List<int> axislist = new List<int>();
            List<double> endpositions = new List<double>();
            List<double> midpositions = new List<double>();
            bool[] selectedaxis = (bool[])this._Data.SelectedAxis.Value;
            double[] axisendpositions = (double[])this._Data.EndPos.Value;
            double[] axismidpositions = (double[])this._Data.MidPos.Value;

            // Selected axes are gathered in ascending axis order with their positions. Example:
            // selected axes 0 and 2 with end positions {10, 5, 20} give axislist {0, 2} and
            // endpositions {10, 20}.
            for (int i = 0; i < axisnum; i++)
            {
                if (selectedaxis[i])
                {
                    axislist.Add(i);
                    endpositions.Add(axisendpositions[i]);
                    midpositions.Add(axismidpositions[i]);
                }
            }
            // Interpolation needs two or more axes; with none or one the run stops here.
            if (axislist.Count <= 1)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_15", "请选择至少2个插补轴!"));
                return;
            }

            ComboBoxLinerTypeItem linertypeitem = this.comboBox_linermode.SelectedItem as ComboBoxLinerTypeItem;
            // The centre offset arc type accepts exactly two axes. The other arc types take any
            // count of two or more.
            if (linertypeitem.LinerType == LinerTypes.ArcCenterOffset3)
            {
                if (axislist.Count != 2)
                {
                    MessageBoxEx.ShowErrorMessage( AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestMutiAxisForm_16", "只能选择2个轴!"));
                    return;
                }
            }

            MotionControllerBase.LinerItem item = null;
            switch (linertypeitem.LinerType)
            {
                case LinerTypes.Line: //直线插补
                    MotionControllerBase.LinerLine linear = new MotionControllerBase.LinerLine();
                    for (int i = 0; i < axislist.Count; i++)
                    {
                        linear.Axis.Add(axislist[i]);
                        linear.Pos.Add(endpositions[i]);
                    }
                    linear.IsAbs = isabs;
                    item = linear;
                    break;
                // Both centre-based types build the same LinerArcCenter, so the item carries no
                // mark of which one was chosen.
                case LinerTypes.ArcCenter: //圆心终点圆弧插补
                case LinerTypes.ArcCenterOffset3:
                    MotionControllerBase.LinerArcCenter arccenter = new MotionControllerBase.LinerArcCenter();
                    for (int i = 0; i < axislist.Count; i++)
                    {
                        arccenter.Axis.Add(axislist[i]);
                        arccenter.Pos.Add(endpositions[i]);
                        arccenter.Center.Add(midpositions[i]);
                    }
                    arccenter.CCW = ccw;
                    arccenter.Circle = circle;
                    arccenter.IsAbs = isabs;
                    item = arccenter;
                    break;
                case LinerTypes.ArcRadius: //半径终点圆弧插补
                    MotionControllerBase.LinerArcRadius arcradius = new MotionControllerBase.LinerArcRadius();
                    for (int i = 0; i < axislist.Count; i++)
                    {
                        arcradius.Axis.Add(axislist[i]);
                        arcradius.Pos.Add(endpositions[i]);
                    }
                    // Only the radius arc reads the radius box. The end positions give the rest of
                    // the geometry.
                    arcradius.Radius = Decimal.ToDouble(this.numericUpDown_radius.Value);
                    arcradius.CCW = ccw;
                    arcradius.Circle = circle;
                    arcradius.IsAbs = isabs;
                    item = arcradius;
                    break;
                case LinerTypes.Arc3Points: //3点圆弧插补
                    // The three-point arc has no direction input: the middle point fixes the sense
                    // of rotation.
                    MotionControllerBase.LinerArc3Points arc3points = new MotionControllerBase.LinerArc3Points();
                    for (int i = 0; i < axislist.Count; i++)
                    {
                        arc3points.Axis.Add(axislist[i]);
                        arc3points.Pos.Add(endpositions[i]);
                        arc3points.Mid.Add(midpositions[i]);
                    }
                    arc3points.IsAbs = isabs;
                    arc3points.Circle = circle;
                    item = arc3points;
                    break;
            }
            this.button_run.Enabled = true;
            // Curve recording starts on the UI thread before the move is queued.
            this.StartCurve(); //开启曲线

            // The begin, add and end calls run on a thread-pool thread, so the UI stays responsive
            // while the controller is busy. Their results are not checked.
            ThreadPool.QueueUserWorkItem(new WaitCallback(delegate(object state)
            {
                motion.LinerBegin(crd, axislist.ToArray());
                motion.LinerAdd(item.Clone());
                motion.LinerEnd(crd);
                // After the move is sent, recording goes on for a fixed 1000 ms before the curve
                // stops. The wait does not depend on whether the move has finished.
                System.Threading.Thread.Sleep(1000);
                try
                {
                    // StopCurve is marshalled back to the UI thread. An exception from Invoke,
                    // such as the one thrown once the form is closed, is caught and ignored.
                    this.Invoke(new MethodInvoker(delegate()
                    {
                        this.StopCurve(); //停止曲线
                    }));
                }
                catch (Exception) { }
            }));
        }

        /// <summary>
        /// Stops motion in the selected coordinate system without checking it is in range. Stop
        /// mode index 0 (immediate) passes false, and index 1 (decelerate) passes true. Any other
        /// index does nothing.
        /// </summary>
        private void Stop()
        {
            MotionControllerBase motion = this.Motion;
            if (motion == null) return;
            int crd = this.comboBox_crd.SelectedIndex;
            switch (this.comboBox_stopmode.SelectedIndex)
            {
                case 0:
                    motion.LinerStop(crd, false);
                    break;
                case 1:
                    motion.LinerStop(crd, true);
                    break;
            }
        }
        #endregion

        private void button_run_Click(object sender, EventArgs e)
        {
            Run();
        }

        private void button_stop_Click(object sender, EventArgs e)
        {
            Stop();
        }

        /// <summary>
        /// Emergency-stops the whole controller, not just the selected coordinate system, and only
        /// when a connected controller is present.
        /// </summary>
        private void button_emgstop_Click(object sender, EventArgs e)
        {
            MotionControllerBase motion = this.Motion;
            if (motion == null || !motion.IsConnected) return;
            motion.EmgStop();
        }

        private void button_zero_Click(object sender, EventArgs e)
        {
            MotionControllerBase motion = this.Motion;
            if (motion == null || !motion.IsConnected) return;
            int axisnum = motion.AxisFeature.AxisNum;
            // Sets every axis's command position to 0. The encoder position is also reset only on
            // axes for which AxisIsServe returns true.
            for (int i = 0; i < axisnum; i++)
            {
                motion.SetPosition(i, 0);
                if (this.Motion.AxisIsServe(i))
                {
                    motion.SetEncoderPosition(i, 0);
                }
            }
        }

        /// <summary>
        /// Clicking empty space in the parameter area moves focus to panel4, so whichever input had
        /// focus loses it.
        /// </summary>
        private void panel4_MouseDown(object sender, MouseEventArgs e)
        {
            this.panel4.Focus();
        }

        private void flowLayoutPanel1_MouseDown(object sender, MouseEventArgs e)
        {
            this.panel4.Focus();
        }

        /// <summary>
        /// Each curve check box opens its chart window through the base class when checked and
        /// closes it when unchecked.
        /// </summary>
        void checkBox_curve_speed_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_curve_speed.Checked)
            {
                this.ShowCurveSpeedForm();
            }
            else
            {
                this.CloseCurveSpeedForm();
            }
        }

        void checkBox_curve_position_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_curve_position.Checked)
            {
                this.ShowCurvePositionForm();
            }
            else
            {
                this.CloseCurvePositionForm();
            }
        }

        void checkBox_curve_path_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_curve_path.Checked)
            {
                this.ShowCurvePathForm();
            }
            else
            {
                this.CloseCurvePathForm();
            }
        }

        void checkBox_tracefile_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_tracefile.Checked)
            {
                this.ShowTraceFileForm();
            }
            else
            {
                this.CloseTraceFileForm();
            }
        }

        /// <summary>
        /// Opens the gear settings dialog modally for the same controller.
        /// </summary>
        private void button_gear_set_Click(object sender, EventArgs e)
        {
            MotionTestGearEditForm form = new MotionTestGearEditForm(this.Motion);
            form.ShowDialog();
        }

        private void toolStripMenuItem_selectaxis_Click(object sender, EventArgs e)
        {
            if (this.Motion == null) return;
            int axisnum = this.Motion.AxisFeature.AxisNum;
            // The dialog receives the live SelectedAxis array. Nothing is copied back on OK; the
            // panel is only refreshed, so the selection reaches _Data through that shared array.
            bool[] selectedaxis = (bool[])this._Data.SelectedAxis.Value;
            MotionTestSelectAxisForm form = new MotionTestSelectAxisForm();
            form.AxisSelected = selectedaxis;
            DialogResult res = form.ShowDialog();
            if (res == DialogResult.OK)
            {
                this.motionControllerPropertySetPanel1.RefreshUI();
            }
        }




    }
}
