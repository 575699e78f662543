/*
 * Declares the LTDMC-only setting items and gives them storage. Each SetItem is built from a group
 * resource key and group text, an item resource key and item text, a number, a key string such as
 * EQUIV, a scope (Axis or Liner), an edit type and a trailing pair of numbers. Init runs the base
 * initialisation first, then gives every item's Value a new array. Axis items get one element per
 * axis and Liner items one per coordinate system, and the element type follows the edit type. The
 * read-only properties hand out the same SetItem objects, and Value is assigned here only in Init,
 * so it should be read after Init has run.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// Settings shared by every card the LTDMC driver serves. DownloadSetting and UploadSetting of
    /// MotionControllerLTDMC read the items below besides those of MotionControllerSetBase.
    /// </summary>
    [Serializable]
    public class MotionControllerSetLTDMC : MotionControllerSetBase
    {
        /// <summary>
        /// 卡
        /// </summary>
        public new MotionControllerLTDMC MotionController
        {
            // Cast with as, so this returns null if the base holds a controller of another type.
            get { return base.MotionController as MotionControllerLTDMC; }
        }

        #region //基本设置
        /// <summary>
        /// All four items share one group key and group text, and their numbers go on from 8 to 11.
        /// The numeric items in this file use the trailing pair 0 and 1000000000. The enum, bool
        /// and map items use 0 and 0, and the bus home mode input uses 0 and 65535.
        /// </summary>
        SetItem _SetEquiv = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1", "基本设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_1", "脉冲当量", 8, "EQUIV", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetBacklash = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1", "基本设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_2", "反向间隙", 9, "BACKLASH", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetEndSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1", "基本设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_3", "停止速度", 10, "ENDSPEED", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetDecStopTime = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_1", "基本设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_4", "减速停止时间", 11, "DECSTOPTIME", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);

        /// <summary>
        /// Each property returns its field, so every caller shares one SetItem. Init swaps the
        /// item's Value but never the item itself, so a reference taken before Init still points to
        /// the live item.
        /// </summary>
        public SetItem SetEquiv
        {
            get { return _SetEquiv; }
        }

        public SetItem SetBacklash
        {
            get { return _SetBacklash; }
        }

        public SetItem SetEndSpeed
        {
            get { return _SetEndSpeed; }
        }

        public SetItem SetDecStopTime
        {
            get { return _SetDecStopTime; }
        }
        #endregion

        #region //插补设置
        /// <summary>
        /// These two are the only Liner items in this file, so Init sizes their arrays with
        /// CoordinateNum instead of AxisNum.
        /// </summary>
        SetItem _SetVStartSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_37", "插补设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_5", "起始速度", 5, "VSTARTSPEED", MotionControllerSetTypes.Liner, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetVEndSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_37", "插补设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_6", "停止速度", 6, "VENDSPEED", MotionControllerSetTypes.Liner, MotionControllerSetEditTypes.Double, 0, 1000000000);

        public SetItem SetVStartSpeed
        {
            get { return _SetVStartSpeed; }
        }

        public SetItem SetVEndSpeed
        {
            get { return _SetVEndSpeed; }
        }
        #endregion

        #region //回零设置
        /// <summary>
        /// The homing items use edit types that Init maps to different element types. HomeSpeedMode
        /// is stored as HomeSpeedModes[], PositionSource as PositionSources[], Int as int[] and
        /// Double as double[]. A new item needs a matching array in Init as well.
        /// </summary>
        SetItem _SetHomeSpeedMode = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_7", "回零速度模式", 4, "HOMESPEEDMODE", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.HomeSpeedMode, 0, 0);
        SetItem _SetHomeLowSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_8", "回零低速", 5, "HOMELOWSPEED", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetHomeHighSpeed = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_9", "回零高速", 6, "HOMEHIGHSPEED", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetHomeAcc = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_10", "回零加速度", 7, "HOMEACC", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetHomeDec = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_11", "回零减速度", 8, "HOMEDEC", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Double, 0, 1000000000);
        SetItem _SetHomeLatchSource = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_12", "锁存位置源", 9, "HOMELATCHSOURCE", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.PositionSource, 0, 0);
        SetItem _SetHomeModeInput = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_10", "回零设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_13", "总线回零模式", 10, "HOMEMODEINPUT", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Int, 0, 65535);

        public SetItem SetHomeSpeedMode
        {
            get { return _SetHomeSpeedMode; }
        }

        public SetItem SetHomeLowSpeed
        {
            get { return _SetHomeLowSpeed; }
        }

        public SetItem SetHomeHighSpeed
        {
            get { return _SetHomeHighSpeed; }
        }

        public SetItem SetHomeAcc
        {
            get { return _SetHomeAcc; }
        }

        public SetItem SetHomeDec
        {
            get { return _SetHomeDec; }
        }

        public SetItem SetHomeLatchSource
        {
            get { return _SetHomeLatchSource; }
        }

        public SetItem SetHomeModeInput
        {
            get { return _SetHomeModeInput; }
        }
        #endregion

        #region //编码器设置
        /// <summary>
        /// Both encoder items hold one bool per axis; Init stores the IOLogic edit type as bool[],
        /// the same as Bool.
        /// </summary>
        SetItem _SetEncodeReverse = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_15", "编码器设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_14", "计数反向", 1, "ENCODEREVERSE", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetEncodeZInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_15", "编码器设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_15", "EZ有效电平", 2, "ENCODEZINVERT", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetEncodeReverse
        {
            get { return _SetEncodeReverse; }
        }

        public SetItem SetEncodeZInvert
        {
            get { return _SetEncodeZInvert; }
        }
        #endregion

        #region //硬限位设置
        /// <summary>
        /// Each limit item has its own enum edit type. Init stores each one as an array of the enum
        /// with the matching suffix, for example MotionControllerELStopTypes[] for ELStopType.
        /// </summary>
        SetItem _SetELEnabled = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_25", "硬限位设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_16", "限位使能", 3, "ELENABLED", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.ELEnableType, 0, 0);
        SetItem _SetELLogic = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_25", "硬限位设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_17", "限位电平", 4, "ELLOGIC", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.ELLogicType, 0, 0);
        SetItem _SetELStop = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_25", "硬限位设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_18", "限位停止方式", 5, "ELSTOP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.ELStopType, 0, 0);

        public SetItem SetELEnabled
        {
            get { return _SetELEnabled; }
        }

        public SetItem SetELLogic
        {
            get { return _SetELLogic; }
        }

        public SetItem SetELStop
        {
            get { return _SetELStop; }
        }
        #endregion

        #region //轴急停与减速停止
        /// <summary>
        /// The emergency-stop pair sits in group MotionControllerSetBase_45 with numbers 2 and 3.
        /// The DSTP pair below opens its own group, MotionControllerSetLTDMC_20, at 0 and 1. Both
        /// level items share the item key MotionControllerSetBase_14 and are kept apart only by
        /// their key strings AXISEMGINVERT and AXISDSTPLOGIC.
        /// </summary>
        SetItem _SetAxisEMG = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_45", "急停设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_19", "轴急停启用", 2, "AXISEMG", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetAxisEMGInvert = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetBase_45", "急停设置", "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 3, "AXISEMGINVERT", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);
        SetItem _SetAxisDSTPEnabled = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_20", "减速停止设置", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_21", "减速停止启用", 0, "AXISDSTP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.Bool, 0, 0);
        SetItem _SetAxisDSTPLogic = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_20", "减速停止设置", "Evmenex.DMCMotion.Motions.MotionControllerSetBase_14", "有效电平", 1, "AXISDSTPLOGIC", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.IOLogic, 0, 0);

        public SetItem SetAxisEMG
        {
            get { return _SetAxisEMG; }
        }

        public SetItem SetAxisEMGInvert
        {
            get { return _SetAxisEMGInvert; }
        }

        public SetItem SetAxisDSTPEnabled
        {
            get { return _SetAxisDSTPEnabled; }
        }

        public SetItem SetAxisDSTPLogic
        {
            get { return _SetAxisDSTPLogic; }
        }
        #endregion

        #region //轴IO映射
        /// <summary>
        /// The seven map items share group MotionControllerSetLTDMC_22 and are numbered 0 to 6. All
        /// of them use the AxisIOInMap edit type, stored as AxisIOInMapItem[], and Init builds
        /// their starting values with NewAxisIOInMap.
        /// </summary>
        SetItem _SetAxisELPIOMap = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_22", "轴IO映射", "Evmenex.DMCMotion.Motions.MotionControllerSetBase_48", "正限位", 0, "AXISELPIOMAP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.AxisIOInMap, 0, 0);
        SetItem _SetAxisELNIOMap = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_22", "轴IO映射", "Evmenex.DMCMotion.Motions.MotionControllerSetBase_49", "负限位", 1, "AXISELNIOMAP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.AxisIOInMap, 0, 0);
        SetItem _SetAxisORGIOMap = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_22", "轴IO映射", "Evmenex.DMCMotion.Motions.MotionControllerSetBase_50", "原点", 2, "AXISORGIOMAP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.AxisIOInMap, 0, 0);
        SetItem _SetAxisEMGIOMap = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_22", "轴IO映射", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_23", "急停", 3, "AXISEMGIOMAP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.AxisIOInMap, 0, 0);
        SetItem _SetAxisDSTPIOMap = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_22", "轴IO映射", "Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_24", "减速停止", 4, "AXISDSTPIOMAP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.AxisIOInMap, 0, 0);
        SetItem _SetAxisALMIOMap = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_22", "轴IO映射", "Evmenex.DMCMotion.Motions.MotionControllerSetBase_51", "伺服报警", 5, "AXISALMIOMAP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.AxisIOInMap, 0, 0);
        SetItem _SetAxisINPIOMap = new SetItem("Evmenex.DMCMotion.Motions.MotionControllerSetLTDMC_22", "轴IO映射", "Evmenex.DMCMotion.Motions.MotionControllerSetBase_53", "伺服到位", 6, "AXISINPIOMAP", MotionControllerSetTypes.Axis, MotionControllerSetEditTypes.AxisIOInMap, 0, 0);

        public SetItem SetAxisELPIOMap
        {
            get { return _SetAxisELPIOMap; }
        }

        public SetItem SetAxisELNIOMap
        {
            get { return _SetAxisELNIOMap; }
        }

        public SetItem SetAxisORGIOMap
        {
            get { return _SetAxisORGIOMap; }
        }

        public SetItem SetAxisEMGIOMap
        {
            get { return _SetAxisEMGIOMap; }
        }

        public SetItem SetAxisDSTPIOMap
        {
            get { return _SetAxisDSTPIOMap; }
        }

        public SetItem SetAxisALMIOMap
        {
            get { return _SetAxisALMIOMap; }
        }

        public SetItem SetAxisINPIOMap
        {
            get { return _SetAxisINPIOMap; }
        }
        #endregion

        #region //初始化
        /// <summary>
        /// Only passes the controller to the base; the typed MotionController property reads it
        /// back through base.MotionController. The Value arrays are made in Init, not here.
        /// </summary>
        public MotionControllerSetLTDMC(MotionControllerLTDMC motion)
            : base(motion)
        {

        }

        /// <summary>
        /// Sizes the arrays of the items above like the base sizes its own. Each axis signal map
        /// starts on the axis's own signal where the map types have one.
        /// </summary>
        public override void Init()
        {
            // The base call comes first, and AxisNum and CoordinateNum are read only after it, so
            // the counts reflect whatever the base initialisation has set.
            base.Init();

            int axisnum = AxisNum;
            int linernum = CoordinateNum;

            // Each call builds new arrays, so running Init again drops every value held before.
            // New elements start at the type default: 0.0 for double, false for bool and the zero
            // value for enums.
            _SetEquiv.Value = new double[axisnum];
            _SetBacklash.Value = new double[axisnum];
            _SetEndSpeed.Value = new double[axisnum];
            _SetDecStopTime.Value = new double[axisnum];

            // CoordinateNum sets the length here, so these two arrays can differ in length from
            // every other array in this method.
            _SetVStartSpeed.Value = new double[linernum];
            _SetVEndSpeed.Value = new double[linernum];

            _SetHomeSpeedMode.Value = new HomeSpeedModes[axisnum];
            _SetHomeLowSpeed.Value = new double[axisnum];
            _SetHomeHighSpeed.Value = new double[axisnum];
            _SetHomeAcc.Value = new double[axisnum];
            _SetHomeDec.Value = new double[axisnum];
            _SetHomeLatchSource.Value = new PositionSources[axisnum];
            _SetHomeModeInput.Value = new int[axisnum];

            _SetEncodeReverse.Value = new bool[axisnum];
            _SetEncodeZInvert.Value = new bool[axisnum];

            _SetELEnabled.Value = new MotionControllerELEnableTypes[axisnum];
            _SetELLogic.Value = new MotionControllerELLogicTypes[axisnum];
            _SetELStop.Value = new MotionControllerELStopTypes[axisnum];

            _SetAxisEMG.Value = new bool[axisnum];
            _SetAxisEMGInvert.Value = new bool[axisnum];
            _SetAxisDSTPEnabled.Value = new bool[axisnum];
            _SetAxisDSTPLogic.Value = new bool[axisnum];

            // The ELP, ELN, ORG, ALM and INP maps start with axis i pointing at index i of that
            // signal type. For example, with 4 axes the ORG map holds the indexes 0, 1, 2 and 3.
            _SetAxisELPIOMap.Value = NewAxisIOInMap(axisnum, AxisIOInMapTypes.ELP);
            _SetAxisELNIOMap.Value = NewAxisIOInMap(axisnum, AxisIOInMapTypes.ELN);
            _SetAxisORGIOMap.Value = NewAxisIOInMap(axisnum, AxisIOInMapTypes.ORG);
            // The emergency-stop and DSTP inputs have no map type of their own here, so they start
            // as general IO with index 0 on every axis.
            _SetAxisEMGIOMap.Value = NewAxisIOInMap(axisnum, AxisIOInMapTypes.IO);
            _SetAxisDSTPIOMap.Value = NewAxisIOInMap(axisnum, AxisIOInMapTypes.IO);
            _SetAxisALMIOMap.Value = NewAxisIOInMap(axisnum, AxisIOInMapTypes.ALM);
            _SetAxisINPIOMap.Value = NewAxisIOInMap(axisnum, AxisIOInMapTypes.INP);
        }

        /// <summary>
        /// Returns a new array of axisnum items, all of the given type; axisnum 0 gives an empty
        /// array. Each call makes fresh AxisIOInMapItem objects, so no two items or axes share one.
        /// </summary>
        static AxisIOInMapItem[] NewAxisIOInMap(int axisnum, AxisIOInMapTypes type)
        {
            AxisIOInMapItem[] items = new AxisIOInMapItem[axisnum];
            for (int i = 0; i < axisnum; i++)
            {
                // A general input keeps index 0; an axis signal points at its own axis.
                items[i] = new AxisIOInMapItem() { IOMapType = type, IOMapIndex = type == AxisIOInMapTypes.IO ? 0 : i };
            }
            return items;
        }
        #endregion
    }
}
