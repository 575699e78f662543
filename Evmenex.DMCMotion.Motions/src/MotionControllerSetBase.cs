/*
 * Holds a motion controller's tunable parameters as named setting items and moves them between
 * memory and an INI file. Each parameter is a SetItem that carries its display metadata, edit
 * type, range and value, which is either an array with one slot per axis or coordinate system, or
 * a single object. Init must run first to allocate those values from the controller's axis and
 * coordinate counts. LoadIni and SaveIni then use reflection to find every public SetItem property
 * and pass each item through FromIni/ToIni, which turn values into text and back with
 * ToValue/ToText.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Windows.Forms;
using DY.Core.Configs;
using System.Reflection;
using System.ComponentModel;

/*
 * MotionControllerSetBase说明
 * 1.提供了一套运动控制器参数封装机制，可以统一的获取参数、设置参数、并且把参数保存与加载到INI文件中
 */
namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// Subclasses create instances through the protected constructor, which binds the controller
    /// that supplies the axis and coordinate counts and the mode conversions used by ToValue and
    /// ToText.
    /// </summary>
    [Serializable]
    public class MotionControllerSetBase
    {
        public MotionControllerBase MotionController
        {
            get { return _MotionController; }
        }

        /// <summary>
        /// Gives 0 when no controller is bound, so Init then allocates empty per-axis arrays and
        /// FromIni/ToIni read and write no axis keys.
        /// </summary>
        public int AxisNum
        {
            get
            {
                if (_MotionController == null)
                    return 0;
                return _MotionController.AxisFeature.AxisNum;
            }
        }

        /// <summary>
        /// Same null rule as AxisNum; this count sizes the arrays of the Liner items and sets how
        /// many LinerSet keys are read and written.
        /// </summary>
        public int CoordinateNum
        {
            get
            {
                if (_MotionController == null)
                    return 0;
                return _MotionController.LinerFeature.CoordinateNum;
            }
        }

        /// <summary>
        /// Excluded from serialization, so a deserialized instance has a null controller; only the
        /// constructor assigns it, and the counts then report 0 while the controller-backed cases
        /// of ToValue/ToText would dereference null.
        /// </summary>
        [NonSerialized]
        MotionControllerBase _MotionController = null;

        /// <summary>
        /// 单个项目信息
        /// </summary>
        [Serializable]
        public class SetItem
        {
            /// <summary>
            /// One parameter: Type picks the INI section and how many slots it has, EditType picks
            /// the text conversion, and Name is the INI key. The name and category fields pair a
            /// resource id with fallback text.
            /// </summary>
            MotionControllerSetTypes _Type = MotionControllerSetTypes.Axis;
            bool _Enabled = true;
            string _Name = null;
            string _SettingName = null;
            string _CategoryNameId = null;
            string _CategoryName  = null;
            string _DisplayNameId = null;
            string _DisplayName  =null;
            double _CategoryOrder  =0;
            double _DisplayOrder =0;
            MotionControllerSetEditTypes _EditType = MotionControllerSetEditTypes.None;
            double _Min = 0;
            double _Max = 0;
            /// <summary>
            /// Either an array indexed by axis or coordinate system, or a single boxed value for
            /// Other items. It is null until Init assigns it, and LoadIni skips items whose Value
            /// is still null.
            /// </summary>
            object _Value = null;

            /// <summary>
            /// A flag set compared in IsDisabled; it defaults to None, so nothing is disabled
            /// unless a caller sets it.
            /// </summary>
            MotionControllerSetAxisTypes _DisabledAxisTypes = MotionControllerSetAxisTypes.None;

            /// <summary>
            /// Parameterless constructor, leaving every field at its default above: Axis type,
            /// enabled, null strings, zero orders and range, edit type None.
            /// </summary>
            public SetItem()
            { }

            /// <summary>
            /// Full constructor and the target of the whole overload chain below; it leaves Value
            /// and DisabledAxisTypes at their defaults.
            /// </summary>
            public SetItem(bool enabled,string categorynameid, string categoryname,double categoryorder,
                string displaynameid,string displayname, double displayorder,string name,
                string settingname, MotionControllerSetTypes type,MotionControllerSetEditTypes edittype,double min,double max)
            {
                _Enabled = enabled;
                _CategoryNameId = categorynameid;
                _CategoryName = categoryname;
                _CategoryOrder = categoryorder;
                _DisplayNameId = displaynameid;
                _DisplayName = displayname;
                _DisplayOrder = displayorder;
                _Name = name;
                _SettingName = settingname;
                _Type = type;
                _EditType = edittype;
                _Min = min;
                _Max = max;
            }

            /// <summary>
            /// Same as the full constructor with enabled forced to true.
            /// </summary>
            public SetItem(string categorynameid, string categoryname, double categoryorder,
                string displaynameid,string displayname, double displayorder,string name,
                string settingname, MotionControllerSetTypes type, MotionControllerSetEditTypes edittype, double min, double max)
                : this(true,categorynameid,categoryname,categoryorder,displaynameid,displayname,displayorder,name,settingname,type,edittype,min,max)
            { }

            /// <summary>
            /// Category order defaults to 0; a display name id follows the category name directly,
            /// so argument position is what tells the overloads apart.
            /// </summary>
            public SetItem(string categorynameid, string categoryname,
                string displaynameid, string displayname, double displayorder, string name,
                string settingname, MotionControllerSetTypes type, MotionControllerSetEditTypes edittype, double min, double max)
                : this(categorynameid,categoryname,0,displaynameid,displayname,displayorder,name,settingname,type,edittype,min,max)
            { }

            /// <summary>
            /// Omits the setting name, which ends up null; the INI key comes from Name, so this
            /// makes no difference to loading or saving.
            /// </summary>
            public SetItem(string categorynameid, string categoryname, double categoryorder,
                string displaynameid, string displayname, double displayorder, string name,
                MotionControllerSetTypes type, MotionControllerSetEditTypes edittype, double min, double max)
                : this(categorynameid, categoryname, categoryorder, displaynameid, displayname, displayorder, name, null, type, edittype, min, max)
            { }

            /// <summary>
            /// Shortest form: enabled true, category order 0 and a null setting name.
            /// </summary>
            public SetItem(string categorynameid, string categoryname,
                string displaynameid, string displayname, double displayorder, string name,
                MotionControllerSetTypes type, MotionControllerSetEditTypes edittype, double min, double max)
                : this(categorynameid, categoryname, 0, displaynameid, displayname, displayorder, name,null,type, edittype, min, max)
            { }

            public MotionControllerSetTypes Type
            {
                get { return _Type; }
                set { _Type = value; }
            }

            public bool Enabled
            {
                get { return _Enabled; }
                set { _Enabled = value; }
            }

            public string Name
            {
                get { return _Name; }
                set { _Name = value; }
            }


            /// <summary>
            /// Not read anywhere in this class; FromIni and ToIni build their keys from Name alone.
            /// </summary>
            public string SettingName
            {
                get { return _SettingName; }
                set { _SettingName = value; }
            }

            public string CategoryNameId
            {
                get { return _CategoryNameId; }
                set { _CategoryNameId = value; }
            }

            /// <summary>
            /// With no resource id the stored text is returned as is; otherwise the lookup goes
            /// through AppGlobal with the stored text passed as the second argument. The setter
            /// only changes that stored text, never the id.
            /// </summary>
            public string CategoryName
            {
                get
                {
                    if (string.IsNullOrEmpty(_CategoryNameId))
                        return _CategoryName;
                    return AppGlobal.Instance.GetString(_CategoryNameId, _CategoryName);
                }
                set
                {
                    _CategoryName = value;
                }
            }

            public string DisplayNameId
            {
                get { return _DisplayNameId; }
                set { _DisplayNameId = value; }
            }

            /// <summary>
            /// Resolved the same way as CategoryName: stored text when the id is null or empty,
            /// otherwise the AppGlobal lookup with the stored text as second argument.
            /// </summary>
            public string DisplayName
            {
                get
                {
                    if (string.IsNullOrEmpty(_DisplayNameId))
                        return _DisplayName;
                    return AppGlobal.Instance.GetString(_DisplayNameId, _DisplayName);
                }
                set
                {
                    _DisplayName = value;
                }
            }

            /// <summary>
            /// Of the items declared below, only _SetAcc (-1000), _SetHomeDir (-999), _SetEL (-998)
            /// and _SetSoftEL (-997) carry a nonzero category order; every other item keeps 0.
            /// </summary>
            public double CategoryOrder
            {
                get { return _CategoryOrder; }
                set { _CategoryOrder = value; }
            }

            public double DisplayOrder
            {
                get { return _DisplayOrder; }
                set { _DisplayOrder = value; }
            }

            public MotionControllerSetEditTypes EditType
            {
                get { return _EditType; }
                set { _EditType = value; }
            }

            public double Min
            {
                get { return _Min; }
                set { _Min = value; }
            }

            public double Max
            {
                get { return _Max; }
                set { _Max = value; }
            }

            public object Value
            {
                get { return _Value; }
                set { _Value = value; }
            }

            /// <summary>
            /// True for any CLR array, whatever its element type, such as the double[], bool[] or
            /// enum arrays that Init assigns.
            /// </summary>
            public bool IsArray
            {
                get
                {
                    if (_Value == null)
                        return false;
                    if (_Value is Array)
                        return true;
                    return false;
                }
            }

            public MotionControllerSetAxisTypes DisabledAxisTypes
            {
                get { return _DisabledAxisTypes; }
                set { _DisabledAxisTypes = value; }
            }

            /// <summary>
            /// Does nothing when Value is null or a single value. For arrays, Array.SetValue throws
            /// when the index is out of range or the value does not match the element type, for
            /// example a double stored into a bool[].
            /// </summary>
            public void SetValue(int index,object value)
            {
                if (_Value == null)
                    return;
                if (!IsArray)
                    return;
                Array array = _Value as Array;
                array.SetValue(value, index);
            }

            /// <summary>
            /// Returns null for a null or non-array value and for any index at or past the array
            /// length, so callers cannot tell a missing slot from a stored null.
            /// </summary>
            public object GetValue(int index)
            {
                if (_Value == null)
                    return null;
                if (!IsArray)
                    return null;
                Array array = _Value as Array;
                if (!(index < array.Length))
                    return null;
                return array.GetValue(index);
            }

            /// <summary>
            /// A None disabled set always answers false. Otherwise every flag in axistype must be
            /// in the disabled set; with disabled A|B, asking A gives true and asking A|C gives
            /// false.
            /// </summary>
            public bool IsDisabled(MotionControllerSetAxisTypes axistype)
            {
                if (_DisabledAxisTypes == MotionControllerSetAxisTypes.None)
                    return false;

                // When axistype itself is None and the disabled set is not, the masked result is 0
                // and equals the query, so the answer is true.
                return (_DisabledAxisTypes & axistype) == axistype;
            }
        }

        #region //基本设置

        /// <summary>
        /// Arguments run: category id and text, category order, display id and text, display order,
        /// INI key, setting name, section type, edit type, min, max. Items in one category share
        /// the same category id.
        /// </summary>
        SetItem _SetPulseMode = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_5", "脉冲模式", 0, "PULSET","PulseSet",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.PulseMode, 0, 1000000000);
        /// <summary>
        /// Init gives this item a double[] with one slot per axis; FromIni/ToIni read and write it
        /// as ACC1..ACCn in the AxisSet section, or as plain ACC when there is exactly one axis.
        /// </summary>
        SetItem _SetAcc = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", -1000, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_2", "加速度", 3, "ACC", "ACC",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 100000000);
        SetItem _SetDec = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_3", "减速度", 4, "DEC","DeACC",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetStartSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_4", "初始速度", 1, "STARTSPEED", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_6", "定位速度", 2, "SPEED","LocateSpeed", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetSCurveEnabled = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_7", "S速度启用", 5, "SCURVEENABLED","IfSCurve",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetSCurve = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_8", "S速度", 6, "SCURVE","SCurveSet",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1);
        SetItem _SetCompensation = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1","基本设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_9", "补偿设置", 7, "COMPENSATION","Compensate",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, -1000000000, 1000000000);

        public SetItem SetPulseMode
        {
            get { return _SetPulseMode; }
        }

        public SetItem SetAcc
        {
            get { return _SetAcc; }
        }

        public SetItem SetDec
        {
            get { return _SetDec; }
        }

        public SetItem SetStartSpeed
        {
            get { return _SetStartSpeed; }
        }

        public SetItem SetSpeed
        {
            get { return _SetSpeed; }
        }

        public SetItem SetSCurveEnabled
        {
            get { return _SetSCurveEnabled; }
        }

        public SetItem SetSCurve
        {
            get { return _SetSCurve; }
        }

        public SetItem SetCompensation
        {
            get { return _SetCompensation; }
        }
        #endregion
        #region //回零设置
        /// <summary>
        /// Direction edit type: ToValue maps "0" to false and any other integer to true, which
        /// matches the bool[] that Init assigns here.
        /// </summary>
        SetItem _SetHomeDir = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10","回零设置", -999, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_11", "回零方向", 1, "HOMEDIR","IfZeroPlus", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Direction, 0, 0);
        /// <summary>
        /// HomeMode edit type: text is turned into a HomeModes value through the controller's
        /// HomeModeFromInt, so the bound controller decides what each saved integer means.
        /// </summary>
        SetItem _SetHomeMode = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10","回零设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_12", "回零模式", 0, "HOMEMODE","ZeroMode", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.HomeMode, 0, 0);
        SetItem _SetHomeSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_13", "回零速度", 2, "HOMESPEED", "ZeroSpeed",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetHomeInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10","回零设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 3, "HOMEINVERT","IfHomeHighValid", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetHomeDir
        {
            get{ return _SetHomeDir;}
        }

        public SetItem SetHomeMode
        {
            get { return _SetHomeMode; }
        }

        public SetItem SetHomeSpeed
        {
            get { return _SetHomeSpeed; }
        }

        public SetItem SetHomeInvert
        {
            get { return _SetHomeInvert; }
        }
        #endregion

        #region //编码器设置

        /// <summary>
        /// EncodeMode and HandMode (below) are also converted through the controller, so loading
        /// these items needs a bound controller.
        /// </summary>
        SetItem _SetEncodeMode = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_15", "编码器设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_16", "编码器模式", 0, "ENCODEMODE", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.EncodeMode, 0, 0);

        public SetItem SetEncodeMode
        {
            get { return _SetEncodeMode; }
        }
        #endregion

        #region //手轮设置
        SetItem _SetHandMode = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_17", "手轮设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_18", "手轮模式", 0, "HANDMODE", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.HandMode, 0, 0);

        public SetItem SetHandMode
        {
            get { return _SetHandMode; }
        }
        #endregion

        #region //软限位设置
        /// <summary>
        /// This category has five items; SoftELFWD and SoftELREV allow negative positions, with min
        /// -1000000000.
        /// </summary>
        SetItem _SetSoftEL = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_19", "软限位设置", -997, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_20", "限位启用", 0, "SOFTEL","IfSoftLimit", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetSoftELEncode = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_19", "软限位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_21", "编码器启用", 5, "SOFTELENCODE", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetSoftELFWD = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_19", "软限位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_22", "软限位正",2, "SOFTELFWD","SoftLimitPlus", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, -1000000000, 1000000000);
        SetItem _SetSoftELREV = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_19", "软限位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_23", "软限位负",3, "SOFTELREV","SoftLimitDec", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, -1000000000, 1000000000);
        /// <summary>
        /// Its edit type is StopMode, which ToValue and ToText treat as a 0/1 bool, matching the
        /// bool[] that Init assigns.
        /// </summary>
        SetItem _SetSoftELDec = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_19", "软限位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_24", "停止模式", 4, "SOFTELDEC","IfDecWhenSoftLimit", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.StopMode, 0, 0);

        public SetItem SetSoftEL
        {
            get { return _SetSoftEL; }
        }

        public SetItem SetSoftELEncode
        {
            get { return _SetSoftELEncode; }
        }

        public SetItem SetSoftELFWD
        {
            get { return _SetSoftELFWD; }
        }

        public SetItem SetSoftELREV
        {
            get { return _SetSoftELREV; }
        }

        public SetItem SetSoftELDec
        {
            get { return _SetSoftELDec; }
        }

        #endregion

        #region //硬限位设置
        /// <summary>
        /// A null setting name is passed explicitly here; Name "EL" is still the INI key.
        /// </summary>
        SetItem _SetEL = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_25", "硬限位设置", -998, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_26", "硬限位启用", 0, "EL", null, MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetELInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_25", "硬限位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_27", "有效电平", 2, "ELINVERT","IfELHighValid", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);
        SetItem _SetELDec = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_25", "硬限位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_28", "停止模式", 1, "ELDEC", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.StopMode, 0, 0);

        public SetItem SetEL
        {
            get { return _SetEL; }
        }

        public SetItem SetELInvert
        {
            get { return _SetELInvert; }
        }

        public SetItem SetELDec
        {
            get { return _SetELDec; }
        }
        #endregion
        #region//伺服到位设置
        SetItem _SetINP = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_29", "伺服到位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_30", "到位启用", 0, "INP","IfINPValid", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        /// <summary>
        /// Several items across categories reuse the display id ending in _14, with different
        /// fallback text stored on each.
        /// </summary>
        SetItem _SetINPInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_29", "伺服到位设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 1, "INPINVERT","IfINPHighValid", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetINP
        {
            get { return _SetINP; }
        }

        public SetItem SetINPInvert
        {
            get { return _SetINPInvert; }
        }
        #endregion
        #region //伺服报警
        SetItem _SetALM = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_31", "伺服报警设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_32", "报警启用", 0, "ALM", "IfAlarmValid",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetALMInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_31", "伺服报警设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 1, "ALMINVERT", "IfAlarmHighValid",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetALM
        {
            get { return _SetALM; }
        }

        public SetItem SetALMInvert
        {
            get { return _SetALMInvert; }
        }
        #endregion

        #region //伺服减速
        SetItem _SetSD = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_33", "减速设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_34", "减速启用", 0, "SD","IfSDValid", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetSDInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_33", "减速设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 1, "SDINVERT", "IfSDHighValid",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetSD
        {
            get { return _SetSD; }
        }

        public SetItem SetSDInvert
        {
            get { return _SetSDInvert; }
        }
        #endregion

        #region //伺服误差清除
        SetItem _SetERC = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_35", "误差清除设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_36", "误差清除启用", 0, "ERC","IfERCOut", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetERCInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_35", "误差清除设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 1, "ERCINVERT", "IfERCHighValid",MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetERC
        {
            get { return _SetERC; }
        }

        public SetItem SetERCInvert
        {
            get { return _SetERCInvert; }
        }
        #endregion

        #region //矢量速度
        /// <summary>
        /// Liner items use CoordinateNum instead of AxisNum, both for their array length in Init
        /// and for the key count in the LinerSet section.
        /// </summary>
        SetItem _SetVSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_37", "插补设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_38", "插补速度", 0, "VSPEED","VectSpeed", MotionControllerSetTypes.Liner, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetVAcc = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_37", "插补设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_39", "加速度", 1, "VACC","VectACC", MotionControllerSetTypes.Liner, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetVDec = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_37", "插补设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_40", "减速度", 2, "VDEC","VectDeACC", MotionControllerSetTypes.Liner, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetVSCurveEnabled = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_37", "插补设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_41", "S速度启用", 3, "VSCURVEENALBED","IfVectSCurve", MotionControllerSetTypes.Liner, MotionControllerSetEditTypes.Bool, 0, 1);
        SetItem _SetVSCurve = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_37", "插补设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_42", "S速度", 4, "VSCURVE","VectSCurveSet", MotionControllerSetTypes.Liner, MotionControllerSetEditTypes.Double, 0, 1);

        public SetItem SetVSpeed
        {
            get { return _SetVSpeed; }
        }

        public SetItem SetVAcc
        {
            get { return _SetVAcc; }
        }

        public SetItem SetVDec
        {
            get { return _SetVDec; }
        }

        public SetItem SetVSCurveEnabled
        {
            get { return _SetVSCurveEnabled; }
        }

        public SetItem SetVSCurve
        {
            get { return _SetVSCurve; }
        }
        #endregion

        #region //其他
        /// <summary>
        /// Other items hold a single value, not an array, and are stored once in OtherSet under
        /// their bare key because their slot count is 1.
        /// </summary>
        SetItem _SetInFilter = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_43", "输入设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_44", "滤波次数", 0, "INFILTER","InFilterSet", MotionControllerSetTypes.Other, MotionControllerSetEditTypes.Int, 0, 255);
        /// <summary>
        /// INI key "EMG"; the setting name overload used here leaves it null.
        /// </summary>
        SetItem _SetEMGEnabled = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_45", "急停设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_46", "急停启用", 0, "EMG", MotionControllerSetTypes.Other, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetEMGInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_45", "急停设置", 0, "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 1, "EMGInvert", "IfEMGHighValid",MotionControllerSetTypes.Other, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetInFilter
        {
            get { return _SetInFilter; }
        }

        public SetItem SetEMGEnabled
        {
            get { return _SetEMGEnabled; }
        }

        public SetItem SetEMGInvert
        {
            get { return _SetEMGInvert; }
        }

        #endregion

        #region //初始化
        /// <summary>
        /// Protected, so only subclasses can create a settings set; a null controller is accepted
        /// and makes both counts 0.
        /// </summary>
        protected MotionControllerSetBase(MotionControllerBase motion)
        {
            _MotionController = motion;
        }

        
        /// <summary>
        /// Must run before LoadIni, which skips items whose Value is null. Calling it again
        /// replaces every array and scalar with defaults and throws away loaded values. Element
        /// types must match what ToValue returns for the item's edit type, or FromIni's
        /// Array.SetValue throws.
        /// </summary>
        public virtual void Init()
        {
            // Counts are read once here; if the controller's counts change later, the arrays keep
            // their old lengths while FromIni/ToIni loop over the new counts.
            int axisnum = AxisNum;
            int linernum = CoordinateNum;

            #region //基本设置
            // New arrays hold the element type's default: 0.0 for double, false for bool, and the
            // zero member of each enum.
            _SetAcc.Value = new double[axisnum];
            _SetDec.Value = new double[axisnum];
            _SetStartSpeed.Value = new double[axisnum];
            _SetSpeed.Value = new double[axisnum];
            _SetSCurveEnabled.Value = new bool[axisnum];
            _SetSCurve.Value = new double[axisnum];
            _SetPulseMode.Value = new PulseModes[axisnum];
            _SetCompensation.Value = new double[axisnum];
            #endregion

            #region //回零
            _SetHomeDir.Value = new bool[axisnum];
            _SetHomeMode.Value = new HomeModes[axisnum];
            _SetHomeSpeed.Value = new double[axisnum];
            _SetHomeInvert.Value = new bool[axisnum];
            #endregion

            #region //编码器
            _SetEncodeMode.Value = new EncodeModes[axisnum];
            #endregion

            #region //手轮
            _SetHandMode.Value = new HandwheelModes[axisnum];
            #endregion

            #region //软限位
            _SetSoftEL.Value = new bool[axisnum];
            _SetSoftELEncode.Value = new bool[axisnum];
            _SetSoftELFWD.Value = new double[axisnum];
            _SetSoftELREV.Value = new double[axisnum];
            _SetSoftELDec.Value = new bool[axisnum];
            #endregion

            #region //硬限位
            _SetEL.Value = new bool[axisnum];
            _SetELInvert.Value = new bool[axisnum];
            _SetELDec.Value = new bool[axisnum];
            #endregion

            #region//伺服
            _SetINP.Value = new bool[axisnum];
            _SetINPInvert.Value = new bool[axisnum];
            _SetALM.Value = new bool[axisnum];
            _SetALMInvert.Value = new bool[axisnum];
            _SetSD.Value = new bool[axisnum];
            _SetSDInvert.Value = new bool[axisnum];
            _SetERC.Value = new bool[axisnum];
            _SetERCInvert.Value = new bool[axisnum];
            #endregion

            #region //插补速度
            // With CoordinateNum 0 these arrays are empty, and the LinerSet keys are neither read
            // nor written.
            _SetVSpeed.Value = new double[linernum];
            _SetVAcc.Value = new double[linernum];
            _SetVDec.Value = new double[linernum];
            _SetVSCurveEnabled.Value = new bool[linernum];
            _SetVSCurve.Value = new double[linernum];
            #endregion

            #region //输入滤波
            // A boxed int, matching the Int edit type, so ToText's val.ToString() and ToValue's
            // Convert.ToInt32 round trip it.
            _SetInFilter.Value = 0;
            #endregion

            #region //急停
            // Starts as true, unlike the per-axis bools; since this is a single value, FromIni
            // replaces it whole instead of writing into an array.
            _SetEMGEnabled.Value = true;
            _SetEMGInvert.Value = false;
            #endregion
        }

        /// <summary>
        /// Turns one INI text value into a typed value by edit type. Edit types without a case
        /// return null, and FromIni then leaves the stored value unchanged. Non-numeric text makes
        /// Convert throw a FormatException, which reaches the caller of LoadIni.
        /// </summary>
        protected virtual object ToValue(MotionControllerSetEditTypes edittype, string txt)
        {
            object setvalue = null;
            switch (edittype)
            {
                case MotionControllerSetEditTypes.Bool:
                    {
                        // Any integer except 0 becomes true, so "2" and "-1" also load as true;
                        // text such as "True" is not an integer and throws.
                        setvalue = Convert.ToInt32(txt) == 0 ? false : true;
                    }
                    break;
                case MotionControllerSetEditTypes.Int:
                    {
                        setvalue = Convert.ToInt32(txt);
                    }
                    break;
                case MotionControllerSetEditTypes.Double:
                    {
                        setvalue = Convert.ToDouble(txt);
                    }
                    break;
                case MotionControllerSetEditTypes.String:
                    {
                        setvalue = txt;
                    }
                    break;
                case MotionControllerSetEditTypes.Direction:
                    {
                        setvalue = Convert.ToInt32(txt) == 0 ? false : true;
                    }
                    break;
                case MotionControllerSetEditTypes.HomeMode:
                    {
                        // Mode-like values are mapped through the bound controller; a null
                        // controller makes these cases throw NullReferenceException.
                        setvalue = _MotionController.HomeModeFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.PulseMode:
                    {
                        setvalue = _MotionController.PulseModeFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.EncodeMode:
                    {
                        setvalue = _MotionController.EncodeModeFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.HandMode:
                    {
                        setvalue = _MotionController.HandwheelModeFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.HomeSpeedMode:
                    {
                        setvalue = _MotionController.HomeSpeedModeFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.IOIn:
                    {
                        setvalue = Convert.ToInt32(txt);
                    }
                    break;
                case MotionControllerSetEditTypes.IOOut:
                    {
                        setvalue = Convert.ToInt32(txt);
                    }
                    break;
                case MotionControllerSetEditTypes.AxisIOInMap:
                    {
                        // Expects at least three '|' separated parts: the map type as an enum
                        // ordinal, the index, and the filter time. For example "2|5|0.01" gives
                        // ORG, index 5 and 0.01. Fewer parts throw IndexOutOfRangeException.
                        string[] values = txt.Split('|');
                        setvalue = new AxisIOInMapItem()
                        {
                            IOMapType = (AxisIOInMapTypes)Convert.ToInt32(values[0]),
                            IOMapIndex = Convert.ToInt32(values[1]),
                            IOFilterTime = Convert.ToDouble(values[2])
                        };
                    }
                    break;
                case MotionControllerSetEditTypes.IOLogic:
                    {
                        setvalue = Convert.ToInt32(txt) == 0 ? false : true;
                    }
                    break;
                case MotionControllerSetEditTypes.StopMode:
                    {
                        setvalue = Convert.ToInt32(txt) == 0 ? false : true;
                    }
                    break;
                case MotionControllerSetEditTypes.PositionSource:
                    {
                        setvalue = _MotionController.PositionSourceFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.ELEnableType:
                    {
                        setvalue = _MotionController.ELEnableTypeFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.ELLogicType:
                    {
                        setvalue = _MotionController.ELLogicTypeFromInt(Convert.ToInt32(txt));
                    }
                    break;
                case MotionControllerSetEditTypes.ELStopType:
                    {
                        setvalue = _MotionController.ELStopTypeFromInt(Convert.ToInt32(txt));
                    }
                    break;
            }

            return setvalue;
        }

        /// <summary>
        /// Inverse of ToValue, giving the text that ToIni writes. Edit types without a case give an
        /// empty string, which FromIni skips on the next load, so such a value is not restored.
        /// </summary>
        protected virtual string ToText(MotionControllerSetEditTypes edittype, object val)
        {

            string txt = "";
            switch (edittype)
            {
                case MotionControllerSetEditTypes.Bool:
                    {
                        // Bools are saved as "1" or "0" so ToValue's integer test reads them back;
                        // val must be a non-null bool for the cast.
                        txt = (((bool)val) ? 1 : 0).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.Int:
                    {
                        txt = val.ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.Double:
                    {
                        // Uses the current culture's number format, so a file written under a
                        // culture with a comma decimal separator reads back the same only under a
                        // matching culture.
                        txt = val.ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.String:
                    {
                        txt = val.ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.Direction:
                    {
                        txt = (((bool)val) ? 1 : 0).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.HomeMode:
                    {
                        // The enum is passed back through the controller's conversion, so the
                        // saved integer is whatever that controller uses, not the enum's own
                        // value.
                        txt = _MotionController.HomeModeToInt((HomeModes)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.HomeModeEx:
                    {
                        txt = val.ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.PulseMode:
                    {
                        txt = _MotionController.PulseModeToInt((PulseModes)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.EncodeMode:
                    {
                        txt = _MotionController.EncodeModeToInt((EncodeModes)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.HandMode:
                    {
                        txt = _MotionController.HandwheelModeToInt((HandwheelModes)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.HomeSpeedMode:
                    {
                        txt = _MotionController.HomeSpeedModeToInt((HomeSpeedModes)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.IOIn:
                    {
                        txt = val.ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.IOOut:
                    {
                        txt = val.ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.AxisIOInMap:
                    {
                        // Writes the layout ToValue splits: the enum ordinal, '|', the index, '|',
                        // the filter time, for example "2|5|0.01".
                        AxisIOInMapItem item = val as AxisIOInMapItem;
                        StringBuilder sb = new StringBuilder();
                        sb.Append(((int)item.IOMapType).ToString());
                        sb.Append("|");
                        sb.Append(item.IOMapIndex.ToString());
                        sb.Append("|");
                        sb.Append(item.IOFilterTime.ToString());

                        txt = sb.ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.IOLogic:
                    {
                        txt = (((bool)val) ? 1 : 0).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.StopMode:
                    {
                        txt = (((bool)val) ? 1 : 0).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.PositionSource:
                    {
                        txt = _MotionController.PositionSourceToInt((PositionSources)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.ELEnableType:
                    {
                        txt = _MotionController.ELEnableTypeToInt((MotionControllerELEnableTypes)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.ELLogicType:
                    {
                        txt = _MotionController.ELLogicTypeToInt((MotionControllerELLogicTypes)val).ToString();
                    }
                    break;
                case MotionControllerSetEditTypes.ELStopType:
                    {
                        txt = _MotionController.ELStopTypeToInt((MotionControllerELStopTypes)val).ToString();
                    }
                    break;
            }

            return txt;
        }
        #endregion

        #region //配置文件
        /// <summary>
        /// Reads values from the INI file at path into every public SetItem property, including
        /// ones declared by subclasses, since GetType gives the runtime type. Disabled items, items
        /// with no Name and items Init has not filled are skipped.
        /// </summary>
        public void LoadIni(string path)
        {
            IniFile ini = new IniFile(path);

            Type type = this.GetType();
            // Every public instance getter is called, including DefaultIniPath, whose getter
            // creates the config directory if it does not exist.
            PropertyInfo[] pis = type.GetProperties(BindingFlags.Public | BindingFlags.Instance);
            for (int i = 0; i < pis.Length; i++)
            {
                PropertyInfo pi = pis[i];
                // Properties of other types, such as MotionController, AxisNum and CoordinateNum,
                // give null through the 'as' cast and are skipped.
                SetItem item = pi.GetValue(this, null) as SetItem;
                if (item == null)
                    continue;
                if (!item.Enabled)
                    continue;
                if (string.IsNullOrEmpty(item.Name))
                    continue;
                if (item.Value == null)
                    continue;

                FromIni(ini, item);
            }
        }

        /// <summary>
        /// Picks the section and slot count from the item's type: AxisSet with AxisNum slots,
        /// LinerSet with CoordinateNum slots, OtherSet with one. With more than one slot the keys
        /// are Name1..NameN, otherwise the bare Name. Missing or empty entries keep the current
        /// value.
        /// </summary>
        protected virtual void FromIni(IniFile ini, SetItem item)
        {
            int num = 0;
            string section = null;
            string key = item.Name;
            // A type outside these three leaves num at 0 and section null, so the loop below does
            // not run and the item is left as it is.
            if (item.Type == MotionControllerSetTypes.Axis)
            {
                num = AxisNum;
                section = "AxisSet";
            }
            else if (item.Type == MotionControllerSetTypes.Liner)
            {
                num = CoordinateNum;
                section = "LinerSet";
            }
            else if (item.Type == MotionControllerSetTypes.Other)
            {
                num = 1;
                section = "OtherSet";
            }

            object value = item.Value;
            if (value != null)
            {
                for (int i = 0; i < num; i++)
                {
                    string txt = null;
                    // The suffix depends only on the count: with 4 axes, ACC is read as
                    // ACC1..ACC4, but with exactly 1 axis it is read as plain ACC, the same form
                    // used for Other items.
                    if (num > 1)
                    {
                        ini.ReadValue(section, string.Format("{0}{1}",key,i+1), ref txt);
                    }
                    else
                    {
                        ini.ReadValue(section, key, ref txt);
                    }

                    // An absent key or an empty string both keep the value that Init or an earlier
                    // load put in that slot.
                    if (!string.IsNullOrEmpty(txt))
                    {
                        MotionControllerSetEditTypes edittype = item.EditType;
                        // Conversion errors are not caught here, so one malformed entry stops the
                        // rest of the LoadIni pass.
                        object val = ToValue(edittype, txt);
                        if (val != null)
                        {
                            // Slot i must be inside the array; an array shorter than num, for
                            // example one sized before the axis count grew, throws on SetValue.
                            if (value is Array)
                            {
                                Array a = value as Array;
                                a.SetValue(val, i);
                            }
                            else
                            {
                                // Replaces a single value whole; for a single value, num is 1 in
                                // practice, so this runs at most once.
                                item.Value = val;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes every enabled, named public SetItem to the INI file at path. Unlike LoadIni it
        /// does not test Value here, because ToIni skips null values itself.
        /// </summary>
        public void SaveIni(string path)
        {
            IniFile ini = new IniFile(path);

            Type type = this.GetType();
            PropertyInfo[] pis = type.GetProperties(BindingFlags.Public | BindingFlags.Instance);
            for (int i = 0; i < pis.Length; i++)
            {
                PropertyInfo pi = pis[i];
                SetItem item = pi.GetValue(this, null) as SetItem;
                if (item == null)
                    continue;
                if (!item.Enabled)
                    continue;
                if (string.IsNullOrEmpty(item.Name))
                    continue;

                ToIni(ini, item);
            }
        }

        /// <summary>
        /// Mirror of FromIni: the same section choice, slot count and key naming, so a file written
        /// here is read back under the same keys when the counts are unchanged.
        /// </summary>
        protected virtual void ToIni(IniFile ini, SetItem item)
        {
            int num = 0;
            string section = null;
            string key = item.Name;
            if (item.Type == MotionControllerSetTypes.Axis)
            {
                num = AxisNum;
                section = "AxisSet";
            }
            else if (item.Type == MotionControllerSetTypes.Liner)
            {
                num = CoordinateNum;
                section = "LinerSet";
            }
            else if (item.Type == MotionControllerSetTypes.Other)
            {
                num = 1;
                section = "OtherSet";
            }

            object value = item.Value;
            if (value != null)
            {
                MotionControllerSetEditTypes edittype = item.EditType;
                for (int i = 0; i < num; i++)
                {
                    object val = null;
                    // An array must hold at least num elements, or GetValue(i) throws; a single
                    // value is written once when num is 1.
                    if (value is Array)
                    {
                        val = (value as Array).GetValue(i);
                    }
                    else
                    {
                        val = value;
                    }

                    // Edit types that ToText does not handle are written as empty strings.
                    string txt = ToText(edittype, val);

                    // Same rule as FromIni: keys get a one-based suffix only when there is more
                    // than one slot, so with 2 coordinate systems VSPEED is written as VSPEED1 and
                    // VSPEED2.
                    if (num > 1)
                    {
                        ini.WriteValue(section, string.Format("{0}{1}", key, i + 1), txt);
                    }
                    else
                    {
                        ini.WriteValue(section, key, txt);
                    }
                }
            }
        }

        /// <summary>
        /// Resolves path under a "config" folder beside the application executable and creates the
        /// file's parent directory. A relative path with subfolders creates them too, and an
        /// absolute path replaces the base through Path.Combine.
        /// </summary>
        public static string GetConfigPath(string path)
        {   
            string config_path = Path.Combine(Application.StartupPath, "config");
            config_path = Path.Combine(config_path,path);
            // The parent of the combined path is created, not the path itself, so the INI file
            // name is never made into a folder.
            string config_dir = Path.GetDirectoryName(config_path);
            if (!Directory.Exists(config_dir))
            {
                Directory.CreateDirectory(config_dir);
            }

            return config_path;
        }

        /// <summary>
        /// Virtual so a subclass can point the default load and save at another file; the base
        /// resolves to motioncontroller.ini under the config folder.
        /// </summary>
        public virtual string DefaultIniPath
        {
            get
            {
                return GetConfigPath("motioncontroller.ini");
            }
        }

        /// <summary>
        /// Reads from DefaultIniPath; as with LoadIni(path), Init must have run or every item is
        /// skipped.
        /// </summary>
        public void LoadIni()
        {
            LoadIni(DefaultIniPath);
        }

        public void SaveIni()
        {
            SaveIni(DefaultIniPath);
        }

        #endregion

        #region //IO映射
        /// <summary>
        /// The declared order sets the ordinals saved by ToText and parsed by ToValue: ELP 0, ELN
        /// 1, ORG 2, ALM 3, RDY 4, INP 5, IO 6. Reordering the members changes how existing files
        /// are read.
        /// </summary>
        public enum AxisIOInMapTypes
        {
            ELP,
            ELN,
            ORG,
            ALM,
            RDY,
            INP,
            IO
        }

        /// <summary>
        /// 轴IO映射元件项
        /// </summary>
        [Serializable]
        public class AxisIOInMapItem
        {
            /// <summary>
            /// Defaults to IO, index 0 and filter 0; the three fields match the three '|' separated
            /// parts in the saved text.
            /// </summary>
            AxisIOInMapTypes _IOMapType = AxisIOInMapTypes.IO;
            int _IOMapIndex = 0;
            double _IOFilterTime = 0;

            public AxisIOInMapTypes IOMapType
            {
                get { return _IOMapType; }
                set { _IOMapType = value; }
            }

            public int IOMapIndex
            {
                get { return _IOMapIndex; }
                set { _IOMapIndex = value; }
            }

            public double IOFilterTime
            {
                get { return _IOFilterTime; }
                set { _IOFilterTime = value; }
            }

            /// <summary>
            /// The format string is looked up with a fallback pattern that takes the type name, the
            /// index and the filter time in seconds.
            /// </summary>
            public override string ToString()
            {
                return string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_47","{0}:{1},滤波:{2}s"), AxisIOInMapTypeToString(_IOMapType), _IOMapIndex, _IOFilterTime);
            }
        }

        /// <summary>
        /// Returns a localized label for each declared member, looked up with a fallback text.
        /// </summary>
        public static string AxisIOInMapTypeToString(AxisIOInMapTypes type)
        {
            switch (type)
            {
                case AxisIOInMapTypes.ELP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_48","正限位"); 
                case AxisIOInMapTypes.ELN:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_49","负限位"); 
                case AxisIOInMapTypes.ORG:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_50","原点"); 
                case AxisIOInMapTypes.ALM:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_51","伺服报警"); 
                case AxisIOInMapTypes.RDY:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_52","伺服准备"); 
                case AxisIOInMapTypes.INP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_53","伺服到位"); 
                case AxisIOInMapTypes.IO:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_54","通用输入"); 
                // Reached only by integer values cast to the enum outside the declared members.
                default:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerSetBase_55","未知"); 
            }
        }
        #endregion
    }
}
