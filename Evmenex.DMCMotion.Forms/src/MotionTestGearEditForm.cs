/*
 * Dialog for per-axis gantry (gear follow) settings. The constructor fills a property object from
 * two sources: the Checked flags come from the shared GearConfig, and the follow and error-protect
 * values come from the controller's current settings. OK rebuilds all six config lists from the
 * edited values and saves them to gear.config. It then sends follow and error-protect settings to
 * the controller only for axes whose Checked flag is set. GearConfig is serializable, and its Load
 * falls back to an empty instance when nothing usable is read.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using DY.Core.Configs;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>龙门模式
    /// </summary>
    public partial class MotionTestGearEditForm : Form
    {
        /// <summary>
        /// Supplies the axis count and is read from and written to through the Gear* calls; when
        /// null, the dialog shows nothing and saves nothing.
        /// </summary>
        private MotionControllerBase _Motion = null;
        /// <summary>
        /// Shared instance held by the main form's test form; OK mutates and saves it, so that form
        /// sees the new lists without reloading.
        /// </summary>
        private GearConfig _Config = null;
        private PropertyData _Data = null;

        public MotionTestGearEditForm(MotionControllerBase motion)
        {
            InitializeComponent();

            _Motion = motion;
            // Used without a null check whenever a controller is given, so the shared config must
            // already exist.
            _Config = MotionFormContext.MainForm.MotionTestForm.GearConfig;

            if (_Motion != null)
            {
                int axisnum = _Motion.AxisFeature.AxisNum;

                _Data = new PropertyData(axisnum);
                for (int i = 0; i < axisnum; i++)
                {
                    // A saved Checked list can be shorter than the axis count, for example 2
                    // entries on a 4-axis controller; the extra axes keep the default false.
                    if (i < _Config.Checked.Count)
                    {
                        _Data.Checked.SetValue(i, _Config.Checked[i]);
                    }

                    // enabled is reused by both controller calls; the follow result is stored
                    // before the error-protect call overwrites it.
                    bool enabled = false;
                    int master = 0;
                    // Shows the controller's current follow settings; the saved GearEnabled and
                    // GearMaster lists are not read here.
                    _Motion.GearGetFollowProfile(i, ref enabled, ref master);
                    _Data.GearEnabled.SetValue(i, enabled);
                    _Data.GearMaster.SetValue(i, master);

                    int dstp = 0;
                    int emg = 0;
                    // dstp and emg receive the stop-with-deceleration and immediate-stop error
                    // values that feed the last two rows.
                    _Motion.GearGetErrorProtect(i, ref enabled, ref dstp, ref emg);
                    _Data.GearErrorEnabled.SetValue(i, enabled);
                    _Data.GearErrorDstp.SetValue(i, dstp);
                    _Data.GearErrorEmg.SetValue(i, emg);
                }

                this.motionControllerPropertySetPanel1.Motion = _Motion;
                this.motionControllerPropertySetPanel1.EditObject = _Data;
            }
        }

        private void MotionTestGearEditForm_Load(object sender, EventArgs e)
        {

        }
        /// <summary>修改确认
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_ok_Click(object sender, EventArgs e)
        {
            if (_Motion != null)
            {
                int axisnum = _Motion.AxisFeature.AxisNum;

                // Clearing then re-adding leaves every list with exactly axisnum entries, so
                // entries saved under a different axis count are dropped.
                _Config.Checked.Clear();
                _Config.GearEnabled.Clear();
                _Config.GearMaster.Clear();
                _Config.GearErrorEnabled.Clear();
                _Config.GearErrorDstp.Clear();
                _Config.GearErrorEmg.Clear();

                for (int i = 0; i < axisnum; i++)
                {
                    _Config.Checked.Add((bool)_Data.Checked.GetValue(i));
                    _Config.GearEnabled.Add((bool)_Data.GearEnabled.GetValue(i));
                    _Config.GearMaster.Add((int)_Data.GearMaster.GetValue(i));
                    _Config.GearErrorEnabled.Add((bool)_Data.GearErrorEnabled.GetValue(i));
                    _Config.GearErrorDstp.Add((int)_Data.GearErrorDstp.GetValue(i));
                    _Config.GearErrorEmg.Add((int)_Data.GearErrorEmg.GetValue(i));
                }
                // The config is saved before anything is sent to the controller, so unchecked axes
                // are stored too.
                _Config.Save();

                GearConfig config = _Config;
                for (int i = 0; i < axisnum; i++)
                {
                    // Only checked axes reach the controller; for example, Checked [true, false]
                    // updates axis 0 and leaves axis 1 as it was, although both are saved.
                    if (config.Checked[i])
                    {
                        // All lists were just rebuilt with axisnum entries, so these bounds checks
                        // hold for every i in this loop.
                        if (i < config.GearEnabled.Count && i < config.GearMaster.Count)
                        {
                            _Motion.GearSetFollowProfile(i, config.GearEnabled[i], config.GearMaster[i]);
                        }

                        if (i < config.GearErrorEnabled.Count && i < config.GearErrorDstp.Count && i < config.GearErrorEmg.Count)
                        {
                            _Motion.GearSetErrorProtect(i, config.GearErrorEnabled[i], config.GearErrorDstp[i], config.GearErrorEmg[i]);
                        }
                    }
                }
            }

            // Reports OK even when no controller was given and nothing changed.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
        /// <summary>取消修改
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button_cancel_Click(object sender, EventArgs e)
        {
            // Neither the config nor the controller is changed, because edits only ever lived in
            // the property object.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>属性数据
        /// </summary>
        class PropertyData : Controls.PropertyDataBase
        {
            /// <summary>
            /// Sets the length of ColumnNames and of every value array.
            /// </summary>
            private int _AxisNum = 0;

            private Controls.PropertyItem _Checked = new Controls.PropertyItem();
            private Controls.PropertyItem _GearEnabled = new Controls.PropertyItem();
            private Controls.PropertyItem _GearMaster = new Controls.PropertyItem();
            private Controls.PropertyItem _GearErrorEnabled = new Controls.PropertyItem();
            private Controls.PropertyItem _GearErrorDstp = new Controls.PropertyItem();
            private Controls.PropertyItem _GearErrorEmg = new Controls.PropertyItem();

            /// <summary>
            /// Columns are named 轴0, 轴1 and so on. Checked has an empty category, while the five
            /// gear items share one category. Flags use bool arrays, and the master axis and the
            /// two error thresholds use int arrays, all sized to the axis count.
            /// </summary>
            public PropertyData(int axisnum)
            {
                _AxisNum = axisnum;

                this.ColumnNames = new string[_AxisNum];
                for (int i = 0; i < _AxisNum; i++)
                {
                    this.ColumnNames[i] = string.Format("轴{0}", i);
                }

                _Checked.CategoryName = "";
                _Checked.DisplayName = "轴选择";
                _Checked.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Bool;
                _Checked.Value = new bool[_AxisNum];

                _GearEnabled.CategoryName = "龙门模式";
                _GearEnabled.DisplayName = "模式启用";
                _GearEnabled.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Bool;
                _GearEnabled.Value = new bool[_AxisNum];

                _GearMaster.CategoryName = "龙门模式";
                _GearMaster.DisplayName = "跟随主轴";
                _GearMaster.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Int;
                _GearMaster.Value = new int[_AxisNum];

                _GearErrorEnabled.CategoryName = "龙门模式";
                _GearErrorEnabled.DisplayName = "跟随误差启用";
                _GearErrorEnabled.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Bool;
                _GearErrorEnabled.Value = new bool[_AxisNum];

                _GearErrorDstp.CategoryName = "龙门模式";
                _GearErrorDstp.DisplayName = "减速停止误差";
                _GearErrorDstp.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Int;
                _GearErrorDstp.Value = new int[_AxisNum];

                _GearErrorEmg.CategoryName = "龙门模式";
                _GearErrorEmg.DisplayName = "立即停止误差";
                _GearErrorEmg.EditType = Evmenex.DMCMotion.Forms.Controls.PropertyEditTypes.Int;
                _GearErrorEmg.Value = new int[_AxisNum];
            }

            /// <summary>
            /// The form reads and writes values by axis index through these items.
            /// </summary>
            public Controls.PropertyItem Checked
            {
                get { return _Checked; }
            }

            public Controls.PropertyItem GearEnabled
            {
                get { return _GearEnabled; }
            }

            public Controls.PropertyItem GearMaster
            {
                get { return _GearMaster; }
            }

            public Controls.PropertyItem GearErrorEnabled
            {
                get { return _GearErrorEnabled; }
            }

            public Controls.PropertyItem GearErrorDstp
            {
                get { return _GearErrorDstp; }
            }

            public Controls.PropertyItem GearErrorEmg
            {
                get { return _GearErrorEmg; }
            }
        }

        /// <summary>龙门模式配置
        /// </summary>
        [Serializable]
        public class GearConfig : ConfigBase
        {
            /// <summary>
            /// Each list holds one entry per axis, in axis index order, as written by
            /// button_ok_Click.
            /// </summary>
            private List<bool> _Checked = new List<bool>();
            private List<bool> _GearEnabled = new List<bool>();
            public List<int> _GearMaster = new List<int>();
            private List<bool> _GearErrorEnabled = new List<bool>();
            private List<int> _GearErrorDstp = new List<int>();
            private List<int> _GearErrorEmg = new List<int>();

            public GearConfig()
            {
            }

            /// <summary>
            /// Only this getter replaces a null list with an empty one; the other getters return
            /// their field as it is.
            /// </summary>
            public List<bool> Checked
            {
                get
                {
                    if (_Checked == null)
                    {
                        _Checked = new List<bool>();
                    }
                    return _Checked;
                }
            }

            public List<bool> GearEnabled
            {
                get { return _GearEnabled; }
            }

            public List<int> GearMaster
            {
                get { return _GearMaster; }
            }

            public List<bool> GearErrorEnabled
            {
                get { return _GearErrorEnabled; }
            }

            public List<int> GearErrorDstp
            {
                get { return _GearErrorDstp; }
            }

            public List<int> GearErrorEmg
            {
                get { return _GearErrorEmg; }
            }

            /// <summary>
            /// Always writes to gear.config under the path MotionContext.GetSetPath gives.
            /// </summary>
            public override bool Save()
            {
                return base.Save(MotionContext.GetSetPath("gear.config"));
            }

            /// <summary>
            /// The as cast turns a failed load or an object of another type into null, and the
            /// method then returns a fresh config with empty lists.
            /// </summary>
            public static GearConfig Load()
            {
                GearConfig config = ConfigBase.Load(MotionContext.GetSetPath("gear.config")) as GearConfig;
                if (config == null)
                {
                    config = new GearConfig();
                }
                return config;
            }
        }
    }
}
