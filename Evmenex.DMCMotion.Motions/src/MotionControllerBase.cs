/*
 * Defines the shared contract and default behaviour of every motion controller. The constructor
 * creates all feature objects and loads the error-code tables; Init then rebuilds axis, IO and
 * AD/DA counts from local and bus queries, falling back on stored counts, before initialising the
 * setting scheme. Almost every hardware operation is a virtual method returning NoSupport that a
 * card subclass overrides, and a few helpers (output toggling, reading all positions, stopping all
 * axes, the parameterless setting transfers) are built on those virtuals. The file also holds the
 * recorded interpolation model (LinerCollection and the LinerItem hierarchy), error-text lookup
 * from embedded XML, index conversions, and enum-to-code and enum-to-text mappings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Reflection;
using System.Xml;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 运动控制器基类
    /// </summary>
    public partial class MotionControllerBase
    {
        /// <summary>
        /// 连接错误事件
        /// </summary>
        public event EventHandler ConnectError;

        /// <summary>
        /// 触发连接错误事件
        /// </summary>
        protected void OnConnectError()
        {
            // Raised with null event arguments, so handlers must not read them; when nothing is
            // attached the call does nothing.
            if (ConnectError != null)
                ConnectError(this, null);
        }

        /// <summary>
        /// 通讯客户端
        /// </summary>
        private MotionClientBase _Client = null;

        /// <summary>
        /// 获取或设置通讯客户端
        /// </summary>
        public MotionClientBase Client
        {
            // Transport used by subclasses, stored as given; the IsConnected setter pushes its
            // state into it.
            get { return _Client; }
            set { _Client = value; }
        }

        /// <summary>
        /// 获取控制器名称
        /// </summary>
        public string Name
        {
            get
            {
                // Built on each read from ControllerFeature, e.g. ModelName "X" with CardId 3
                // gives "X-3"; a null name formats as empty.
                return string.Format("{0}-{1}", ControllerFeature.ModelName, ControllerFeature.CardId);
            }
        }

        /// <summary>
        /// 控制器连接状态
        /// </summary>
        private bool _IsConnected = false;

        /// <summary>
        /// 控制器连接状态
        /// </summary>
        public bool IsConnected
        {
            get { return _IsConnected; }
            internal set
            {
                // The flag is stored first and then mirrored into the client if one is set; a
                // client assigned later only receives the state on the next set.
                _IsConnected = value;
                if (_Client != null)
                    _Client.IsConnected = value;
            }
        }

        #region 功能特性

        /// <summary>
        /// 控制器功能
        /// </summary>
        private FeatureController _ControllerFeature = new FeatureController();

        /// <summary>
        /// 控制器功能
        /// </summary>
        public FeatureController ControllerFeature
        {
            // Created by its field initializer and never replaced, so the reference is stable for
            // the controller's life.
            get { return _ControllerFeature; }
        }


        /// <summary>
        /// 系统功能
        /// </summary>
        private FeatureSystem _SystemFeature = new FeatureSystem();

        /// <summary>
        /// 系统功能
        /// </summary>
        public FeatureSystem SystemFeature
        {
            // Same for the system switches: one instance per controller, no setter.
            get { return _SystemFeature; }
        }

        /// <summary>
        /// 坐标轴功能
        /// </summary>
        private FeatureAxis _AxisFeature = null;

        /// <summary>
        /// 坐标轴功能
        /// </summary>
        public FeatureAxis AxisFeature
        {
            // Assigned once in the constructor and exposed without a setter; the same holds for
            // every feature property below.
            get { return _AxisFeature; }
        }

        /// <summary>
        /// 回零功能
        /// </summary>
        private FeatureHome _HomeFeature = null;

        /// <summary>
        /// 回零功能
        /// </summary>
        public FeatureHome HomeFeature
        {
            get { return _HomeFeature; }
        }

        /// <summary>
        /// 插补功能
        /// </summary>
        private FeatureLiner _LinerFeature = null;

        /// <summary>
        /// 插补功能
        /// </summary>
        public FeatureLiner LinerFeature
        {
            get { return _LinerFeature; }
        }

        /// <summary>
        /// 编码器功能
        /// </summary>
        private FeatureEncoder _EncoderFeature = null;

        /// <summary>
        /// 编码器功能
        /// </summary>
        public FeatureEncoder EncoderFeature
        {
            // The encoder feature reads AxisFeature through its Controller link when its axis
            // encoder count is negative.
            get { return _EncoderFeature; }
        }

        /// <summary>
        /// PVT功能
        /// </summary>
        private FeaturePVT _PVTFeature = null;

        /// <summary>
        /// PVT功能
        /// </summary>
        public FeaturePVT PVTFeature
        {
            get { return _PVTFeature; }
        }

        /// <summary>
        /// PWM功能
        /// </summary>
        private FeaturePWM _PWMFeature = null;

        /// <summary>
        /// PWM功能
        /// </summary>
        public FeaturePWM PWMFeature
        {
            get { return _PWMFeature; }
        }

        /// <summary>
        /// 输入输出功能
        /// </summary>
        private FeatureIO _IOFeature = null;

        /// <summary>
        /// 输入输出功能
        /// </summary>
        public FeatureIO IOFeature
        {
            // IO is one of the four features enabled at construction; Init writes its InNum and
            // OutNum.
            get { return _IOFeature; }
        }

        /// <summary>
        /// AD功能
        /// </summary>
        private FeatureAD _ADFeature = null;

        /// <summary>
        /// AD功能
        /// </summary>
        public FeatureAD ADFeature
        {
            // Init writes Num here from the AD input counts.
            get { return _ADFeature; }
        }

        /// <summary>
        /// DA功能
        /// </summary>
        private FeatureDA _DAFeature = null;

        /// <summary>
        /// DA功能
        /// </summary>
        public FeatureDA DAFeature
        {
            // Init writes Num here from the DA output counts.
            get { return _DAFeature; }
        }

        /// <summary>
        /// LTC功能
        /// </summary>
        private FeatureLTC _LTCFeature = null;

        /// <summary>
        /// LTC功能
        /// </summary>
        public FeatureLTC LTCFeature
        {
            get { return _LTCFeature; }
        }

        /// <summary>
        /// 软锁存功能
        /// </summary>
        private FeatureSoftLTC _SoftLTCFeature = null;

        /// <summary>
        /// 软锁存功能
        /// </summary>
        public FeatureSoftLTC SoftLTCFeature
        {
            get { return _SoftLTCFeature; }
        }

        /// <summary>
        /// 原点锁存功能
        /// </summary>
        private FeatureHomeLatch _HomeLatchFeature = null;

        /// <summary>
        /// 原点锁存功能
        /// </summary>
        public FeatureHomeLatch HomeLatchFeature
        {
            get { return _HomeLatchFeature; }
        }

        /// <summary>
        /// EZ锁存功能
        /// </summary>
        private FeatureEZLatch _EZLatchFeature = null;

        /// <summary>
        /// EZ锁存功能
        /// </summary>
        public FeatureEZLatch EZLatchFeature
        {
            get { return _EZLatchFeature; }
        }

        /// <summary>
        /// 比较功能
        /// </summary>
        private FeatureCompare _CompareFeature = null;

        /// <summary>
        /// 比较功能
        /// </summary>
        public FeatureCompare CompareFeature
        {
            get { return _CompareFeature; }
        }

        /// <summary>
        /// 同步比较功能
        /// </summary>
        private FeatureCompare2D _Compare2DFeature = null;

        /// <summary>
        /// 同步比较功能
        /// </summary>
        public FeatureCompare2D Compare2DFeature
        {
            get { return _Compare2DFeature; }
        }

        /// <summary>
        /// 高速比较功能
        /// </summary>
        private FeatureCompareH _CompareHFeature = null;

        /// <summary>
        /// 高速比较功能
        /// </summary>
        public FeatureCompareH CompareHFeature
        {
            get { return _CompareHFeature; }
        }

        /// <summary>
        /// 手轮功能
        /// </summary>
        private FeatureHandwheel _HandwheelFeature = null;

        /// <summary>
        /// 手轮功能
        /// </summary>
        public FeatureHandwheel HandwheelFeature
        {
            get { return _HandwheelFeature; }
        }

        /// <summary>
        /// 齿轮功能
        /// </summary>
        private FeatureGear _GearFeature = null;

        /// <summary>
        /// 齿轮功能
        /// </summary>
        public FeatureGear GearFeature
        {
            get { return _GearFeature; }
        }

        /// <summary>
        /// CAN功能
        /// </summary>
        private FeatureCAN _CANFeature = null;

        /// <summary>
        /// CAN功能
        /// </summary>
        public FeatureCAN CANFeature
        {
            get { return _CANFeature; }
        }

        /// <summary>
        /// CANOpen功能
        /// </summary>
        private FeatureCANOpen _CANOpenFeature = null;

        /// <summary>
        /// CANOpen功能
        /// </summary>
        public FeatureCANOpen CANOpenFeature
        {
            // Its Enabled flag is one of the three Init checks before querying counts.
            get { return _CANOpenFeature; }
        }

        /// <summary>
        /// EtherCAT功能
        /// </summary>
        private FeatureEtherCAT _EtherCATFeature = null;

        /// <summary>
        /// EtherCAT功能
        /// </summary>
        public FeatureEtherCAT EtherCATFeature
        {
            // Enabled EtherCAT makes Init query counts and also read simulate mode, and lets
            // UpdateAxisTypes record axis types.
            get { return _EtherCATFeature; }
        }

        /// <summary>
        /// RTEX功能
        /// </summary>
        private FeatureRTEX _RTEXFeature = null;

        /// <summary>
        /// RTEX功能
        /// </summary>
        public FeatureRTEX RTEXFeature
        {
            // Its Enabled flag is the third switch Init checks.
            get { return _RTEXFeature; }
        }

        /// <summary>
        /// 轨迹功能
        /// </summary>
        private FeatureTrace _TraceFeature = null;

        /// <summary>
        /// 轨迹功能
        /// </summary>
        public FeatureTrace TraceFeature
        {
            get { return _TraceFeature; }
        }

        #endregion


        #region 设置方案

        /// <summary>
        /// 设置方案集
        /// </summary>
        private MotionControllerSetBase _MotionControllerSet = null;

        /// <summary>
        /// 设置方案集
        /// </summary>
        public MotionControllerSetBase MotionControllerSet
        {
            // Setting scheme used by Init and the parameterless DownloadSetting and UploadSetting;
            // it may be null, in which case Init skips it and those two pass null on.
            get { return _MotionControllerSet; }
            // Only subclasses assign it.
            protected set { _MotionControllerSet = value; }
        }

        #endregion


        /// <summary>
        /// 构造函数
        /// </summary>
        protected MotionControllerBase()
        {
            // Every controller-bound feature gets this instance as owner; all of them exist before
            // the error tables load, so an overridden file-name property can already read them.
            _AxisFeature = new FeatureAxis(this);
            _HomeFeature = new FeatureHome(this);
            _LinerFeature = new FeatureLiner(this);
            _EncoderFeature = new FeatureEncoder(this);
            _PVTFeature = new FeaturePVT(this);
            _PWMFeature = new FeaturePWM(this);
            _IOFeature = new FeatureIO(this);
            _ADFeature = new FeatureAD(this);
            _DAFeature = new FeatureDA(this);
            _LTCFeature = new FeatureLTC(this);
            _SoftLTCFeature = new FeatureSoftLTC(this);
            _HomeLatchFeature = new FeatureHomeLatch(this);
            _EZLatchFeature = new FeatureEZLatch(this);
            _CompareFeature = new FeatureCompare(this);
            _Compare2DFeature = new FeatureCompare2D(this);
            _CompareHFeature = new FeatureCompareH(this);
            _HandwheelFeature = new FeatureHandwheel(this);
            _GearFeature = new FeatureGear(this);
            _CANFeature = new FeatureCAN(this);
            _CANOpenFeature = new FeatureCANOpen(this);
            _EtherCATFeature = new FeatureEtherCAT(this);
            _RTEXFeature = new FeatureRTEX(this);
            _TraceFeature = new FeatureTrace(this);

            // ErrorCodeFileName is virtual and called from the base constructor, so a subclass
            // override runs before the subclass's own constructor body and must not rely on fields
            // that body sets; a null or empty name leaves the table empty.
            InitErrorCodes();
            // Same for the bus table via BusErrorCodeFileName.
            BusInitErrorCodes();
        }

        /// <summary>
        /// 初始化
        /// </summary>
        public void Init()
        {
            // Without any bus feature enabled the stored counts are left exactly as configured and
            // only the setting scheme is initialised. The base constructor leaves all three
            // disabled, so a subclass must enable one before Init for the queries below to run.
            if ((EtherCATFeature.Enabled == false) && (CANOpenFeature.Enabled == false) && (RTEXFeature.Enabled == false))
            {
                if (MotionControllerSet != null)
                    MotionControllerSet.Init();
                return;
            }

            // Start value only; each query below overwrites it.
            MotionControllerResult res = MotionControllerResult.NoSupport;
            // Accumulators for the new totals; axisnuxlocal receives both the local and the bus
            // axis counts in turn.
            int axisnux = 0, innum = 0, outnum = 0, adcinnum = 0, adcoutnum = 0,axisnuxlocal = 0;

            // Local hardware counts come first. On Success the queried value becomes the base. On
            // any other result the local part of the count stored in AxisFeature (AxisNumLocal) is
            // used as the base, so a card that does not override GetAxisNum keeps its configured
            // axis count.
            res = GetAxisNum(ref axisnuxlocal);
            if (res == MotionControllerResult.Success)
                axisnux += axisnuxlocal;
            else
                axisnux = AxisFeature.AxisNumLocal;

            // Bus axes are added on top. Example: local query gives 4 and bus gives 8, so AxisNum
            // becomes 12 and AxisNumEx 8, which makes AxisNumLocal 4 for the next Init. If the bus
            // query fails, AxisNumEx keeps its previous value and only the local base goes into
            // the total.
            res = BusGetAxisNum(ref axisnuxlocal);
            if (res == MotionControllerResult.Success)
            {
                axisnux += axisnuxlocal;
                // Recorded so AxisNumLocal can later separate local from bus axes; this is the one
                // count written before the end of Init.
                AxisFeature.AxisNumEx = axisnuxlocal;
            }

            // IO counts follow the axis pattern: the local result or the stored count as base,
            // plus bus counts on success.
            int localinnum = 0, localoutnum = 0;
            res = GetIONum(ref localinnum, ref localoutnum);
            if (res == MotionControllerResult.Success)
            {
                innum += localinnum;
                outnum += localoutnum;
            }
            else
            {
                // Fallback on IOFeature's stored totals when the local query does not succeed.
                innum = IOFeature.InNum;
                outnum = IOFeature.OutNum;
            }

            // The same two variables receive the bus counts; on failure nothing is added.
            res = BusGetIONum(ref localinnum, ref localoutnum);
            if (res == MotionControllerResult.Success)
            {
                innum += localinnum;
                outnum += localoutnum;
            }

            // One query gives both counts: the first out-argument is AD inputs, the second DA
            // outputs.
            int localAdcIn = 0, localAdcOut = 0;
            res = GetADCNum(ref localAdcIn, ref localAdcOut);
            if (res == MotionControllerResult.Success)
            {
                adcinnum += localAdcIn;
                adcoutnum += localAdcOut;
            }
            else
            {
                // Fallback on the stored AD and DA counts.
                adcinnum = ADFeature.Num;
                adcoutnum = DAFeature.Num;
            }

            res = BusGetADCNum(ref localAdcIn, ref localAdcOut);
            if (res == MotionControllerResult.Success)
            {
                adcinnum += localAdcIn;
                adcoutnum += localAdcOut;
            }

            // The remaining totals are written here, after every query has run.
            AxisFeature.AxisNum = axisnux;
            IOFeature.InNum = innum;
            IOFeature.OutNum = outnum;
            ADFeature.Num = adcinnum;
            DAFeature.Num = adcoutnum;

            // Only EtherCAT reports a simulate mode here; with CANOpen or RTEX alone SimulateMode
            // keeps its previous value.
            if (EtherCATFeature.Enabled)
            {
                bool simulate = false;
                // A failing query forces SimulateMode to false rather than keeping the old value.
                res = EtherCATGetSimulateMode(ref simulate);
                if (res == MotionControllerResult.Success)
                    SystemFeature.SimulateMode = simulate;
                else
                    SystemFeature.SimulateMode = false;
            }

            // The setting scheme is initialised last, after the counts are final.
            if (MotionControllerSet != null)
                MotionControllerSet.Init();
        }



        /// <summary>
        /// 立即急停
        /// </summary>
        public virtual MotionControllerResult EmgStop()
        {
            // This and every virtual below that returns NoSupport is a default for subclasses to
            // override; callers must check the result, and these defaults leave ref and array
            // arguments untouched.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 固件更新
        /// </summary>
        public virtual MotionControllerResult FirmwareUpdate(string path)
        {
            // The path is passed through unchanged; the default ignores it.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 热复位(系统松伺服)
        /// </summary>
        public virtual MotionControllerResult WarmReset()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 冷复位(系统重启)
        /// </summary>
        public virtual MotionControllerResult ColdReset()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 出厂设置(系统恢复出厂设置并重启)
        /// </summary>
        public virtual MotionControllerResult OriginalReset()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取固件更新进度
        /// </summary>
        public virtual MotionControllerResult GetProgress(ref double progress)
        {
            // Default leaves progress at the caller's value, so it must not be read unless the
            // result is Success.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取控制卡版本
        /// </summary>
        public virtual MotionControllerResult GetCardVersion(ref uint version)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取控制卡固件版本
        /// </summary>
        public virtual MotionControllerResult GetCardSoftVersion(ref uint firmid, ref uint subfirmid)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取控制卡库函数版本
        /// </summary>
        public virtual MotionControllerResult GetCardLibVersion(ref uint version)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取控制卡发布版本号
        /// </summary>
        public virtual MotionControllerResult GetReleaseVersion(ref string version)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴数量
        /// </summary>
        public virtual MotionControllerResult GetAxisNum(ref int num)
        {
            // Init calls this first; NoSupport makes Init fall back on AxisFeature.AxisNumLocal,
            // so an override should report Success only with a valid count in num.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取IO数量
        /// </summary>
        public virtual MotionControllerResult GetIONum(ref int innum, ref int outnum)
        {
            // Init adds both counts on Success and otherwise falls back on IOFeature's stored
            // counts.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取AD和DA数量
        /// </summary>
        public virtual MotionControllerResult GetADCNum(ref int innum, ref int outnum)
        {
            // On Success Init feeds innum to ADFeature.Num and outnum to DAFeature.Num, each plus
            // the bus counts.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 轴类型记录
        /// </summary>
        private List<MotionControllerAxisTypes> _AxisTypes = new List<MotionControllerAxisTypes>();

        /// <summary>
        /// 更新轴类型记录
        /// </summary>
        protected void UpdateAxisTypes()
        {
            MotionControllerBase motion = this as MotionControllerBase;
            if (motion == null)
                return;

            // Types are recorded only with EtherCAT enabled; otherwise the list keeps its earlier
            // contents, and SetItemIsEnabled treats any axis beyond the list as enabled.
            if (motion.EtherCATFeature.Enabled == false)
                return;

            int axisnum = motion.AxisFeature.AxisNum;
            List<MotionControllerAxisTypes> axistypes = _AxisTypes;
            // The list is rebuilt on each call, one entry per axis from 0 to AxisNum-1.
            axistypes.Clear();

            for (int axis = 0; axis < axisnum; axis++)
            {
                MotionControllerAxisTypes axisType = MotionControllerAxisTypes.Unknown;
                // The result code is not checked; the entry stays Unknown when the call does not
                // write the type, as with the base implementation.
                motion.EtherCATGetAxisType(axis, ref axisType);
                axistypes.Add(axisType);
            }
        }


        /// <summary>
        /// 检查设置是否有效
        /// </summary>
        /// <param name="setitem"></param>
        /// <param name="axis"></param>
        protected bool SetItemIsEnabled(MotionControllerSetBase.SetItem setitem, int axis)
        {
            // A disabled item is rejected whatever the axis.
            if (setitem.Enabled == false)
                return false;

            // Axes with no recorded type, including every axis when UpdateAxisTypes has not run or
            // EtherCAT is off, count as enabled.
            if (axis < 0 || axis >= _AxisTypes.Count)
                return true;

            MotionControllerAxisTypes axistype = _AxisTypes[axis];
            MotionControllerSetAxisTypes set_axistype = MotionControllerSetAxisTypes.None;
            // Maps the reported axis type to the setting's axis type; Unknown and any other value
            // fall through to None.
            switch (axistype)
            {
                case MotionControllerAxisTypes.Pulse:
                    set_axistype = MotionControllerSetAxisTypes.Pulse;
                    break;
                case MotionControllerAxisTypes.EtherCAT:
                    set_axistype = MotionControllerSetAxisTypes.EtherCAT;
                    break;
                case MotionControllerAxisTypes.CANOpen:
                    set_axistype = MotionControllerSetAxisTypes.CANOpen;
                    break;
                case MotionControllerAxisTypes.Virtual:
                    set_axistype = MotionControllerSetAxisTypes.Virtual;
                    break;
            }

            // Enabled unless the item is disabled for that axis type; e.g. an EtherCAT axis is
            // accepted unless IsDisabled(EtherCAT) is true for the item.
            return (setitem.IsDisabled(set_axistype) == false);
        }

        /// <summary>
        /// 下载系统配置参数(下载到控制器)
        /// </summary>
        public virtual MotionControllerResult DownloadSetting(MotionControllerSetBase motionset)
        {
            // Transfer of a setting scheme is left to subclasses; the parameterless overloads
            // below pass MotionControllerSet here.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 上传系统配置参数(从控制器上传)
        /// </summary>
        public virtual MotionControllerResult UploadSetting(MotionControllerSetBase motionset)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 下载系统配置参数(下载到控制器)
        /// </summary>
        public MotionControllerResult DownloadSetting()
        {
            // Delegates to the virtual overload with the stored scheme, which may be null.
            return DownloadSetting(_MotionControllerSet);
        }

        /// <summary>
        /// 上传系统配置参数(从控制器上传)
        /// </summary>
        public MotionControllerResult UploadSetting()
        {
            // Same delegation for upload.
            return UploadSetting(_MotionControllerSet);
        }

        /// <summary>
        /// 导出系统配置参数(导出到文件)
        /// </summary>
        public virtual MotionControllerResult ExportSetting(string path)
        {
            // File export and import take a path and default to NoSupport.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 导入系统配置参数(从文件导入)
        /// </summary>
        public virtual MotionControllerResult ImportSetting(string path)
        {
            return MotionControllerResult.NoSupport;
        }


        /// <summary>
        /// 读取输入口状态
        /// </summary>
        public virtual MotionControllerResult ReadIOIn(int io, ref bool status)
        {
            // IO numbers here are internal ones; IOToString shows them through ToIOIndex, by
            // default one higher.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取输入口状态
        /// </summary>
        public virtual MotionControllerResult ReadIOIn(bool[] status)
        {
            // Array overload: the caller sizes the array, and the default writes nothing into it.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取输出口状态
        /// </summary>
        public virtual MotionControllerResult ReadIOOut(int io, ref bool status)
        {
            // WriteIOOutReverse uses this to read the current level before inverting it.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取输出口状态
        /// </summary>
        public virtual MotionControllerResult ReadIOOut(bool[] status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入输出口状态
        /// </summary>
        public virtual MotionControllerResult WriteIOOut(int io, bool status)
        {
            // WriteIOOutReverse uses this to write the inverted level.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入输出口状态
        /// </summary>
        public virtual MotionControllerResult WriteIOOut(bool[] status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入输出口状态—电平翻转
        /// </summary>
        public virtual MotionControllerResult WriteIOOutReverse(int io)
        {
            bool status = false;
            MotionControllerResult res = MotionControllerResult.NoSupport;

            // Toggles one output by reading it and writing the inverse; a failed read is returned
            // unchanged and nothing is written. The read and the write are separate calls, not one
            // atomic step.
            res = ReadIOOut(io, ref status);
            if (res != MotionControllerResult.Success)
                return res;

            // Returns the write's result; on the base class the read already returns NoSupport, so
            // no write is attempted.
            res = WriteIOOut(io, !status);
            return res;
        }

        /// <summary>
        /// 写入输出口状态一段时间(一段时间后电平翻转)(不可与ReverseIOOut混用)
        /// </summary>
        public virtual MotionControllerResult ReverseIOOut(int io, double time)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// IO输入计数设置方式
        /// </summary>
        public virtual MotionControllerResult IOCountSetMode(int io, IOCountModes mode, double filter)
        {
            // IO counting methods take an input number plus mode, filter or value and default to
            // NoSupport.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// IO输入计数设置方式
        /// </summary>
        public virtual MotionControllerResult IOCountGetMode(int io, ref IOCountModes mode, ref double filter)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// IO输入计数保存值
        /// </summary>
        public virtual MotionControllerResult IOCountSetValue(int io, int value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// IO输入计数当前值
        /// </summary>
        public virtual MotionControllerResult IOCountGetValue(int io, ref int value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取轴输入信号
        /// </summary>
        public virtual MotionControllerResult ReadAxisIOIn(int axis, AxisIOInStatus status)
        {
            // Fills the caller's AxisIOInStatus in place; the default leaves it unchanged, so
            // values from an earlier read remain.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取轴输入信号使能状态
        /// </summary>
        public virtual MotionControllerResult ReadAxisIOInEnabled(int axis, AxisIOInEnable enable)
        {
            // Same for the enable snapshot.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取轴输出信号
        /// </summary>
        public virtual MotionControllerResult ReadAxisIOOut(int axis, MotionControllerAxisIOOutStatusTypes type, ref bool state)
        {
            // WriteAxisIOOutReverse uses this to read the current state.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入轴输出信号
        /// </summary>
        public virtual MotionControllerResult WriteAxisIOOut(int axis, MotionControllerAxisIOOutStatusTypes type, bool state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入轴输出信号—电平翻转
        /// </summary>
        public MotionControllerResult WriteAxisIOOutReverse(int axis, MotionControllerAxisIOOutStatusTypes type)
        {
            bool status = false;
            // Non-virtual toggle built on ReadAxisIOOut and WriteAxisIOOut; a failed read is
            // returned and no write happens.
            MotionControllerResult res = ReadAxisIOOut(axis, type, ref status);

            if (res != MotionControllerResult.Success)
                return res;

            // Result of the write is returned as is.
            res = WriteAxisIOOut(axis, type, !status);
            return res;
        }

        /// <summary>
        /// 读取急停信号
        /// </summary>
        public virtual MotionControllerResult ReadEmg(ref bool emg)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴位置
        /// </summary>
        public virtual MotionControllerResult GetPosition(int axis, ref double pos)
        {
            // The array overload below calls this once per element.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置轴位置
        /// </summary>
        public virtual MotionControllerResult SetPosition(int axis, double pos)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取所有轴位置
        /// </summary>
        public virtual MotionControllerResult GetPosition(double[] position)
        {
            MotionControllerResult res = MotionControllerResult.Error;

            // Reads one axis per element, axis number equal to index, so the array length decides
            // how many axes are read: length 4 reads axes 0 to 3. The first failure is returned,
            // leaving earlier entries filled and later ones unchanged; an empty array returns
            // Success without any call.
            for (int axis = 0; axis < position.Length; axis++)
            {
                double p = 0;
                res = GetPosition(axis, ref p);
                if (res != MotionControllerResult.Success)
                    return res;
                // Written only after a successful read, so the failed axis keeps the caller's old
                // value.
                position[axis] = p;
            }

            return MotionControllerResult.Success;
        }

        /// <summary>
        /// 获取轴速度
        /// </summary>
        public virtual MotionControllerResult GetSpeed(int axis, ref double speed)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取所有轴速度
        /// </summary>
        public virtual MotionControllerResult GetSpeed(double[] speed)
        {
            // Unlike GetPosition, the speed array overload has no per-axis loop and returns
            // NoSupport by default.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取运动参数
        /// </summary>
        public virtual MotionControllerResult GetMoveProfile(int axis, AxisMoveProfile profile)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置运动参数
        /// </summary>
        public virtual MotionControllerResult SetMoveProfile(int axis, AxisMoveProfile profile)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 位置运动
        /// </summary>
        public virtual MotionControllerResult PMove(int axis, double pos, bool abs)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 定速运动
        /// </summary>
        public virtual MotionControllerResult VMove(int axis, bool dir)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 轴停止
        /// </summary>
        public virtual MotionControllerResult Stop(int axis, bool slow)
        {
            // Stop(bool) calls this for each axis.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 轴停止
        /// </summary>
        public virtual MotionControllerResult Stop(bool slow)
        {
            // Stops axes 0 to AxisNum-1 in order and returns at the first failure, so later axes
            // get no request; with AxisNum 0 it returns Success at once, and on the base class
            // axis 0 already yields NoSupport.
            for(int axis=0;axis<AxisFeature.AxisNum;axis++)
            {
                MotionControllerResult res = Stop(axis, slow);
                if (res!=MotionControllerResult.Success)
                    return res;
            }
            return MotionControllerResult.Success;
        }

        /// <summary>
        /// 获取回零参数
        /// </summary>
        public virtual MotionControllerResult GetHomeProfile(int axis, AxisHomeProfile profile)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置回零参数
        /// </summary>
        public virtual MotionControllerResult SetHomeProfile(int axis, AxisHomeProfile profile)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取回零结果
        /// </summary>
        public virtual MotionControllerResult GetHomeResult(int axis, ref HomeResult result)
        {
            // Default leaves the caller's HomeResult untouched.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 回零
        /// </summary>
        public virtual MotionControllerResult HomeMove(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 判断轴是否正在运行
        /// </summary>
        public virtual MotionControllerResult IsMoving(int axis, ref bool ismoving)
        {
            // Default leaves ismoving as passed, so a caller polling for motion must check the
            // result first.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴运行方式
        /// </summary>
        public virtual MotionControllerResult GetAxisRunMode(int axis, ref AxisRunModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 改变运动速度
        /// </summary>
        public virtual MotionControllerResult ChangeMoveSpeed(int axis, double speed, double acc)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 重置目标位置
        /// </summary>
        public virtual MotionControllerResult ResetTargetPosition(int axis, double position)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 更新目标位置
        /// </summary>
        public virtual MotionControllerResult UpdateTargetPosition(int axis, double position)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取停止原因
        /// </summary>
        public virtual MotionControllerResult GetStopReason(int axis, ref int reason)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除停止原因
        /// </summary>
        public virtual MotionControllerResult ClearStopReason(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴编码器值
        /// </summary>
        public virtual MotionControllerResult GetEncoderPosition(int axis, ref double pos)
        {
            // Axis encoder position as double; the extra encoders below use int positions and an
            // encoder number instead of an axis.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置轴编码器值
        /// </summary>
        public virtual MotionControllerResult SetEncoderPosition(int axis, double pos)
        {
            return MotionControllerResult.NoSupport;
        }



        /// <summary>
        /// 获取辅助编码器值
        /// </summary>
        public virtual MotionControllerResult GetEncoderPositionEx(int enc, ref int pos)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置辅助编码器值
        /// </summary>
        public virtual MotionControllerResult SetEncoderPositionEx(int enc, int pos)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取辅助编码模式
        /// </summary>
        public virtual MotionControllerResult GetEncoderModeEx(int enc, ref EncodeModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置辅助编码模式
        /// </summary>
        public virtual MotionControllerResult SetEncoderModeEx(int enc, EncodeModes mode)
        {
            return MotionControllerResult.NoSupport;
        }



        #region 插补(记录设定模式)

        /// <summary>
        /// 插补方式
        /// </summary>
        private LinerModes _LinerMode = LinerModes.None;

        /// <summary>
        /// 插补方式
        /// </summary>
        public LinerModes LinerMode
        {
            // Recorded interpolation mode; stored only.
            get { return _LinerMode; }
            set { _LinerMode = value; }
        }

        /// <summary>
        /// 插补缓冲间数据集合
        /// </summary>
        private LinerCollection _Liners = new LinerCollection();

        /// <summary>
        /// 插补缓冲间数据集合
        /// </summary>
        protected LinerCollection Liners
        {
            // Items recorded by LinerAdd; protected, so outside code can only append and
            // subclasses read them back.
            get { return _Liners; }
        }

        /// <summary>
        /// 插补缓冲间运行标志
        /// </summary>
        private bool _IsLinerRunning = false;

        /// <summary>
        /// 插补缓冲间运行标志
        /// </summary>
        public bool IsLinerRunning
        {
            // The run flags below are stored here and set only by subclasses; nothing in this
            // class changes them.
            get { return _IsLinerRunning; }
            protected set { _IsLinerRunning = value; }
        }

        /// <summary>
        /// 插补缓冲间 开始中标志
        /// </summary>
        private bool _IsLinerBegin = false;

        /// <summary>
        /// 插补缓冲间 开始中标志
        /// </summary>
        protected bool IsLinerBegin
        {
            get { return _IsLinerBegin; }
            set { _IsLinerBegin = value; }
        }

        /// <summary>
        /// 插补缓冲间 结束中标志
        /// </summary>
        private bool _IsLinerEnd = false;

        /// <summary>
        /// 插补缓冲间 结束中标志
        /// </summary>
        protected bool IsLinerEnd
        {
            get { return _IsLinerEnd; }
            set { _IsLinerEnd = value; }
        }

        /// <summary>
        /// 插补缓冲间 停止中标志
        /// </summary>
        private bool _IsLinerStop = false;

        /// <summary>
        /// 插补缓冲间 停止中标志
        /// </summary>
        public bool IsLinerStop
        {
            get { return _IsLinerStop; }
            protected set { _IsLinerStop = value; }
        }

        /// <summary>
        /// 插补缓冲间 暂停中标志
        /// </summary>
        private bool _IsLinerPause = false;

        /// <summary>
        /// 插补缓冲间 暂停中标志
        /// </summary>
        public bool IsLinerPause
        {
            get { return _IsLinerPause; }
            protected set { _IsLinerPause = value; }
        }


        /// <summary>
        /// 开始记录动作序列
        /// </summary>
        public virtual MotionControllerResult LinerBegin(int liner, int[] axises)
        {
            // Recording and playback of interpolation sequences are left to subclasses; each takes
            // the interpolation group number first.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 结束记录动作序列
        /// </summary>
        public virtual MotionControllerResult LinerEnd(int liner)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 启动动作序列
        /// </summary>
        public virtual MotionControllerResult LinerStart(int liner)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 暂停动作序列
        /// </summary>
        public virtual MotionControllerResult LinerPause(int liner)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 停止动作序列
        /// </summary>
        public virtual MotionControllerResult LinerStop(int liner, bool slow)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取当前运行顺序标志号
        /// </summary>
        public virtual MotionControllerResult LinerGetCurrentMark(int liner, ref int mark)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取当前剩余命令个数
        /// </summary>
        public virtual MotionControllerResult LinerGetRemainBuffer(int liner, ref int count)
        {
            // Default leaves count as passed.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取当前状态机状态
        /// </summary>
        public virtual MotionControllerResult LinerGetBufferState(int liner, ref LinerBufferStates state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取当前状态
        /// </summary>
        public virtual MotionControllerResult LinerGetState(int liner, ref LinerStates state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 修改插补间速度比
        /// </summary>
        public virtual MotionControllerResult LinerChangeSpeedRatio(int liner, double ratio)
        {
            // Only meaningful with FeatureLiner.LinerBufferChangeSpeedRatioEnabled; the default
            // returns NoSupport.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置插补间参数
        /// </summary>
        public virtual MotionControllerResult SetLinerProfile(int liner, LinerProfile profile)
        {
            // Exchanges a LinerProfile; the default neither reads nor fills it.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取插补间参数
        /// </summary>
        public virtual MotionControllerResult GetLinerProfile(int liner, LinerProfile profile)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 添加插补元素(记录设定模式)
        /// </summary>
        public bool LinerAdd(LinerItem item)
        {
            // Appends to the shared collection and always reports true; the item is stored by
            // reference, so later edits to it change the recorded entry. Null is accepted.
            _Liners.Add(item);
            return true;
        }

        /// <summary>
        /// 插补缓冲间数据
        /// </summary>
        protected class LinerCollection : System.Collections.IEnumerable
        {
            /// <summary>
            /// 动作序列数据项
            /// </summary>
            private List<LinerItem> _Items = new List<LinerItem>();

            /// <summary>
            /// 数量
            /// </summary>
            public int Count
            {
                // Count of all items, independent of the read cursor.
                get { return _Items.Count; }
            }

            /// <summary>
            /// 指定数据项
            /// </summary>
            public LinerItem this[int index]
            {
                // Direct access ignores the cursor; an index outside 0 to Count-1 throws.
                get { return _Items[index]; }
            }

            /// <summary>
            /// 索引
            /// </summary>
            private int _Index = 0;

            /// <summary>
            /// 索引
            /// </summary>
            public int Index
            {
                // Read cursor: how many items GetNext has handed out.
                get { return _Index; }
            }

            /// <summary>
            /// 是否结束
            /// </summary>
            public bool IsEnd
            {
                // True once the cursor has passed the last item; with an empty list it is true
                // from the start.
                get { return _Index >= _Items.Count; }
            }

            /// <summary>
            /// 添加新数据项
            /// </summary>
            public void Add(LinerItem item)
            {
                // Appends after the cursor, so an item added during playback is still reached by
                // GetNext.
                _Items.Add(item);
            }

            /// <summary>
            /// 删除数据项
            /// </summary>
            public void Remove(LinerItem item)
            {
                // Removes the first equal item without moving the cursor; removing one before the
                // cursor shifts the rest down, so the item sliding into that slot is not returned
                // by GetNext.
                _Items.Remove(item);
            }

            /// <summary>
            /// 清除所有数据项
            /// </summary>
            public void Clear()
            {
                // Resets the cursor as well, so recording starts afresh.
                _Items.Clear();
                _Index = 0;
            }

            /// <summary>
            /// 获取下一条数据项
            /// </summary>
            public LinerItem GetNext()
            {
                LinerItem itm = null;
                // Returns the item at the cursor and advances; past the end it returns null and
                // leaves the cursor. Example: with three items the calls return items 0, 1, 2,
                // then null, and Index stays 3.
                if (_Index < _Items.Count)
                {
                    itm = _Items[_Index];
                    _Index++;
                }

                return itm;
            }

            /// <summary>
            /// 获取当前索引
            /// </summary>
            public int CurrentIndex
            {
                // Index of the item last returned by GetNext: -1 before the first call, 0 after
                // it.
                get { return _Index - 1; }
            }

            /// <summary>
            /// 获取指定数据索引
            /// </summary>
            public int IndexOf(LinerItem item)
            {
                // Position of the first equal item, or -1.
                return _Items.IndexOf(item);
            }

            /// <summary>
            /// 枚举
            /// </summary>
            public System.Collections.IEnumerator GetEnumerator()
            {
                // Enumerates all items from the start regardless of the cursor; changing the list
                // during enumeration makes List throw.
                foreach (LinerItem itm in _Items)
                {
                    yield return itm;
                }
            }
        }


        /// <summary>
        /// 插补记录项
        /// </summary>
        [Serializable]
        public class LinerItem
        {
            /// <summary>
            /// 插补间记录项名称
            /// </summary>
            public virtual string Name
            {
                // The base item has no name, parameter text or copy; each concrete record
                // overrides these, and null is returned here.
                get { return null; }
            }

            /// <summary>
            /// 插补间记录项参数描述
            /// </summary>
            public virtual string ParamsString
            {
                get { return null; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            protected LinerItem()
            {
            }

            /// <summary>
            /// 复制插补间记录项
            /// </summary>
            public virtual LinerItem Clone()
            {
                // Default Clone returns null, so a record class without its own override cannot be
                // copied.
                return null;
            }
        }

        /// <summary>
        /// 插补申明记录项
        /// </summary>
        [Serializable]
        public class LinerPosition : LinerItem
        {
            /// <summary>
            /// 是否绝对模式
            /// </summary>
            private bool _IsAbs = true;

            /// <summary>
            /// 定位模式描述
            /// </summary>
            public string PositionModeString
            {
                // Display text: absolute when IsAbs is true, which is the default, relative
                // otherwise.
                get { return _IsAbs ? "绝对定位" : "相对定位"; }
            }

            /// <summary>
            /// 是否绝对模式
            /// </summary>
            public bool IsAbs
            {
                get { return _IsAbs; }
                set { _IsAbs = value; }
            }

            /// <summary>
            /// 插补位置模式参数
            /// </summary>
            private LinerPositionProfile _Profile = null;

            /// <summary>
            /// 插补位置模式参数
            /// </summary>
            public LinerPositionProfile Profile
            {
                // May stay null; each Clone copies it through LinerPositionProfile.Clone or keeps
                // null.
                get { return _Profile; }
                set { _Profile = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            protected LinerPosition()
                : base()
            {

            }

            /// <summary>
            /// 包含的轴
            /// </summary>
            public virtual int[] ContainAxises
            {
                // Axes used by the record; null here, overridden by LinerMove and LinerLine.
                get { return null; }
            }
        }


        /// <summary>
        /// 插补位置模式记录参数
        /// </summary>
        [Serializable]
        public class LinerPositionProfile
        {
            /// <summary>
            /// 起始速度
            /// </summary>
            private double _StartSpeed = 0.0;

            /// <summary>
            /// 起始速度
            /// </summary>
            public double StartSpeed
            {
                // Per-segment profile; LinerSpeed starts at 10.0, the other values at 0.0 and
                // AccSetType at None.
                get { return _StartSpeed; }
                set { _StartSpeed = value; }
            }

            /// <summary>
            /// 终止速度
            /// </summary>
            private double _EndSpeed = 0.0;

            /// <summary>
            /// 终止速度
            /// </summary>
            public double EndSpeed
            {
                get { return _EndSpeed; }
                set { _EndSpeed = value; }
            }

            /// <summary>
            /// 运动速度
            /// </summary>
            private double _LinerSpeed = 10.0;

            /// <summary>
            /// 运动速度
            /// </summary>
            public double LinerSpeed
            {
                get { return _LinerSpeed; }
                set { _LinerSpeed = value; }
            }

            /// <summary>
            /// 加速度
            /// </summary>
            private double _Acc = 0.0;

            /// <summary>
            /// 加速度
            /// </summary>
            public double Acc
            {
                get { return _Acc; }
                set { _Acc = value; }
            }

            /// <summary>
            /// 减速度
            /// </summary>
            private double _Dec = 0.0;

            /// <summary>
            /// 减速度
            /// </summary>
            public double Dec
            {
                get { return _Dec; }
                set { _Dec = value; }
            }

            /// <summary>
            /// S曲线平滑时间
            /// </summary>
            private double _SCurve = 0.0;

            /// <summary>
            /// S曲线平滑时间
            /// </summary>
            public double SCurve
            {
                get { return _SCurve; }
                set { _SCurve = value; }
            }

            /// <summary>
            /// 加减速方式
            /// </summary>
            private MotionControllerAccSetTypes _AccSetType = MotionControllerAccSetTypes.None;

            /// <summary>
            /// 加速度方式
            /// </summary>
            public MotionControllerAccSetTypes AccSetType
            {
                get { return _AccSetType; }
                set { _AccSetType = value; }
            }

            /// <summary>
            /// 显示内容
            /// </summary>
            public override string ToString()
            {
                // Builds a space-separated summary in fixed order; AccSetType is not shown and
                // S-curve only when positive. Example: start 0, speed 10, end 0, acc 100, dec 100,
                // S-curve 0 gives "起始速度:0 插补速度:10 终止速度:0 加速:100 减速:100 ".
                StringBuilder sb = new StringBuilder();
                sb.AppendFormat("起始速度:{0} ", _StartSpeed);
                sb.AppendFormat("插补速度:{0} ", _LinerSpeed);
                sb.AppendFormat("终止速度:{0} ", _EndSpeed);
                sb.AppendFormat("加速:{0} ", _Acc);
                sb.AppendFormat("减速:{0} ", _Dec);
                if (_SCurve > 0.0)
                    sb.AppendFormat("S段速:{0} ", _SCurve);
                return sb.ToString();
            }

            /// <summary>
            /// 克隆
            /// </summary>
            public LinerPositionProfile Clone()
            {
                // Field-by-field copy of all seven values, so the copy is independent of the
                // original.
                return new LinerPositionProfile()
                {
                     StartSpeed = _StartSpeed,
                      LinerSpeed = _LinerSpeed,
                       EndSpeed = _EndSpeed,
                        Acc = _Acc,
                         Dec = _Dec,
                          SCurve = _SCurve,
                           AccSetType = _AccSetType
                };
            }
        }



        /// <summary>
        /// 插补移动记录项
        /// </summary>
        [Serializable]
        public class LinerMove : LinerPosition
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "移动"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                // Example: axis 2 at 10.5, blocking, gives "轴2:10.5,模式:阻塞"; IsAbs and the profile
                // are not included.
                get { return string.Format("轴{0}:{1},模式:{2}", _Axis, _Pos, _IsBlock ? "阻塞" : "非阻塞"); }
            }

            /// <summary>
            /// 插补轴
            /// </summary>
            private int _Axis = 0;

            /// <summary>
            /// 插补轴
            /// </summary>
            public int Axis
            {
                get { return _Axis; }
                set { _Axis = value; }
            }

            /// <summary>
            /// 轴目标位置
            /// </summary>
            private double _Pos = 0.0;

            /// <summary>
            /// 轴目标位置
            /// </summary>
            public double Pos
            {
                get { return _Pos; }
                set { _Pos = value; }
            }

            /// <summary>
            /// 是否阻塞状态
            /// </summary>
            private bool _IsBlock = false;

            /// <summary>
            /// 是否阻塞状态
            /// </summary>
            public bool IsBlock
            {
                get { return _IsBlock; }
                set { _IsBlock = value; }
            }

            /// <summary>
            /// 包含的轴
            /// </summary>
            public override int[] ContainAxises
            {
                // A fresh one-element array on each read, so changing it does not affect the
                // record.
                get { return new int[] { _Axis }; }
            }

            /// <summary>
            /// 复制插补间记录项
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies axis, position, both flags and a separate copy of the profile.
                return new LinerMove()
                {
                    Axis = _Axis,
                    Pos = _Pos,
                    IsAbs = IsAbs,
                    IsBlock = IsBlock,
                    Profile = Profile == null ? null : Profile.Clone()
                };
            }
        }

        /// <summary>
        /// 插补直线插补记录项
        /// </summary>
        [Serializable]
        public class LinerLine : LinerPosition
        {
            /// <summary>
            /// 插补轴
            /// </summary>
            private List<int> _Axis = new List<int>();

            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "直线插补"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();

                    // Pairs Axis[i] with Pos[i], so Pos needs at least as many entries as Axis or
                    // the indexer throws; extra positions are not shown. Example: axes [0,1] with
                    // positions [10,20] give "[轴0:10] [轴1:20] " followed by the profile text.
                    for (int i = 0; i < Axis.Count; i++)
                    {
                        sb.AppendFormat("[轴{0}:{1}] ", Axis[i], Pos[i]);
                    }
                    if (Profile != null)
                    {
                        sb.AppendFormat("{0}", Profile.ToString());
                    }

                    return sb.ToString();
                }
            }

            /// <summary>
            /// 插补轴
            /// </summary>
            public List<int> Axis
            {
                // Live list with no setter; callers add axes to it directly, as Clone does.
                get { return _Axis; }
            }

            /// <summary>
            /// 插补位置
            /// </summary>
            private List<double> _Pos = new List<double>();

            /// <summary>
            /// 插补位置
            /// </summary>
            public List<double> Pos
            {
                // Live list of target positions, index-matched to Axis.
                get { return _Pos; }
            }

            /// <summary>
            /// 包含的轴
            /// </summary>
            public override int[] ContainAxises
            {
                // A copy of the axis list, independent of later changes.
                get { return _Axis.ToArray(); }
            }

            /// <summary>
            /// 复制插补间记录项
            /// </summary>
            public override LinerItem Clone()
            {
                // Builds a new record and copies the lists element by element, so the copy shares
                // no list with the original.
                LinerLine item = new LinerLine();
                foreach (int axis in _Axis)
                {
                    item.Axis.Add(axis);
                };
                foreach (double pos in _Pos)
                {
                    item.Pos.Add(pos);
                };
                item.IsAbs = IsAbs;
                item.Profile = Profile == null ? null : Profile.Clone();

                return item;
            }
        }




        /// <summary>
        /// 插补弧线插补记录项
        /// </summary>
        [Serializable]
        public class LinerArc : LinerLine
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "圆弧插补"; }
            }

            /// <summary>
            /// 绕半径走圈圈数
            /// </summary>
            private int _Circle = 0;

            /// <summary>
            /// 绕半径走圈圈数
            /// </summary>
            public int Circle
            {
                // Number of full turns, 0 by default.
                get { return _Circle; }
                set { _Circle = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            protected LinerArc()
            {
            }
        }

        /// <summary>
        /// 插补圆弧插补(圆心+终点)记录项
        /// </summary>
        [Serializable]
        public class LinerArcCenter : LinerArc
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "平面圆弧插补(圆心+终点)"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    // Lists axes, end point and centre as comma-separated values in brackets.
                    // Example: axes [0,1], end [10,0], centre [5,0], counter-clockwise, 0 turns
                    // gives "轴:[0,1] 终点:[10,0] 圆心:[5,0] 方向:逆时针 圈数:0 " plus the profile text.
                    StringBuilder sb = new StringBuilder();
                    sb.Append("轴:[");
                    for (int i = 0; i < Axis.Count; i++)
                    {
                        // Comma after every element but the last; the same pattern repeats for
                        // each list below.
                        if (i < Axis.Count - 1)
                            sb.AppendFormat("{0},", Axis[i]);
                        else
                            sb.AppendFormat("{0}", Axis[i]);
                    }
                    sb.Append("] ");

                    sb.Append("终点:[");
                    for (int i = 0; i < Pos.Count; i++)
                    {
                        if (i < Pos.Count - 1)
                            sb.AppendFormat("{0},", Pos[i]);
                        else
                            sb.AppendFormat("{0}", Pos[i]);
                    }
                    sb.Append("] ");

                    sb.Append("圆心:[");
                    for (int i = 0; i < Center.Count; i++)
                    {
                        if (i < Center.Count - 1)
                            sb.AppendFormat("{0},", Center[i]);
                        else
                            sb.AppendFormat("{0}", Center[i]);
                    }
                    sb.Append("] ");

                    sb.AppendFormat("方向:{0} ", CCW ? "逆时针" : "顺时针");
                    sb.AppendFormat("圈数:{0} ", Circle);
                    if (Profile != null)
                    {
                        sb.AppendFormat("{0}", Profile.ToString());
                    }

                    return sb.ToString();
                }
            }

            /// <summary>
            /// 弧线圆心
            /// </summary>
            private List<double> _Center = new List<double>();

            /// <summary>
            /// 弧线圆心
            /// </summary>
            public List<double> Center
            {
                // Live list of centre coordinates, filled by the caller.
                get { return _Center; }
            }

            /// <summary>
            /// 是否逆时针
            /// </summary>
            private bool _CCW = true;

            /// <summary>
            /// 是否逆时针
            /// </summary>
            public bool CCW
            {
                // Counter-clockwise by default.
                get { return _CCW; }
                set { _CCW = value; }
            }

            /// <summary>
            /// 复制插补间记录项
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies all three lists plus direction, mode, turns and a separate profile.
                LinerArcCenter item = new LinerArcCenter();
                foreach (int axis in Axis)
                {
                    item.Axis.Add(axis);
                };
                foreach (double pos in Pos)
                {
                    item.Pos.Add(pos);
                };
                foreach (double center in Center)
                {
                    item.Center.Add(center);
                };
                item.CCW = _CCW;
                item.IsAbs = IsAbs;
                item.Circle = Circle;
                item.Profile = Profile == null ? null : Profile.Clone();

                return item;
            }
        }



        /// <summary>
        /// 插补圆弧插补(半径+终点)记录项
        /// </summary>
        [Serializable]
        public class LinerArcRadius : LinerArc
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "平面圆弧插补(半径+终点)"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.Append("轴:[");
                    for (int i = 0; i < Axis.Count; i++)
                    {
                        if (i < Axis.Count - 1)
                            sb.AppendFormat("{0},", Axis[i]);
                        else
                            sb.AppendFormat("{0}", Axis[i]);
                    }
                    sb.Append("] ");

                    sb.Append("终点:[");
                    for (int i = 0; i < Pos.Count; i++)
                    {
                        if (i < Pos.Count - 1)
                            sb.AppendFormat("{0},", Pos[i]);
                        else
                            sb.AppendFormat("{0}", Pos[i]);
                    }
                    sb.Append("] ");

                    // Radius appears as one bracketed value, e.g. "半径:[5] ".
                    sb.AppendFormat("半径:[{0}] ", Radius);
                    sb.AppendFormat("方向:{0} ", CCW ? "逆时针" : "顺时针");
                    sb.AppendFormat("圈数:{0} ", Circle);
                    if (Profile != null)
                    {
                        sb.AppendFormat("{0}", Profile.ToString());
                    }

                    return sb.ToString();
                }
            }

            /// <summary>
            /// 弧线半径
            /// </summary>
            private double _Radius = 0.0;

            /// <summary>
            /// 弧线半径
            /// </summary>
            public double Radius
            {
                get { return _Radius; }
                set { _Radius = value; }
            }

            /// <summary>
            /// 是否逆时针
            /// </summary>
            private bool _CCW = true;

            /// <summary>
            /// 是否逆时针
            /// </summary>
            public bool CCW
            {
                get { return _CCW; }
                set { _CCW = value; }
            }

            /// <summary>
            /// 复制插补间记录项
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies both lists plus radius, direction, mode, turns and a separate profile.
                LinerArcRadius item = new LinerArcRadius();
                foreach (int axis in Axis)
                {
                    item.Axis.Add(axis);
                };
                foreach (double pos in Pos)
                {
                    item.Pos.Add(pos);
                };
                item.Radius = Radius;
                item.CCW = CCW;
                item.IsAbs = IsAbs;
                item.Circle = Circle;
                item.Profile = Profile == null ? null : Profile.Clone();

                return item;
            }
        }
        /// <summary>
        /// 插补圆弧插补(3点)记录项
        /// </summary>
        [Serializable]
        public class LinerArc3Points : LinerArc
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "平面圆弧插补(3点)"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    // Same layout as the other arc forms, with the middle point in place of centre
                    // or radius and no direction text.
                    StringBuilder sb = new StringBuilder();
                    sb.Append("轴:[");
                    for (int i = 0; i < Axis.Count; i++)
                    {
                        if (i < Axis.Count - 1)
                            sb.AppendFormat("{0},", Axis[i]);
                        else
                            sb.AppendFormat("{0}", Axis[i]);
                    }
                    sb.Append("] ");

                    sb.Append("终点:[");
                    for (int i = 0; i < Pos.Count; i++)
                    {
                        if (i < Pos.Count - 1)
                            sb.AppendFormat("{0},", Pos[i]);
                        else
                            sb.AppendFormat("{0}", Pos[i]);
                    }
                    sb.Append("] ");

                    sb.Append("中间:[");
                    for (int i = 0; i < Mid.Count; i++)
                    {
                        if (i < Mid.Count - 1)
                            sb.AppendFormat("{0},", Mid[i]);
                        else
                            sb.AppendFormat("{0}", Mid[i]);
                    }
                    sb.Append("] ");

                    sb.AppendFormat("圈数:{0} ", Circle);
                    if (Profile != null)
                    {
                        sb.AppendFormat("{0}", Profile.ToString());
                    }

                    return sb.ToString();
                }
            }

            /// <summary>
            /// 弧线中间
            /// </summary>
            private List<double> _Mid = new List<double>();

            /// <summary>
            /// 弧线中间
            /// </summary>
            public List<double> Mid
            {
                // Live list of middle-point coordinates.
                get { return _Mid; }
            }

            /// <summary>
            /// 复制插补间记录项
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies the three lists plus mode, turns and a separate profile.
                LinerArc3Points item = new LinerArc3Points();
                foreach (int axis in Axis)
                {
                    item.Axis.Add(axis);
                };
                foreach (double pos in Pos)
                {
                    item.Pos.Add(pos);
                };
                foreach (double mid in Mid)
                {
                    item.Mid.Add(mid);
                };
                item.IsAbs = IsAbs;
                item.Circle = Circle;
                item.Profile = Profile == null ? null : Profile.Clone();

                return item;
            }
        }


        /// <summary>
        /// 插补螺旋线插补(圆心+终点)记录项
        /// </summary>
        [Serializable]
        public class LinerHelixCenter : LinerArcCenter
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                // The helix records only rename their arc parent; data and parameter text are
                // inherited.
                get { return "螺旋线插补(中心+终点)"; }
            }
        }

        /// <summary>
        /// 插补螺旋线插补(半径+终点)记录项
        /// </summary>
        [Serializable]
        public class LinerHelixRadius : LinerArcRadius
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "螺旋线插补(半径+终点)"; }
            }
        }

        /// <summary>
        /// 插补螺旋线插补(3点)记录项
        /// </summary>
        [Serializable]
        public class LinerHelix3Points : LinerArc3Points
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "螺旋线插补(3点)"; }
            }
        }



        /// <summary>
        /// 插补动作记录项
        /// </summary>
        [Serializable]
        public class LinerAction : LinerItem
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            protected LinerAction()
                : base()
            {

            }
        }

        /// <summary>
        /// 插补动作延时记录项
        /// </summary>
        [Serializable]
        public class LinerDelay : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "延时"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    // Example: Time 0.5 gives "时间:0.5秒".
                    sb.AppendFormat("时间:{0}秒", Time);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// 延时时间
            /// </summary>
            private double _Time = 0.0;

            /// <summary>
            /// 延时时间
            /// </summary>
            public double Time
            {
                get { return _Time; }
                set { _Time = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies the single time value.
                return new LinerDelay()
                {
                    Time = Time
                };
            }
        }

        /// <summary>
        /// 插补动作等待输入记录项
        /// </summary>
        [Serializable]
        public class LinerWaitInput : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "等待输入"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("输入口:{0} ", IO);
                    // Status true shows high, false shows low.
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    sb.AppendFormat("超时:{0}秒 ", Time);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输入IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 超时
            /// </summary>
            private double _Time = 0.0;

            /// <summary>
            /// 超时
            /// </summary>
            public double Time
            {
                get { return _Time; }
                set { _Time = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies the three value fields.
                return new LinerWaitInput()
                {
                    IO = IO,
                    Status = Status,
                    Time = Time
                };
            }
        }

        /// <summary>
        /// 插补动作状态滞后输出记录项
        /// </summary>
        [Serializable]
        public class LinerStartDelayOutput : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "起点滞后输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("输出口:{0} ", IO);
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    // Any DelayMode other than Time is labelled as distance.
                    sb.AppendFormat("滞后模式:{0} ", DelayMode == TimeDist.Time ? "时间(S)" : "距离");
                    sb.AppendFormat("滞后值:{0} ", DelayValue);
                    sb.AppendFormat("翻转时间(S):{0} ", ReverseTime);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输出IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 滞后值
            /// </summary>
            private double _DelayValue = 0.0;

            /// <summary>
            /// 滞后值
            /// </summary>
            public double DelayValue
            {
                get { return _DelayValue; }
                set { _DelayValue = value; }
            }

            /// <summary>
            /// 滞后方式
            /// </summary>
            private TimeDist _DelayMode = TimeDist.Dist;

            /// <summary>
            /// 滞后方式
            /// </summary>
            public TimeDist DelayMode
            {
                get { return _DelayMode; }
                set { _DelayMode = value; }
            }

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到动作结束,否则表示脉冲输出)
            /// </summary>
            private double _ReverseTime = 0.0;

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到动作结束,否则表示脉冲输出)
            /// </summary>
            public double ReverseTime
            {
                get { return _ReverseTime; }
                set { _ReverseTime = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies every field; all are value types.
                return new LinerStartDelayOutput()
                {
                    IO = IO,
                    Status = Status,
                    DelayMode = DelayMode,
                    DelayValue = DelayValue,
                    ReverseTime = ReverseTime                     
                };
            }
        }

        /// <summary>
        /// 插补动作状态滞后输出记录项
        /// </summary>
        [Serializable]
        public class LinerEndDelayOutput : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "终点滞后输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("输出口:{0} ", IO);
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    // This record has no mode, so the delay is always labelled in seconds.
                    sb.AppendFormat("滞后时间(S):{0} ", DelayValue);
                    sb.AppendFormat("翻转时间(S):{0} ", ReverseTime);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输出IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 滞后值
            /// </summary>
            private double _DelayValue = 0.0;

            /// <summary>
            /// 滞后值
            /// </summary>
            public double DelayValue
            {
                get { return _DelayValue; }
                set { _DelayValue = value; }
            }

            /// <summary>
            /// 翻转时间(应该 < AheadValue,AheadValue=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            private double _ReverseTime = 0.0;

            /// <summary>
            /// 翻转时间(应该 < AheadValue,AheadValue=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            public double ReverseTime
            {
                get { return _ReverseTime; }
                set { _ReverseTime = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                return new LinerEndDelayOutput()
                {
                    IO = IO,
                    Status = Status,
                    DelayValue = DelayValue,
                    ReverseTime = ReverseTime                    
                };
            }
        }

        /// <summary>
        /// 插补动作状态提前输出记录项
        /// </summary>
        [Serializable]
        public class LinerEndAheadOutput : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "终点提前输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("输出口:{0} ", IO);
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    // Any AheadMode other than Time is labelled as distance.
                    sb.AppendFormat("提前模式:{0} ", AheadMode == TimeDist.Time ? "时间(S)" : "距离");
                    sb.AppendFormat("提前值:{0} ", AheadValue);
                    sb.AppendFormat("翻转时间(S):{0} ", ReverseTime);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输出IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 提前值
            /// </summary>
            private double _AheadValue = 0.0;

            /// <summary>
            /// 提前值
            /// </summary>
            public double AheadValue
            {
                get { return _AheadValue; }
                set { _AheadValue = value; }
            }

            /// <summary>
            /// 提前方式
            /// </summary>
            private TimeDist _AheadMode = TimeDist.Dist;

            /// <summary>
            /// 提前方式
            /// </summary>
            public TimeDist AheadMode
            {
                get { return _AheadMode; }
                set { _AheadMode = value; }
            }

            /// <summary>
            /// 翻转时间(应该 < AheadValue,AheadValue=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            private double _ReverseTime = 0.0;

            /// <summary>
            /// 翻转时间(应该 < AheadValue,AheadValue=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            public double ReverseTime
            {
                get { return _ReverseTime; }
                set { _ReverseTime = value; }
            }


            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies all five fields.
                return new LinerEndAheadOutput()
                {
                    IO = IO,
                    Status = Status,
                    AheadMode = AheadMode,
                    AheadValue = AheadValue,
                    ReverseTime = ReverseTime
                };
            }
        }

        /// <summary>
        /// 插补动作直接输出记录项
        /// </summary>
        [Serializable]
        public class LinerOutput : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "直接输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("输出口:{0} ", IO);
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    sb.AppendFormat("翻转时间(S):{0} ", ReverseTime);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输出IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到指定时间,否则表示脉冲输出)
            /// </summary>
            private double _ReverseTime = 0.0;

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            public double ReverseTime
            {
                get { return _ReverseTime; }
                set { _ReverseTime = value; }
            }


            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies all three fields.
                return new LinerOutput()
                {
                    IO = IO,
                    Status = Status,
                    ReverseTime = ReverseTime
                };
            }
        }

        /// <summary>
        /// 插补动作清除IO动作指令
        /// </summary>
        [Serializable]
        public class LinerClearIOAction : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "清除IO动作"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    // Lists each of the 32 mask bits as "index:yes/no," with a trailing comma,
                    // e.g. "0:是,1:否,".
                    for (int i = 0; i < _Mask.Length; i++)
                    {
                        sb.AppendFormat("{0}:{1},", i, _Mask[i] ? "是" : "否");
                    }
                    return sb.ToString();
                }
            }

            /// <summary>
            /// 掩码
            /// </summary>
            private bool[] _Mask = new bool[32];

            /// <summary>
            /// 掩码
            /// </summary>
            public bool[] Mask
            {
                // The array has a fixed length of 32 and is returned itself, so callers set bits
                // in place; it cannot be replaced.
                get { return _Mask; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                LinerClearIOAction item = new LinerClearIOAction();
                // Copies element by element into the new item's own array, so the clone is
                // independent.
                for (int i = 0; i < _Mask.Length; i++)
                {
                    item.Mask[i] = _Mask[i];
                }
                return item;
            }

        }

        /// <summary>
        /// 插补动作状态滞后PWM输出记录项
        /// </summary>
        [Serializable]
        public class LinerStartDelayPWM : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "起点滞后PWM输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("PWM口:{0} ", IO);
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    sb.AppendFormat("滞后模式:{0} ", DelayMode == TimeDist.Time ? "时间(S)" : "距离");
                    sb.AppendFormat("滞后值:{0} ", DelayValue);
                    sb.AppendFormat("翻转时间(S):{0} ", ReverseTime);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输出IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 滞后值
            /// </summary>
            private double _DelayValue = 0.0;

            /// <summary>
            /// 滞后值
            /// </summary>
            public double DelayValue
            {
                get { return _DelayValue; }
                set { _DelayValue = value; }
            }

            /// <summary>
            /// 滞后方式
            /// </summary>
            private TimeDist _DelayMode = TimeDist.Dist;

            /// <summary>
            /// 滞后方式
            /// </summary>
            public TimeDist DelayMode
            {
                get { return _DelayMode; }
                set { _DelayMode = value; }
            }

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到动作结束,否则表示脉冲输出)
            /// </summary>
            private double _ReverseTime = 0.0;

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到动作结束,否则表示脉冲输出)
            /// </summary>
            public double ReverseTime
            {
                get { return _ReverseTime; }
                set { _ReverseTime = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies all five fields.
                return new LinerStartDelayPWM()
                {
                    IO = IO,
                    Status = Status,
                    DelayMode = DelayMode,
                    DelayValue = DelayValue,
                    ReverseTime = ReverseTime
                };
            }
        }

        /// <summary>
        /// 插补动作状态提前PWM输出记录项
        /// </summary>
        [Serializable]
        public class LinerEndAheadPWM : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "终点提前PWM输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("PWM口:{0} ", IO);
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    sb.AppendFormat("提前模式:{0} ", AheadMode == TimeDist.Time ? "时间(S)" : "距离");
                    sb.AppendFormat("提前值:{0} ", AheadValue);
                    sb.AppendFormat("翻转时间(S):{0} ", ReverseTime);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输出IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 提前值
            /// </summary>
            private double _AheadValue = 0.0;

            /// <summary>
            /// 提前值
            /// </summary>
            public double AheadValue
            {
                get { return _AheadValue; }
                set { _AheadValue = value; }
            }

            /// <summary>
            /// 提前方式
            /// </summary>
            private TimeDist _AheadMode = TimeDist.Dist;

            /// <summary>
            /// 提前方式
            /// </summary>
            public TimeDist AheadMode
            {
                get { return _AheadMode; }
                set { _AheadMode = value; }
            }

            /// <summary>
            /// 翻转时间(应该 < AheadValue,AheadValue=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            private double _ReverseTime = 0.0;

            /// <summary>
            /// 翻转时间(应该 < AheadValue,AheadValue=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            public double ReverseTime
            {
                get { return _ReverseTime; }
                set { _ReverseTime = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies all five fields.
                return new LinerEndAheadPWM()
                {
                    IO = IO,
                    Status = Status,
                    AheadMode = AheadMode,
                    AheadValue = AheadValue,
                    ReverseTime = ReverseTime
                };
            }
        }

        /// <summary>
        /// 插补动作PWM输出记录项
        /// </summary>
        [Serializable]
        public class LinerPWM : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "PWM输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("PWM口:{0} ", IO);
                    sb.AppendFormat("状态:{0} ", Status ? "高" : "低");
                    sb.AppendFormat("翻转时间(S):{0} ", ReverseTime);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// IO口号
            /// </summary>
            private int _IO = 0;

            /// <summary>
            /// 输出IO口号
            /// </summary>
            public int IO
            {
                get { return _IO; }
                set { _IO = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            private bool _Status = false;

            /// <summary>
            /// 状态
            /// </summary>
            public bool Status
            {
                get { return _Status; }
                set { _Status = value; }
            }

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到指定时间,否则表示脉冲输出)
            /// </summary>
            private double _ReverseTime = 0.0;

            /// <summary>
            /// 翻转时间(应该 < Duty,Duty=0表示一直输出直到动作开始,否则表示脉冲输出)
            /// </summary>
            public double ReverseTime
            {
                get { return _ReverseTime; }
                set { _ReverseTime = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                // Copies all three fields.
                return new LinerPWM()
                {
                    IO = IO,
                    Status = Status,
                    ReverseTime = ReverseTime
                };
            }
        }

        /// <summary>
        /// 插补动作DA输出
        /// </summary>
        [Serializable]
        public class LinerDA : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "DA输出"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendFormat("通道{0},", _Channel);
                    // Example: channel 1 enabled gives "通道1,开".
                    sb.AppendFormat("{0}", _Enable ? "开" : "关");

                    return sb.ToString();
                }
            }

            /// <summary>
            /// 通道
            /// </summary>
            private int _Channel = 0;

            /// <summary>
            /// 通道
            /// </summary>
            public int Channel
            {
                get { return _Channel; }
                set { _Channel = value; }
            }

            /// <summary>
            /// 有效
            /// </summary>
            private bool _Enable = false;

            /// <summary>
            /// 有效
            /// </summary>
            public bool Enable
            {
                get { return _Enable; }
                set { _Enable = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                return new LinerDA()
                {
                    Channel = _Channel,
                    Enable = _Enable
                };
            }
        }

        /// <summary>
        /// 插补动作变速记录项
        /// </summary>
        [Serializable]
        public class LinerChangeSpeed : LinerAction
        {
            /// <summary>
            /// 插补动作名称
            /// </summary>
            public override string Name
            {
                get { return "变速"; }
            }

            /// <summary>
            /// 插补动作参数
            /// </summary>
            public override string ParamsString
            {
                get
                {
                    StringBuilder sb = new StringBuilder();
                    // Percent is a fraction: 0.5 is shown as "比率50%".
                    sb.AppendFormat("比率{0}%", _Percent * 100.0);
                    return sb.ToString();
                }
            }

            /// <summary>
            /// 速度比率
            /// </summary>
            private double _Percent = 1.0;

            /// <summary>
            /// 速度比率
            /// </summary>
            public double Percent
            {
                // 1.0, unchanged speed, by default.
                get { return _Percent; }
                set { _Percent = value; }
            }

            /// <summary>
            /// 复制
            /// </summary>
            public override LinerItem Clone()
            {
                return new LinerChangeSpeed()
                {
                    Percent = _Percent
                };
            }
        }


        #endregion


        #region 齿轮跟随

        /// <summary>
        /// 设置跟随参数
        /// </summary>
        public virtual MotionControllerResult GearSetFollowProfile(int axis, bool enabled, int master)
        {
            // Gear following and its error protection are left to subclasses.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取跟随参数
        /// </summary>
        public virtual MotionControllerResult GearGetFollowProfile(int axis, ref bool enabled, ref int master)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置跟随误差保护
        /// </summary>
        public virtual MotionControllerResult GearSetErrorProtect(int axis, bool enabled, int dstp_error, int emg_error)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取跟随误差保护
        /// </summary>
        public virtual MotionControllerResult GearGetErrorProtect(int axis, ref bool enabled, ref int dstp_error, ref int emg_error)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region 位置比较

        /// <summary>
        /// 设置比较器
        /// </summary>
        public virtual MotionControllerResult CompareSet(int axis, bool enabled, PositionSources source)
        {
            // Compare methods come in per-axis, two-axis (array arguments) and high-speed
            // (comparator number) families; CompareActionToInt gives an action's code.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取比较器设置
        /// </summary>
        public virtual MotionControllerResult CompareGet(int axis, ref bool enabled, ref PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除比较点
        /// </summary>
        public virtual MotionControllerResult CompareClear(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 添加比较点
        /// </summary>
        public virtual MotionControllerResult CompareAdd(int axis, double pos, bool dir, CompareActions action, int param)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 添加比较点(IO输出)
        /// </summary>
        public virtual MotionControllerResult CompareAdd(int axis, double pos, bool dir, int io, int cycle, bool logic)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取当前比较点
        /// </summary>
        public virtual MotionControllerResult CompareGetCurrent(int axis, ref double pos)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取已比较点数
        /// </summary>
        public virtual MotionControllerResult CompareGetRunnedCount(int axis, ref int count)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取剩余比较点数
        /// </summary>
        public virtual MotionControllerResult CompareGetRemainCount(int axis, ref int count)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置二维比较器
        /// </summary>
        public virtual MotionControllerResult Compare2DSet(bool enabled, PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取二维比较器设置
        /// </summary>
        public virtual MotionControllerResult Compare2DGet(ref bool enabled, ref PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除二维比较点
        /// </summary>
        public virtual MotionControllerResult Compare2DClear()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 添加二维比较点
        /// </summary>
        public virtual MotionControllerResult Compare2DAdd(int[] axis, double[] pos, bool[] dir, CompareActions action, int param)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取当前二维比较点
        /// </summary>
        public virtual MotionControllerResult Compare2DGetCurrent(double[] pos)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取已比较的二维点数
        /// </summary>
        public virtual MotionControllerResult Compare2DGetRunnedCount(ref int count)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取剩余的二维比较点数
        /// </summary>
        public virtual MotionControllerResult Compare2DGetRemainCount(ref int count)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 高速比较器是否可用
        /// </summary>
        public virtual MotionControllerResult CompareHIsEnable(int cmp, ref bool enable)
        {
            // Unlike the other defaults, this reports every comparator as usable and returns
            // Success whatever cmp is.
            enable = true;
            return MotionControllerResult.Success;
        }

        /// <summary>
        /// 设置高速比较模式
        /// </summary>
        public virtual MotionControllerResult CompareHSetMode(int cmp, CompareHModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取高速比较模式
        /// </summary>
        public virtual MotionControllerResult CompareHGetMode(int cmp, ref CompareHModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置高速比较器
        /// </summary>
        public virtual MotionControllerResult CompareHSet(int cmp, int axis, PositionSources source, bool logic, int time)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取高速比较器设置
        /// </summary>
        public virtual MotionControllerResult CompareHGet(int cmp, ref int axis, ref PositionSources source, ref bool logic, ref int time)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 添加高速比较点
        /// </summary>
        public virtual MotionControllerResult CompareHAdd(int cmp, double pos)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置高速线性比较参数
        /// </summary>
        public virtual MotionControllerResult CompareHSetLiner(int cmp, double inc, int count)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取高速线性比较参数
        /// </summary>
        public virtual MotionControllerResult CompareHGetLiner(int cmp, ref double inc, ref int count)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取高速比较状态
        /// </summary>
        public virtual MotionControllerResult CompareHGetState(int cmp, ref int remaincount, ref double currentpos, ref int runnedcount)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除高速比较点
        /// </summary>
        public virtual MotionControllerResult CompareHClear(int cmp)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取高速比较输出口状态
        /// </summary>
        public virtual MotionControllerResult CompareHReadPin(int cmp, ref bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入高速比较输出口状态
        /// </summary>
        public virtual MotionControllerResult CompareHWirtePin(int cmp, bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region PVT运动

        /// <summary>
        /// PTT数据表
        /// </summary>
        public virtual MotionControllerResult PttTable(int axis, double[] time, double[] pos)
        {
            // The table methods take parallel arrays for one axis and PvtMove takes a list of
            // axes; all default to NoSupport.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// PTS数据表
        /// </summary>
        public virtual MotionControllerResult PtsTable(int axis, double[] time, double[] pos, double[] percent)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// PVT数据表
        /// </summary>
        public virtual MotionControllerResult PvtTable(int axis, double[] time, double[] pos, double[] speed)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// PVTS数据表
        /// </summary>
        public virtual MotionControllerResult PvtsTable(int axis, double[] time, double[] pos, double startspeed, double endspeed)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 启动PVT运动
        /// </summary>
        public virtual MotionControllerResult PvtMove(int[] axis)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region 锁存

        /// <summary>
        /// 设置原点锁存方式
        /// </summary>
        public virtual MotionControllerResult HomeLatchSetMode(int axis, bool enabled, bool logic, PositionSources source)
        {
            // Latch methods come in per-axis and per-port (ltc) families plus software latches
            // with an input number; LatchModeToInt and PositionSourceToInt give their codes.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取原点锁存方式
        /// </summary>
        public virtual MotionControllerResult HomeLatchGetMode(int axis, ref bool enabled, ref bool logic, ref PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 复位原点锁存标志
        /// </summary>
        public virtual MotionControllerResult HomeLatchResetFlag(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取原点锁存标志
        /// </summary>
        public virtual MotionControllerResult HomeLatchGetFlag(int axis, ref bool latch)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取原点锁存值
        /// </summary>
        public virtual MotionControllerResult HomeLatchGetValue(int axis, ref double value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴对应的锁存口
        /// </summary>
        public virtual MotionControllerResult LatchGetLTC(int axis, ref int ltc)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存口对应的轴
        /// </summary>
        public virtual MotionControllerResult LatchGetAxis(int ltc, ref int[] axises)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置锁存口逻辑
        /// </summary>
        public virtual MotionControllerResult LatchSetLTCMode(int axis, bool logic)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存口逻辑
        /// </summary>
        public virtual MotionControllerResult LatchGetLTCMode(int axis, ref bool logic)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置锁存方式
        /// </summary>
        public virtual MotionControllerResult LatchSetMode(int axis, LatchModes mode, PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存方式
        /// </summary>
        public virtual MotionControllerResult LatchGetMode(int axis, ref LatchModes mode, ref PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置锁存延时停止时间
        /// </summary>
        public virtual MotionControllerResult LatchSetStopTime(int axis, int time)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存延时停止时间
        /// </summary>
        public virtual MotionControllerResult LatchGetStopTime(int axis, ref int time)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置锁存联动输出
        /// </summary>
        public virtual MotionControllerResult LatchSetOutMode(int axis, bool enabled, int io)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存联动输出
        /// </summary>
        public virtual MotionControllerResult LatchGetOutMode(int axis, ref bool enabled, ref int io)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 复位锁存标志
        /// </summary>
        public virtual MotionControllerResult LatchResetFlag(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存标志
        /// </summary>
        public virtual MotionControllerResult LatchGetFlag(int axis, ref int flag)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存值
        /// </summary>
        public virtual MotionControllerResult LatchGetValue(int axis, ref double value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存个数
        /// </summary>
        public virtual MotionControllerResult LatchGetNum(int axis, ref int latchnum)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取指定序号的锁存值
        /// </summary>
        public virtual MotionControllerResult LatchGetValue(int axis, int index, ref double value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置锁存口方式
        /// </summary>
        public virtual MotionControllerResult LatchSetLTCMode(int ltc, LatchModes mode, LatchLogics logic, double filter)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存口方式
        /// </summary>
        public virtual MotionControllerResult LatchGetLTCMode(int ltc, ref LatchModes mode, ref LatchLogics logic, ref double filter)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置锁存位置源
        /// </summary>
        public virtual MotionControllerResult LatchSetSource(int ltc, int axis, PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取锁存位置源
        /// </summary>
        public virtual MotionControllerResult LatchGetSource(int ltc, int axis, ref PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 复位锁存口
        /// </summary>
        public virtual MotionControllerResult LatchReset(int ltc)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴锁存值个数
        /// </summary>
        public virtual MotionControllerResult LatchGetAxisValueNum(int ltc, int axis, ref int num)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴锁存值
        /// </summary>
        public virtual MotionControllerResult LatchGetAxisValue(int ltc, int axis, ref double value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置软锁存方式
        /// </summary>
        public virtual MotionControllerResult SoftLatchSetLTCMode(int ltc, bool enable, LatchModes mode, int ioin, LatchLogics logic, double filter)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取软锁存方式
        /// </summary>
        public virtual MotionControllerResult SoftLatchGetLTCMode(int ltc, ref bool enable, ref LatchModes mode, ref int ioin, ref LatchLogics logic, ref double filter)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置软锁存位置源
        /// </summary>
        public virtual MotionControllerResult SoftLatchSetSource(int ltc, int axis, PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取软锁存位置源
        /// </summary>
        public virtual MotionControllerResult SoftLatchGetSource(int ltc, int axis, ref PositionSources source)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 复位软锁存
        /// </summary>
        public virtual MotionControllerResult SoftLatchReset(int ltc)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取软锁存值个数
        /// </summary>
        public virtual MotionControllerResult SoftLatchGetAxisValueNum(int ltc, int axis, ref int num)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取软锁存值
        /// </summary>
        public virtual MotionControllerResult SoftLatchGetAxisValue(int ltc, int axis, ref double value)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region 手轮

        /// <summary>
        /// 设置手轮通道
        /// </summary>
        public virtual MotionControllerResult HandwheelSetChannel(HandwheelChannelTypes type)
        {
            // Handwheel methods default to NoSupport; HandwheelModeToInt gives the mode codes.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取手轮通道
        /// </summary>
        public virtual MotionControllerResult HandwheelGetChannel(ref HandwheelChannelTypes type)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置手轮模式
        /// </summary>
        public virtual MotionControllerResult HandwheelSetMode(int axis, HandwheelModes mode, int multi)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取手轮模式
        /// </summary>
        public virtual MotionControllerResult HandwheelGetMode(int axis, ref HandwheelModes mode, ref int multi)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置多轴手轮模式
        /// </summary>
        public virtual MotionControllerResult HandwheelSetMode(HandwheelModes mode, int[] axis, int[] multi)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取多轴手轮模式
        /// </summary>
        public virtual MotionControllerResult HandwheelGetMode(ref HandwheelModes mode, ref int[] axis, ref int[] multi)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 启动手轮运动
        /// </summary>
        public virtual MotionControllerResult HandwheelMove(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置手轮编码器值
        /// </summary>
        public virtual MotionControllerResult HandwheelSetEncoder(int ch, int pos)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取手轮编码器值
        /// </summary>
        public virtual MotionControllerResult HandwheelGetEncoder(int ch, ref int pos)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region PWM与AD/DA

        /// <summary>
        /// 设置PWM使能
        /// </summary>
        public virtual MotionControllerResult PWMSetEnable(bool enable)
        {
            // PWM and AD/DA access by channel, all defaulting to NoSupport.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取PWM使能
        /// </summary>
        public virtual MotionControllerResult PWMGetEnable(ref bool enable)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置PWM输出
        /// </summary>
        public virtual MotionControllerResult PWMSetOutput(int channel, double duty, double freq)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取PWM输出
        /// </summary>
        public virtual MotionControllerResult PWMGetOutput(int channel, ref double duty, ref double freq)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置DA使能
        /// </summary>
        public virtual MotionControllerResult DASetEnable(bool enable)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取DA使能
        /// </summary>
        public virtual MotionControllerResult DAGetEnable(ref bool enable)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置DA输出
        /// </summary>
        public virtual MotionControllerResult DASetOutput(int channel, double vout)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取DA输出
        /// </summary>
        public virtual MotionControllerResult DAGetOutput(int channel, ref double vout)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取AD输入
        /// </summary>
        public virtual MotionControllerResult ADGetInput(int channel, ref double vout)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region 轨迹

        /// <summary>
        /// 开始记录轨迹
        /// </summary>
        public virtual MotionControllerResult TraceFileStart(List<int> axises, TraceFileSources source)
        {
            // Trace recording takes a list of axes and a source; upload fills one data collection
            // per axis.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 停止记录轨迹
        /// </summary>
        public virtual MotionControllerResult TraceFileStop()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 上传轨迹数据
        /// </summary>
        public virtual MotionControllerResult TraceFileUpload(int axisnum, List<TraceFileDataCollection> datas)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region CAN

        /// <summary>
        /// 设置CAN状态
        /// </summary>
        public virtual MotionControllerResult CANSetState(int nodenum, CANStates state, CANBaudRates rate)
        {
            // CAN node access defaults to NoSupport; the toggle helper below builds on the read
            // and write pair.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取CAN状态
        /// </summary>
        public virtual MotionControllerResult CANGetState(ref int nodenum, ref CANStates state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取CAN节点输入口状态
        /// </summary>
        public virtual MotionControllerResult CANReadIOIn(int nodeid, int io, ref bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取CAN节点输入口状态
        /// </summary>
        public virtual MotionControllerResult CANReadIOIn(int nodeid, bool[] status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取CAN节点输出口状态
        /// </summary>
        public virtual MotionControllerResult CANReadIOOut(int nodeid, int io, ref bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取CAN节点输出口状态
        /// </summary>
        public virtual MotionControllerResult CANReadIOOut(int nodeid, bool[] status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入CAN节点输出口状态
        /// </summary>
        public virtual MotionControllerResult CANWriteIOOut(int nodeid, int io, bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入CAN节点输出口状态
        /// </summary>
        public virtual MotionControllerResult CANWriteIOOut(int nodeid, bool[] status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入CAN节点输出口状态—电平翻转
        /// </summary>
        public virtual MotionControllerResult CANWriteIOOutReverse(int nodeid, int io)
        {
            bool status = false;
            MotionControllerResult res = MotionControllerResult.NoSupport;

            // Same read-then-write toggle as WriteIOOutReverse, for one CAN node output; a failed
            // read is returned and nothing is written.
            res = CANReadIOOut(nodeid, io, ref status);
            if (res != MotionControllerResult.Success)
                return res;

            res = CANWriteIOOut(nodeid, io, !status);
            return res;
        }

        /// <summary>
        /// 获取CAN错误码
        /// </summary>
        public virtual MotionControllerResult CANGetErrorCode(ref int errcode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置CAN节点AD模式
        /// </summary>
        public virtual MotionControllerResult CANSetADMode(int nodeid, int channel, ADModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取CAN节点AD模式
        /// </summary>
        public virtual MotionControllerResult CANGetADMode(int nodeid, int channel, ref ADModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 保存CAN节点AD模式
        /// </summary>
        public virtual MotionControllerResult CANSaveADMode(int nodeid)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取CAN节点AD输入
        /// </summary>
        public virtual MotionControllerResult CANGetADInput(int nodeid, int channel, ref double value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取CAN节点DA输出
        /// </summary>
        public virtual MotionControllerResult CANGetDAOutput(int nodeid, int channel, ref double value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置CAN节点DA输出
        /// </summary>
        public virtual MotionControllerResult CANSetDAOutput(int nodeid, int channel, double value)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region 总线

        /// <summary>
        /// 获取总线轴数量
        /// </summary>
        public virtual MotionControllerResult BusGetAxisNum(ref int num)
        {
            // On Success Init adds this to the local axis count and stores it as AxisNumEx.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线IO数量
        /// </summary>
        public virtual MotionControllerResult BusGetIONum(ref int innum, ref int outnum)
        {
            // On Success Init adds both bus IO counts.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线AD和DA数量
        /// </summary>
        public virtual MotionControllerResult BusGetADCNum(ref int innum, ref int outnum)
        {
            // On Success Init adds the bus AD and DA counts.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线轴错误码
        /// </summary>
        public virtual MotionControllerResult BusGetAxisErrorCode(int axis, ref int errorcode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除总线轴错误码
        /// </summary>
        public virtual MotionControllerResult BusClearAxisErrorCode(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线周期耗时
        /// </summary>
        public virtual MotionControllerResult BusGetConsumeTime(ref uint Average_time, ref uint Max_time, ref ulong Cycles)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除总线周期耗时
        /// </summary>
        public virtual MotionControllerResult BusClearConsumeTime()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线预处理耗时
        /// </summary>
        public virtual MotionControllerResult BusGetPrelineTime(int type, ref uint Averagetime, ref uint Maxtime, ref ulong Cycles)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置总线轴输出信号
        /// </summary>
        public virtual MotionControllerResult BusSetAxisIOOut(int axis, bool[] state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线轴输出信号
        /// </summary>
        public virtual MotionControllerResult BusGetAxisIOOut(int axis, bool[] state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线轴输入信号
        /// </summary>
        public virtual MotionControllerResult BusGetAxisIOIn(int axis, bool[] state)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region EtherCAT

        /// <summary>
        /// EtherCAT端口号转换
        /// </summary>
        protected virtual int EtherCATGetPortId(int port)
        {
            // Default mapping adds 2: port 0 becomes 2, port 1 becomes 3; subclasses may override.
            return port + 2;
        }

        /// <summary>
        /// 获取EtherCAT错误码
        /// </summary>
        public virtual MotionControllerResult EtherCATGetErrorCode(int port, ref int errorcode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除EtherCAT错误码
        /// </summary>
        public virtual MotionControllerResult EtherCATClearErrorCode(int port)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 下载ENI文件
        /// </summary>
        public virtual MotionControllerResult EtherCATDownloadENI(string data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 上传ENI文件
        /// </summary>
        public virtual MotionControllerResult EtherCATUploadENI(ref string data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 下载EtherCAT配置
        /// </summary>
        public virtual MotionControllerResult EtherCATDownloadSettings(string data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 上传EtherCAT配置
        /// </summary>
        public virtual MotionControllerResult EtherCATUploadSettings(ref string data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 开始扫描
        /// </summary>
        public virtual MotionControllerResult EtherCATBeginScan()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 结束扫描
        /// </summary>
        public virtual MotionControllerResult EtherCATEndScan()
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入扫描数据
        /// </summary>
        public virtual MotionControllerResult EtherCATWriteScanData(byte[] data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取扫描数据
        /// </summary>
        public virtual MotionControllerResult EtherCATReadScanData(ref byte[] data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取仿真模式
        /// </summary>
        public virtual MotionControllerResult EtherCATGetSimulateMode(ref bool simulate)
        {
            // Init uses this when EtherCAT is enabled to set SystemFeature.SimulateMode, falling
            // back on false on failure.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置仿真模式
        /// </summary>
        public virtual MotionControllerResult EtherCATSetSimulateMode(bool simulate)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置总线周期
        /// </summary>
        public virtual MotionControllerResult EtherCATSetCycleTime(int us)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取总线周期
        /// </summary>
        public virtual MotionControllerResult EtherCATGetCycleTime(ref int us)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取从站对象字典
        /// </summary>
        public virtual MotionControllerResult EtherCATGetSlaveOD(int port, int nodeid, int index, int subindex, int datasize, ref int value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入从站对象字典
        /// </summary>
        public virtual MotionControllerResult EtherCATSetSlaveOD(int port, int nodeid, int index, int subindex, int datasize, int value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除从站报警
        /// </summary>
        public virtual MotionControllerResult EtherCATClearAlarm(int port, int nodeid)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入从站输出口状态
        /// </summary>
        public virtual MotionControllerResult EtherCATWriteIOOut(int nodeid, int io, bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取从站输出口状态
        /// </summary>
        public virtual MotionControllerResult EtherCATReadIOOut(int nodeid, int io, ref bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取从站输入口状态
        /// </summary>
        public virtual MotionControllerResult EtherCATReadIOIn(int nodeid, int io, ref bool status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入从站输出端口状态
        /// </summary>
        public virtual MotionControllerResult EtherCATWriteIOOut(int nodeid, int port, int status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取从站输出端口状态
        /// </summary>
        public virtual MotionControllerResult EtherCATReadIOOut(int nodeid, int port, ref int status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取从站输入端口状态
        /// </summary>
        public virtual MotionControllerResult EtherCATReadIOIn(int nodeid, int port, ref int status)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取所有轴状态机
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisStateMachine(MotionControllerAxisStateMachines[] state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取所有轴类型
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisType(MotionControllerAxisTypes[] type)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴状态机
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisStateMachine(int axis, ref MotionControllerAxisStateMachines state)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴类型
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisType(int axis, ref MotionControllerAxisTypes type)
        {
            // UpdateAxisTypes calls this per axis and keeps Unknown when the type is not written.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴状态字
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisStatusWord(int axis, ref int word)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴设置的控制模式
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisSettingControlMode(int axis, ref int mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴控制字
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisControlWord(int axis, ref int word)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置轴使能
        /// </summary>
        public virtual MotionControllerResult EtherCATSetAxisEnable(int axis, bool enable)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴对应的从站地址
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisNodeAddress(int axis, ref int slaveaddr, ref int subaddr)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取从站总数
        /// </summary>
        public virtual MotionControllerResult EtherCATGetTotalSlaves(int port, ref int totalslaves)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置轴运行模式
        /// </summary>
        public virtual MotionControllerResult EtherCATSetAxisRunMode(int axis, EtherCATAxisRunModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取轴运行模式
        /// </summary>
        public virtual MotionControllerResult EtherCATGetAxisRunMode(int axis, ref EtherCATAxisRunModes mode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入RXPDO
        /// </summary>
        public virtual MotionControllerResult EtherCATWriteRXPDO(int port, int addr, int len, uint value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取RXPDO
        /// </summary>
        public virtual MotionControllerResult EtherCATReadRXPDO(int port, int addr, int len, ref uint value)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取TXPDO
        /// </summary>
        public virtual MotionControllerResult EtherCATReadTXPDO(int port, int addr, int len, ref uint value)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region RTEX

        /// <summary>
        /// RTEX端口号转换
        /// </summary>
        protected virtual int RTEXGetPortId(int port)
        {
            // Default mapping adds 4: port 0 becomes 4, port 1 becomes 5.
            return port + 4;
        }

        /// <summary>
        /// 获取RTEX错误码
        /// </summary>
        public virtual MotionControllerResult RTEXGetErrorCode(int port, ref int errorcode)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 清除RTEX错误码
        /// </summary>
        public virtual MotionControllerResult RTEXClearErrorCode(int port)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 扫描从站
        /// </summary>
        public virtual MotionControllerResult RTEXScan(int port, ref ushort[] info)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取从站信息
        /// </summary>
        public virtual MotionControllerResult RTEXGetSlaveInfo(RTEXSalveInfoTypes type, int axis, ref string info)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 下载RTEX配置
        /// </summary>
        public virtual MotionControllerResult RTEXDownloadSettings(string data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 上传RTEX配置
        /// </summary>
        public virtual MotionControllerResult RTEXUploadSettings(ref string data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入驱动器参数
        /// </summary>
        public virtual MotionControllerResult RTEXWriteParamter(int axis, int index, int subindex, int data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取驱动器参数
        /// </summary>
        public virtual MotionControllerResult RTEXReadParamter(int axis, int index, int subindex, ref int data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 读取驱动器参数属性
        /// </summary>
        public virtual MotionControllerResult RTEXReadParamterAttr(int axis, int index, int subindex, ref uint data)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 写入从站EEPROM
        /// </summary>
        public virtual MotionControllerResult RTEXWriteSlaveEEPROM(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取仿真模式
        /// </summary>
        public virtual MotionControllerResult RTEXGetSimulateMode(ref bool simulate)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置仿真模式
        /// </summary>
        public virtual MotionControllerResult RTEXSetSimulateMode(bool simulate)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 设置通讯周期
        /// </summary>
        public virtual MotionControllerResult RTEXSetCycle(int port, uint time, uint cmdtime)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取通讯周期
        /// </summary>
        public virtual MotionControllerResult RTEXGetCycle(int port, ref uint time, ref uint cmdtime)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 开始日志记录
        /// </summary>
        public virtual MotionControllerResult RTEXStartLog(int port, ushort node)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 停止日志记录
        /// </summary>
        public virtual MotionControllerResult RTEXStopLog(int port)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取日志数据
        /// </summary>
        public virtual MotionControllerResult RTEXGetLog(int port, ushort node, ref RTEXLogDataItem data)
        {
            // Default leaves the caller's item as passed.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 配置自动日志
        /// </summary>
        public virtual MotionControllerResult RTEXConfigAutoLog(bool enable, bool tx, ushort byteindex, ushort mask, ushort condition, ushort counter)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 上传日志数据
        /// </summary>
        public virtual MotionControllerResult RTEXUploadLog(ref RTEXLogDataCollection data)
        {
            // Default leaves the caller's collection as passed.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 获取日志记录状态
        /// </summary>
        public virtual MotionControllerResult RTEXGetLogState(int port, ref bool run)
        {
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// 复位驱动器
        /// </summary>
        public virtual MotionControllerResult RTEXDriverReset(int axis)
        {
            return MotionControllerResult.NoSupport;
        }

        #endregion


        #region 轴功能判断

        /// <summary>
        /// 轴是否为伺服轴
        /// </summary>
        public virtual bool AxisIsServe(int axis)
        {
            // Capability checks default to true for every axis, so callers see each feature as
            // available unless a subclass narrows it.
            return true;
        }

        /// <summary>
        /// 轴是否支持PVT
        /// </summary>
        public virtual bool AxisHasPVT(int axis)
        {
            return true;
        }

        /// <summary>
        /// 轴是否支持比较
        /// </summary>
        public virtual bool AxisHasCMP(int axis)
        {
            return true;
        }

        /// <summary>
        /// 轴是否支持锁存
        /// </summary>
        public virtual bool AxisHasLTC(int axis)
        {
            return true;
        }

        /// <summary>
        /// 轴是否支持原点锁存
        /// </summary>
        public virtual bool AxisHasHomeLatch(int axis)
        {
            return true;
        }

        #endregion


        #region 触发错误事件

        /// <summary>
        /// 触发输出消息事件
        /// </summary>
        protected void OutputErrorMessage(string msg)
        {
            // Routes the message to MotionControllerContext with the error flag set; OutputMessage
            // sends the same with the flag cleared.
            MotionControllerContext.OnMessageOutput(msg, true);
        }
        /// <summary>
        /// 触发输出消息事件
        /// </summary>
        protected void OutputMessage(string msg)
        {
            MotionControllerContext.OnMessageOutput(msg, false);
        }

        #endregion


        #region 错误描述

        /// <summary>
        /// 错误描述集合
        /// </summary>
        protected class ErrorCodeCollection : System.Collections.CollectionBase
        {
            /// <summary>
            /// 添加新错误描述
            /// </summary>
            public void Add(int code, string description, string description_en_us)
            {
                // Appends without checking for an existing code, so duplicates are kept and
                // lookups return the first.
                ErrorCodeItem item = new ErrorCodeItem(code, description, description_en_us);
                InnerList.Add(item);
            }

            /// <summary>
            /// 获取指定的错误描述
            /// </summary>
            public ErrorCodeItem GetItemByCode(int code)
            {
                // Linear scan in insertion order; null when no entry has the code.
                for (int i = 0; i < InnerList.Count; i++)
                {
                    ErrorCodeItem item = InnerList[i] as ErrorCodeItem;
                    if (item.Code == code)
                        return item;
                }

                return null;
            }

            /// <summary>
            /// 获取指定的错误内容
            /// </summary>
            public string GetCodeDescription(int code)
            {
                // Null for an unknown code, so callers must handle null before showing text.
                ErrorCodeItem item = GetItemByCode(code);
                if (item == null)
                    return null;

                // Only English selects the English text, and every other language gets the
                // Chinese text. An entry whose English text was missing in the file returns an
                // empty string, with no fallback to Chinese.
                if (AppGlobal.Instance.Language == AppLanguages.English)
                    return item.Description_En_US;
                else
                    return item.Description;
            }
        }

        /// <summary>
        /// 错误描述项
        /// </summary>
        protected class ErrorCodeItem
        {
            /// <summary>
            /// 错误编码
            /// </summary>
            private int _Code = 0;

            /// <summary>
            /// 错误编码
            /// </summary>
            public int Code
            {
                // Code and both texts are fixed at construction and have no setters.
                get { return _Code; }
            }

            /// <summary>
            /// 错误内容
            /// </summary>
            private string _Description = "";

            /// <summary>
            /// 错误内容
            /// </summary>
            public string Description
            {
                get { return _Description; }
            }

            /// <summary>
            /// 错误内容2
            /// </summary>
            private string _Description_En_US = "";

            /// <summary>
            /// 错误内容
            /// </summary>
            public string Description_En_US
            {
                get { return _Description_En_US; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public ErrorCodeItem(int code, string description, string description_en_us)
            {
                _Code = code;
                _Description = description;
                _Description_En_US = description_en_us;
            }
        }

        /// <summary>
        /// 错误描述集合
        /// </summary>
        private ErrorCodeCollection _ErrorCodes = new ErrorCodeCollection();

        /// <summary>
        /// 总线错误描述集合
        /// </summary>
        private ErrorCodeCollection _BusErrorCodes = new ErrorCodeCollection();

        /// <summary>
        /// 加载错误代码
        /// </summary>
        protected virtual string ErrorCodeFileName
        {
            // Null by default, meaning no table; a subclass returns the resource name. Called from
            // the base constructor.
            get { return null; }
        }

        /// <summary>
        /// 加载错误代码
        /// </summary>
        protected void InitErrorCodes()
        {
            string fname = ErrorCodeFileName;
            // Empty or null names skip loading, leaving the table empty.
            if (string.IsNullOrEmpty(fname))
                return;

            LoadErrorCodeFile(fname, _ErrorCodes);
        }

        /// <summary>
        /// 获取错误代码描述
        /// </summary>
        public virtual string GetErrorCodeDescription(int code)
        {
            // Looks up the general table; null when the code is unknown or no table was loaded.
            return _ErrorCodes.GetCodeDescription(code);
        }

        /// <summary>
        /// 加载错误代码描述
        /// </summary>
        protected void LoadErrorCodeFile(string name, ErrorCodeCollection errorcodes)
        {
            //获取内存流
            Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(string.Format("Evmenex.DMCMotion.Motions.res.{0}", name));

            //读取内容
            StreamReader sr = new StreamReader(stream);
            // The file is read as an embedded resource named Evmenex.DMCMotion.Motions.res
            // followed by a dot and the given name. The name must match a resource in this
            // assembly exactly, including case and extension. The whole text is read at once and
            // the stream closed before parsing.
            string str = sr.ReadToEnd();
            // If no resource has that name, GetManifestResourceStream returns null and the
            // StreamReader constructor above throws ArgumentNullException before this point.
            sr.Close();
            stream.Close();

            // The target is cleared before the empty check, so an empty resource leaves an empty
            // table and a reload replaces all earlier entries.
            errorcodes.Clear();
            if (string.IsNullOrEmpty(str))
                return;


            //创建XML文档
            XmlDocument  doc = new XmlDocument();
            // With no resolver, DTDs and external entities referenced by the text are not fetched.
            doc.XmlResolver = null;
            // Malformed XML throws XmlException here, after the table was already cleared.
            doc.LoadXml(str);

            //获取信息节点集合
            XmlNodeList nodes = doc.SelectNodes("/errorcodes/errorcode");
            // Only errorcode children of a root errorcodes element are read; other nodes are
            // ignored.
            for (int i = 0; i < nodes.Count; i++)
            {
                int code = 0;
                string zh_cn = "";
                string en_us = "";

                XmlNode node = nodes[i];

                //获取错误编码
                XmlAttribute att = node.Attributes["code"];
                // Entries without a code attribute are skipped by the continue below.
                if (att != null)
                {
                    string val = att.Value;
                    val = val.Trim();
                    // Hexadecimal when prefixed 0x in either case, decimal otherwise.
                    // Convert.ToInt32 in base 16 accepts the 0x prefix itself, so the attribute
                    // text parses as is: "0x1F" gives 31 and "31" gives 31. Non-numeric text
                    // throws FormatException.
                    if (val.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
                    {
                        val = val.Substring(2, val.Length - 2);
                        code = Convert.ToInt32(att.Value, 16);
                    }
                    else
                    {
                        code = Convert.ToInt32(att.Value);
                    }
                }
                else
                    continue;

                //中文描述
                XmlNode sub = node.SelectSingleNode("./zh_cn");
                // A missing zh_cn or en_us child leaves that text as an empty string, not null.
                if (sub != null)
                    zh_cn = sub.InnerText;

                //英文描述
                sub = node.SelectSingleNode("./en_us");
                if (sub != null)
                    en_us = sub.InnerText;

                //添加错误描述
                errorcodes.Add(code, zh_cn, en_us);
            }
        }

        /// <summary>
        /// 加载总线错误代码
        /// </summary>
        protected virtual string BusErrorCodeFileName
        {
            // Null by default; the bus table is loaded only when a subclass names a resource.
            get { return null; }
        }

        /// <summary>
        /// 加载总线错误代码
        /// </summary>
        protected void BusInitErrorCodes()
        {
            string fname = BusErrorCodeFileName;
            if (string.IsNullOrEmpty(fname))
                return;

            LoadErrorCodeFile(fname, _BusErrorCodes);
        }

        /// <summary>
        /// 获取总线错误代码描述
        /// </summary>
        public virtual string BusGetErrorCodeDescription(int code)
        {
            // Looks up the bus table; null when the code is unknown or none was loaded.
            return _BusErrorCodes.GetCodeDescription(code);
        }

        #endregion


        #region 编号转换

        /// <summary>
        /// 整数转为数组
        /// <param name="value">整数</param>
        /// <param name="data">数组，数组长度必须 <=32</param>
        /// <returns>转换结果</returns>
        /// </summary> 
        protected void IntToBoolArray(int value, bool[] data)
        {
            // Splits the low bits of value into the array, bit 0 first. Example: value 5 with a
            // 4-element array gives [true, false, true, false]. Bits beyond the array length are
            // dropped; for a negative value the arithmetic shift keeps feeding ones.
            int count = data.Length;
            for (int i = 0; i < count; i++)
            {
                //从低位取最底位
                if ((value & 0x1) == 1)
                    data[i] = true;
                else
                    data[i] = false;

                //右移一位
                value >>= 1;
            }
        }

        /// <summary>
        /// 无符合整数转为数组
        /// </summary>
        /// <param name="value">无符合整数</param>
        /// <param name="data">数组，数组长度必须 <=32</param>
        /// <returns>转换结果</returns>
        protected void UIntToBoolArray(uint value, bool[] data)
        {
            // Reinterprets the bits as int, so 0xFFFFFFFF behaves as -1 and sets every element.
            IntToBoolArray((int)value, data);
        }

        /// <summary>
        /// 数组转为整数
        /// <param name="value">数组，数组长度必须 <=32</param>
        /// <param name="data">整数</param>
        /// <returns>转换结果</returns>
        /// </summary>
        protected void BoolArrayToInt(bool[] value, ref int data)
        {
            // Starts from the caller's value shifted right by the array length, so bits above the
            // array are kept and the low bits replaced. Example: data 240 (binary 11110000) with
            // array [true, false]: 240>>2 is 60, the loop gives 120 then 241, so only bits 0 and 1
            // change.
            int result = (data >> value.Length);
            for (int i = value.Length - 1; i >= 0; i--)
            {
                result <<= 1;
                result += value[i] ? 1 : 0;
            }
            data = result;
        }

        /// <summary>
        /// 数组转为无符合整数
        /// <param name="value">数组，数组长度必须 <=32</param>
        /// <param name="data">无符合整数</param>
        /// <returns>转换结果</returns>
        /// </summary>
        protected void BoolArrayToUInt(bool[] value, ref uint data)
        {
            // Starts from 0, so no earlier bits survive; the result is reinterpreted as uint.
            int result = 0;
            BoolArrayToInt(value, ref result);
            data = (uint)result;
        }

        /// <summary>
        /// 读取轴编号转换
        /// <param name="data">轴号</param>
        /// </summary> 
        protected virtual int ToAxisIndex(int data)
        {
            // Identity by default: internal and displayed axis numbers match unless a subclass
            // overrides.
            return data;
        }

        /// <summary>
        /// 保存轴编号转换
        /// <param name="data">轴号</param>
        /// </summary> 
        protected virtual int FromAxisIndex(int data)
        {
            // Inverse of ToAxisIndex, also identity by default.
            return data;
        }

        /// <summary>
        /// 读取IO编号转换
        /// <param name="data">IO号</param>
        /// </summary>
        protected virtual int ToIOIndex(int data)
        {
            // Displayed IO numbers are one higher than internal ones: internal 0 shows as 1.
            return data + 1;
        }

        /// <summary>
        /// 保存IO编号转换
        /// <param name="data">IO号</param>
        /// </summary>
        protected virtual int FromIOIndex(int data)
        {
            // Inverse of ToIOIndex: displayed 1 becomes internal 0.
            return data - 1;
        }

        /// <summary>
        /// 读取AD号转换
        /// <param name="data">AD号</param>
        /// </summary>
        protected virtual int ToADIndex(int data)
        {
            // AD, DA and PWM numbers are identity by default, unlike IO.
            return data;
        }

        /// <summary>
        /// 保存AD号转换
        /// <param name="data">AD号</param>
        /// </summary>
        protected virtual int FromADIndex(int data)
        {
            return data;
        }

        /// <summary>
        /// 读取DA编号转换
        /// <param name="data">DA号</param>
        /// </summary> 
        protected virtual int ToDAIndex(int data)
        {
            return data;
        }

        /// <summary>
        /// 保存DA编号转换
        /// <param name="data">DA号</param>
        /// </summary> 
        protected virtual int FromDAIndex(int data)
        {
            return data;
        }

        /// <summary>
        /// 读取PWM编号转换
        /// <param name="data">PWM号</param>
        /// </summary>
        protected virtual int ToPWMIndex(int data)
        {
            return data;
        }

        /// <summary>
        /// 保存PWM编号转换
        /// <param name="data">PWM号</param>
        /// </summary>
        protected virtual int FromPWMIndex(int data)
        {
            return data;
        }





        /// <summary>
        /// 转换为轴字符串
        /// </summary>
        /// <param name="data">轴号</param>
        /// <returns>转换结果</returns>
        public string AxisToString(int data)
        {
            // Uses the overridable conversion, so subclass numbering shows here too.
            return ToAxisIndex(data).ToString();
        }

        /// <summary>
        /// 转换为IO字符串
        /// </summary>
        /// <param name="data">IO号</param>
        /// <returns>转换结果</returns>
        public string IOToString(int data)
        {
            // With the default conversion IO 0 gives "1".
            return ToIOIndex(data).ToString();
        }

        /// <summary>
        /// 转换为AD字符串
        /// </summary>
        /// <param name="data">AD号</param>
        /// <returns>转换结果</returns>
        public string ADToString(int data)
        {
            return ToADIndex(data).ToString();
        }

        /// <summary>
        /// 转换为DA字符串
        /// </summary>
        /// <param name="data">DA号</param>
        /// <returns>转换结果</returns>
        public string DAToString(int data)
        {
            return ToDAIndex(data).ToString();
        }

        /// <summary>
        /// 转换为PWM字符串
        /// </summary>
        /// <param name="data">PWM号</param>
        /// <returns>转换结果</returns>
        public string PWMToString(int data)
        {
            return ToPWMIndex(data).ToString();
        }



        /// <summary>
        /// 回零方式转换成整数
        /// </summary>
        public virtual int HomeModeToInt(HomeModes mode)
        {
            // Values not listed, None and ELEZ among them, give 0, the same code as Once, so they
            // do not round-trip; codes 11 to 19 are unused.
            int n = 0;

            switch (mode)
            {
                case HomeModes.Once:
                    n = 0;
                    break;
                case HomeModes.OnceBack:
                    n = 1;
                    break;
                case HomeModes.Twice:
                    n = 2;
                    break;
                case HomeModes.OnceEZ:
                    n = 3;
                    break;
                case HomeModes.EZ:
                    n = 4;
                    break;
                case HomeModes.OnceBackEZ:
                    n = 5;
                    break;
                case HomeModes.HomeLatch:
                    n = 6;
                    break;
                case HomeModes.HomeEZLatch:
                    n = 7;
                    break;
                case HomeModes.EZLatch:
                    n = 8;
                    break;
                case HomeModes.HomeBackEZLatch:
                    n = 9;
                    break;
                case HomeModes.TwiceHomeLatch:
                    n = 10;
                    break;
                case HomeModes.ELOnce:
                    n = 20;
                    break;
                case HomeModes.ELBack:
                    n = 21;
                    break;
                case HomeModes.ELTwice:
                    n = 22;
                    break;
                case HomeModes.ELBackEZ:
                    n = 23;
                    break;
            }

            return n;
        }

        /// <summary>
        /// 整数转换成回零方式
        /// </summary>
        public virtual HomeModes HomeModeFromInt(int n)
        {
            // Unknown codes, including 11 to 19, give Once.
            HomeModes mode = HomeModes.Once;

            switch (n)
            {
                case 0:
                    mode = HomeModes.Once;
                    break;
                case 1:
                    mode = HomeModes.OnceBack;
                    break;
                case 2:
                    mode = HomeModes.Twice;
                    break;
                case 3:
                    mode = HomeModes.OnceEZ;
                    break;
                case 4:
                    mode = HomeModes.EZ;
                    break;
                case 5:
                    mode = HomeModes.OnceBackEZ;
                    break;
                case 6:
                    mode = HomeModes.HomeLatch;
                    break;
                case 7:
                    mode = HomeModes.HomeEZLatch;
                    break;
                case 8:
                    mode = HomeModes.EZLatch;
                    break;
                case 9:
                    mode = HomeModes.HomeBackEZLatch;
                    break;
                case 10:
                    mode = HomeModes.TwiceHomeLatch;
                    break;
                case 20:
                    mode = HomeModes.ELOnce;
                    break;
                case 21:
                    mode = HomeModes.ELBack;
                    break;
                case 22:
                    mode = HomeModes.ELTwice;
                    break;
                case 23:
                    mode = HomeModes.ELBackEZ;
                    break;
            }

            return mode;
        }

        /// <summary>
        /// 2个速度状态转换成2进制输出
        /// </summary>
        public virtual int HomeSpeedModeToInt(HomeSpeedModes mode)
        {
            // None and any other value give 0, the code for LowSpeed.
            switch (mode)
            {
                case HomeSpeedModes.LowSpeed:
                    return 0;
                case HomeSpeedModes.HighSpeed:
                    return 1;
                default:
                    return 0;
            }
        }
        /// <summary>
        /// 整数转换成回零速度模式
        /// </summary>
        public virtual HomeSpeedModes HomeSpeedModeFromInt(int n)
        {
            switch (n)
            {
                case 0:
                    return HomeSpeedModes.LowSpeed;
                case 1:
                    return HomeSpeedModes.HighSpeed;
                default:
                    return HomeSpeedModes.LowSpeed;
            }
        }

        /// <summary>
        /// 6个工作状态转换成2进制输出
        /// </summary>
        public virtual int PulseModeToInt(PulseModes mode)
        {
            // Codes 0 to 5 follow the case order; anything else gives 0.
            switch (mode)
            {
                case PulseModes.PulseHighDirHigh:
                    return 0;
                case PulseModes.PulseLowDirHigh:
                    return 1;
                case PulseModes.PulseHighDirLow:
                    return 2;
                case PulseModes.PulseLowDirLow:
                    return 3;
                case PulseModes.DoublePulseHigh:
                    return 4;
                case PulseModes.DoublePulseLow:
                    return 5;
                default:
                    return 0;
            }
        }
        /// <summary>
        /// 6个工作状态转换成2进制输出
        /// </summary>
        public virtual PulseModes PulseModeFromInt(int n)
        {
            // Unknown codes give PulseHighDirHigh, the same as code 0.
            switch (n)
            {
                case 0:
                    return PulseModes.PulseHighDirHigh;
                case 1:
                    return PulseModes.PulseLowDirHigh;
                case 2:
                    return PulseModes.PulseHighDirLow;
                case 3:
                    return PulseModes.PulseLowDirLow;
                case 4:
                    return PulseModes.DoublePulseHigh;
                case 5:
                    return PulseModes.DoublePulseLow;
                default:
                    return PulseModes.PulseHighDirHigh;
            }
        }

        /// <summary>
        /// 编码方式转换成整数
        /// </summary>
        public virtual int EncodeModeToInt(EncodeModes mode)
        {
            // EncodeModes.None and other values map to 0 like PulseDir.
            switch (mode)
            {
                case EncodeModes.PulseDir:
                    return 0;
                case EncodeModes.ABx1:
                    return 1;
                case EncodeModes.ABx2:
                    return 2;
                case EncodeModes.ABx4:
                    return 3;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// 整数转换成编码方式
        /// </summary>
        public virtual EncodeModes EncodeModeFromInt(int n)
        {
            switch (n)
            {
                case 0:
                    return EncodeModes.PulseDir;
                case 1:
                    return EncodeModes.ABx1;
                case 2:
                    return EncodeModes.ABx2;
                case 3:
                    return EncodeModes.ABx4;
                default:
                    return EncodeModes.PulseDir;
            }
        }

        /// <summary>
        /// 手轮模式转换成整数
        /// </summary>
        public virtual int HandwheelModeToInt(HandwheelModes mode)
        {
            // Only AB and PulseDir have codes; DoublePulse and others give 0 like AB.
            switch (mode)
            {
                case HandwheelModes.AB:
                    return 0;
                case HandwheelModes.PulseDir:
                    return 1;
                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// 整数转换成手轮模式
        /// </summary>
        public virtual HandwheelModes HandwheelModeFromInt(int n)
        {
            // Unknown codes give AB.
            switch (n)
            {
                case 0:
                    return HandwheelModes.AB;
                case 1:
                    return HandwheelModes.PulseDir;
                default:
                    return HandwheelModes.AB;
            }
        }

        /// <summary>
        /// 比较动作
        /// </summary>
        public virtual int CompareActionToInt(CompareActions action)
        {
            // None gives 0 and CompareActionFromInt(0) gives None, so it round-trips; codes 9 to
            // 10 and 14 to 20 are unused.
            int n = 0;
            switch (action)
            {
                case CompareActions.ActionIOOn:
                    n = 1;
                    break;
                case CompareActions.ActionIOOff:
                    n = 2;
                    break;
                case CompareActions.ActionIOToggle:
                    n = 3;
                    break;
                case CompareActions.ActionIOPulse100us:
                    n = 4;
                    break;
                case CompareActions.ActionIOPulse500us:
                    n = 5;
                    break;
                case CompareActions.ActionIOPulse1ms:
                    n = 6;
                    break;
                case CompareActions.ActionIOPulse10ms:
                    n = 7;
                    break;
                case CompareActions.ActionIOPulse100ms:
                    n = 8;
                    break;
                case CompareActions.ActionAxisSpeed:
                    n = 11;
                    break;
                case CompareActions.ActionAxisRun:
                    n = 12;
                    break;
                case CompareActions.ActionAxisStop:
                    n = 13;
                    break;
                case CompareActions.ActionPwm1:
                    n = 21;
                    break;
            }

            return n;
        }

        /// <summary>
        /// 比较动作
        /// </summary>
        public virtual CompareActions CompareActionFromInt(int n)
        {
            // Unknown codes give None.
            CompareActions action = CompareActions.None;
            switch (n)
            {
                case 1:
                    action = CompareActions.ActionIOOn;
                    break;
                case 2:
                    action = CompareActions.ActionIOOff;
                    break;
                case 3:
                    action = CompareActions.ActionIOToggle;
                    break;
                case 4:
                    action = CompareActions.ActionIOPulse100us;
                    break;
                case 5:
                    action = CompareActions.ActionIOPulse500us;
                    break;
                case 6:
                    action = CompareActions.ActionIOPulse1ms;
                    break;
                case 7:
                    action = CompareActions.ActionIOPulse10ms;
                    break;
                case 8:
                    action = CompareActions.ActionIOPulse100ms;
                    break;
                case 11:
                    action = CompareActions.ActionAxisSpeed;
                    break;
                case 12:
                    action = CompareActions.ActionAxisRun;
                    break;
                case 13:
                    action = CompareActions.ActionAxisStop;
                    break;
                case 21:
                    action = CompareActions.ActionPwm1;
                    break;
            }

            return action;
        }

        /// <summary>
        /// 2个位置源状态转换成2进制输出
        /// </summary>
        public virtual int PositionSourceToInt(PositionSources source)
        {
            // None maps to 0 like Cmd.
            switch (source)
            {
                case PositionSources.Cmd:
                    return 0;
                case PositionSources.Encoder:
                    return 1;
                default:
                    return 0;
            }
        }
        /// <summary>
        /// 2个位置源状态转换成2进制输出
        /// </summary>
        public virtual PositionSources PositionSourceFromInt(int n)
        {
            switch (n)
            {
                case 0:
                    return PositionSources.Cmd;
                case 1:
                    return PositionSources.Encoder;
                default:
                    return PositionSources.Cmd;
            }
        }

        /// <summary>
        /// 4个限位功能允许状态转换成2进制输出
        /// </summary>
        public virtual int ELEnableTypeToInt(MotionControllerELEnableTypes type)
        {
            // The enable, logic and stop codes below each run 0 to 3 in case order, and unlisted
            // values give 0.
            switch (type)
            {
                case MotionControllerELEnableTypes.ELPDisabled_ELNDisalbed:
                    return 0;
                case MotionControllerELEnableTypes.ELPEnabled_ELNEnabled:
                    return 1;
                case MotionControllerELEnableTypes.ELPDisabled_ELNEnabled:
                    return 2;
                case MotionControllerELEnableTypes.ELPEnalbled_ELNDisabled:
                    return 3;
                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// 4个限位功能允许状态转换成2进制输出
        /// </summary>
        public virtual MotionControllerELEnableTypes ELEnableTypeFromInt(int n)
        {
            switch (n)
            {
                case 0:
                    return MotionControllerELEnableTypes.ELPDisabled_ELNDisalbed;
                case 1:
                    return MotionControllerELEnableTypes.ELPEnabled_ELNEnabled;
                case 2:
                    return MotionControllerELEnableTypes.ELPDisabled_ELNEnabled;
                case 3:
                    return MotionControllerELEnableTypes.ELPEnalbled_ELNDisabled;
                default:
                    return MotionControllerELEnableTypes.ELPDisabled_ELNDisalbed;
            }
        }

        /// <summary>
        /// 4个限位功能逻辑转换成2进制输出
        /// </summary>
        public virtual int ELLogicTypeToInt(MotionControllerELLogicTypes type)
        {
            switch (type)
            {
                case MotionControllerELLogicTypes.ELPLow_ELNLow:
                    return 0;
                case MotionControllerELLogicTypes.ELPHigh_ELNHigh:
                    return 1;
                case MotionControllerELLogicTypes.ELPLow_ELNHigh:
                    return 2;
                case MotionControllerELLogicTypes.ELPHigh_ELNLow:
                    return 3;
                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// 4个限位功能逻辑转换成2进制输出
        /// </summary>
        public virtual MotionControllerELLogicTypes ELLogicTypeFromInt(int n)
        {
            switch (n)
            {
                case 0:
                    return MotionControllerELLogicTypes.ELPLow_ELNLow;
                case 1:
                    return MotionControllerELLogicTypes.ELPHigh_ELNHigh;
                case 2:
                    return MotionControllerELLogicTypes.ELPLow_ELNHigh;
                case 3:
                    return MotionControllerELLogicTypes.ELPHigh_ELNLow;
                default:
                    return MotionControllerELLogicTypes.ELPLow_ELNLow;
            }
        }

        /// <summary>
        /// 4个限位功能转换成2进制输出
        /// </summary>
        public virtual int ELStopTypeToInt(MotionControllerELStopTypes type)
        {
            switch (type)
            {
                case MotionControllerELStopTypes.ELPImmed_ELNImmed:
                    return 0;
                case MotionControllerELStopTypes.ELPSlow_ELNSlow:
                    return 1;
                case MotionControllerELStopTypes.ELPImmed_ELNSlow:
                    return 2;
                case MotionControllerELStopTypes.ELPSlow_ELNImmed:
                    return 3;
                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// 4个限位功能转换成2进制输出
        /// </summary>
        public virtual MotionControllerELStopTypes ELStopTypeFromInt(int n)
        {
            switch (n)
            {
                case 0:
                    return MotionControllerELStopTypes.ELPImmed_ELNImmed;
                case 1:
                    return MotionControllerELStopTypes.ELPSlow_ELNSlow;
                case 2:
                    return MotionControllerELStopTypes.ELPImmed_ELNSlow;
                case 3:
                    return MotionControllerELStopTypes.ELPSlow_ELNImmed;
                default:
                    return MotionControllerELStopTypes.ELPImmed_ELNImmed;
            }
        }

        /// <summary>
        /// 锁存方式
        /// </summary>
        public virtual int LatchModeToInt(LatchModes mode)
        {
            // Pulse and unlisted modes give 0, the code for Single.
            switch (mode)
            {
                case LatchModes.Single:
                    return 0;
                case LatchModes.Together:
                    return 1;
                case LatchModes.Continuous:
                    return 2;
                case LatchModes.DelayStop:
                    return 3;
                case LatchModes.Pulse:
                    break;
                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// 锁存方式
        /// </summary>
        public virtual LatchModes LatchModeFromInt(int n)
        {
            // Unknown codes give Single.
            LatchModes mode = LatchModes.Single;
            switch (n)
            {
                case 0:
                    mode = LatchModes.Single;
                    break;
                case 1:
                    mode = LatchModes.Together;
                    break;
                case 2:
                    mode = LatchModes.Continuous;
                    break;
                case 3:
                    mode = LatchModes.DelayStop;
                    break;
            }

            return mode;
        }

        /// <summary>
        /// PWM跟随模式
        /// </summary>
        public virtual int PWMFollowModeToInt(PWMFollowModes mode)
        {
            // Codes 0 to 4 in case order; other values give 0, NoFollow.
            switch (mode)
            {
                case PWMFollowModes.NoFollow:
                    return 0;
                case PWMFollowModes.NoFollowLow:
                    return 1;
                case PWMFollowModes.NoFollowHigh:
                    return 2;
                case PWMFollowModes.FollowDuty:
                    return 3;
                case PWMFollowModes.FollowFre:
                    return 4;
                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// PWM跟随模式
        /// </summary>
        public virtual PWMFollowModes PWMFollowModeFromInt(int n)
        {
            switch (n)
            {
                case 0:
                    return PWMFollowModes.NoFollow;
                case 1:
                    return PWMFollowModes.NoFollowLow;
                case 2:
                    return PWMFollowModes.NoFollowHigh;
                case 3:
                    return PWMFollowModes.FollowDuty;
                case 4:
                    return PWMFollowModes.FollowFre;
                default:
                    return PWMFollowModes.NoFollow;
            }
        }



        /// <summary>
        /// 转换 AxisRunModes 字符串
        /// </summary>
        public static string RunModeToString(AxisRunModes mode)
        {
            // Each text comes from AppGlobal by resource key, with the Chinese text passed
            // alongside; a mode not listed gives an empty string.
            switch (mode)
            {
                case AxisRunModes.Idle:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_1", "空闲");
                case AxisRunModes.PMove:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_2", "定位");
                case AxisRunModes.VMove:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_3", "定速");
                case AxisRunModes.HMove:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_4", "回零");
                case AxisRunModes.Handwheel:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_5", "手轮");
                case AxisRunModes.Ptt_Pts:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_6", "PTT/PTS");
                case AxisRunModes.Pvt_Pvts:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_7", "PVT/PVTS");
                case AxisRunModes.Gear:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_8", "跟随");
                case AxisRunModes.Cam:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_9", "凸轮");
                case AxisRunModes.Line:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_10", "插补");
                case AxisRunModes.Continue:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_11", "连续插补");
                case AxisRunModes.Stoping:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_12", "停止");
                case AxisRunModes.Limit:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_13", "限位");
                case AxisRunModes.PP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_14", "PP");
                case AxisRunModes.Gantry:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_15", "龙门");
            }

            return "";
        }

        /// <summary>
        /// 转换 HomeModes 字符串
        /// </summary>
        public static string HomeModeToString(HomeModes mode)
        {
            string str = "";

            switch (mode)
            {
                case HomeModes.None:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_56", "无");
                    break;
                case HomeModes.Once:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_57", "一次回零");
                    break;
                case HomeModes.Twice:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_58", "两次回零");
                    break;
                case HomeModes.OnceBack:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_59", "一次回零+反找");
                    break;
                case HomeModes.OnceEZ:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_60", "一次回零+EZ");
                    break;
                case HomeModes.EZ:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_61", "EZ回零");
                    break;
                case HomeModes.OnceBackEZ:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_62", "一次回零+反找EZ");
                    break;
                case HomeModes.HomeLatch:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_94", "原点锁存");
                    break;
                case HomeModes.HomeEZLatch:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_95", "原点+EZ锁存");
                    break;
                case HomeModes.EZLatch:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_96", "EZ锁存");
                    break;
                case HomeModes.HomeBackEZLatch:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_97", "原点+反向EZ锁存");
                    break;
                case HomeModes.TwiceHomeLatch:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_100", "两次回零锁存");
                    break;
                case HomeModes.ELOnce:
                    // The limit-switch modes use fixed Chinese text instead of an AppGlobal key,
                    // so they read the same in every language.
                    str = "限位一次回零";
                    break;
                case HomeModes.ELBack:
                    str = "限位回零反找";
                    break;
                case HomeModes.ELTwice:
                    str = "限位两次回零";
                    break;
                case HomeModes.ELEZ:
                    str = "限位+EZ回零";
                    break;
                case HomeModes.ELBackEZ:
                    str = "限位+EZ反找";
                    break;
                default:
                    // Unlisted modes get the text under key _63.
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_63", "未知");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 HomeSpeedModes 字符串
        /// </summary>
        public static string HomeSpeedModeToString(HomeSpeedModes mode)
        {
            string str = "";
            switch (mode)
            {
                // None shares key _56 with HomeModes.None and PositionSources.None.
                case HomeSpeedModes.None:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_56", "无");
                    break;
                case HomeSpeedModes.LowSpeed:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_65", "低速");
                    break;
                case HomeSpeedModes.HighSpeed:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_66", "高速");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 PulseModes 字符串 
        /// </summary>
        public static string PulseModeToString(PulseModes mode)
        {
            string str = "";
            switch (mode)
            {
                case PulseModes.PulseHighDirHigh:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_79", "脉冲高+方向高");
                    break;
                case PulseModes.PulseLowDirHigh:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_80", "脉冲低+方向高");
                    break;
                case PulseModes.PulseHighDirLow:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_81", "脉冲高+方向低");
                    break;
                case PulseModes.PulseLowDirLow:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_82", "脉冲低+方向低");
                    break;
                case PulseModes.DoublePulseHigh:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_83", "双脉冲高");
                    break;
                case PulseModes.DoublePulseLow:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_84", "双脉冲低");
                    break;
                default:
                    // The default text shares key _85 with EncodeModeToString and
                    // HandwheelModeToString.
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_85", "未知");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 EncodeModes 字符串
        /// </summary>
        public static string EncodeModeToString(EncodeModes mode)
        {
            string str = "";
            switch (mode)
            {
                case EncodeModes.None:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_86", "无");
                    break;
                case EncodeModes.PulseDir:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_87", "非A/B相");
                    break;
                case EncodeModes.ABx1:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_88", "A/B相1倍频");
                    break;
                case EncodeModes.ABx2:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_89", "A/B相2倍频");
                    break;
                case EncodeModes.ABx4:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_90", "A/B相4倍频");
                    break;
                default:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_85", "未知");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 HandwheelModes 字符串
        /// </summary>
        public static string HandwheelModeToString(HandwheelModes mode)
        {
            string str = "";
            switch (mode)
            {
                case HandwheelModes.AB:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_91", "A/B相");
                    break;
                case HandwheelModes.DoublePulse:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_92", "双脉冲");
                    break;
                case HandwheelModes.PulseDir:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_93", "脉冲+方向");
                    break;
                default:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_85", "未知");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 CompareActions 字符串
        /// </summary>
        public static string CompareActionToString(CompareActions action)
        {
            string str = "";
            // An action not listed gives an empty string rather than an unknown text.
            switch (action)
            {
                case CompareActions.ActionIOOn:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_67", "IO输出高");
                    break;
                case CompareActions.ActionIOOff:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_68", "IO输出低");
                    break;
                case CompareActions.ActionIOToggle:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_69", "IO输出反向");
                    break;
                case CompareActions.ActionIOPulse100us:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_70", "IO输出100us脉冲");
                    break;
                case CompareActions.ActionIOPulse500us:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_71", "IO输出500us脉冲");
                    break;
                case CompareActions.ActionIOPulse1ms:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_72", "IO输出1ms脉冲");
                    break;
                case CompareActions.ActionIOPulse10ms:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_73", "IO输出10ms脉冲");
                    break;
                case CompareActions.ActionIOPulse100ms:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_74", "IO输出100ms脉冲");
                    break;
                case CompareActions.ActionAxisSpeed:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_75", "当前轴变速");
                    break;
                case CompareActions.ActionAxisRun:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_76", "启动轴");
                    break;
                case CompareActions.ActionAxisStop:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_77", "停止轴");
                    break;
                case CompareActions.ActionPwm1:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_78", "PWM1输出");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 CompareHModes 字符串
        /// </summary>
        public static string CompareHModeToString(CompareHModes mode)
        {
            // Returns from each case, with key _306 for anything else.
            switch (mode)
            {
                case CompareHModes.Disabled:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_300", "禁止");
                case CompareHModes.Equal:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_301", "等于");
                case CompareHModes.Less:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_302", "小于");
                case CompareHModes.Greater:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_303", "大于");
                case CompareHModes.Queue:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_304", "队列");
                case CompareHModes.Linear:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_305", "线性");
                default:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_306", "未知");
            }
        }

        /// <summary>
        /// 转换 PositionSources 字符串
        /// </summary>
        public static string PositionSourceToString(PositionSources source)
        {
            string str = "";
            switch (source)
            {
                case PositionSources.None:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_56", "无");
                    break;
                case PositionSources.Cmd:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_98", "指令位置");
                    break;
                case PositionSources.Encoder:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_99", "反馈位置");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 MotionControllerELEnableTypes 字符串
        /// </summary>
        public static string ELEnableToString(MotionControllerELEnableTypes t)
        {
            // The three limit-switch texts give the literal "--" for unlisted values.
            switch (t)
            {
                case MotionControllerELEnableTypes.ELPDisabled_ELNDisalbed:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_201", "正负限位禁止");
                case MotionControllerELEnableTypes.ELPEnabled_ELNEnabled:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_202", "正负限位允许");
                case MotionControllerELEnableTypes.ELPDisabled_ELNEnabled:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_203", "正禁止、负允许");
                case MotionControllerELEnableTypes.ELPEnalbled_ELNDisabled:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_204", "正允许、负禁止");
            }
            return "--";
        }

        /// <summary>
        /// 转换 MotionControllerELLogicTypes 字符串
        /// </summary>
        public static string ELLogicToString(MotionControllerELLogicTypes t)
        {
            switch (t)
            {
                case MotionControllerELLogicTypes.ELPLow_ELNLow:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_205", "正负限位低电平");
                case MotionControllerELLogicTypes.ELPHigh_ELNHigh:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_206", "正负限位高电平");
                case MotionControllerELLogicTypes.ELPLow_ELNHigh:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_207", "正低、负高");
                case MotionControllerELLogicTypes.ELPHigh_ELNLow:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_208", "正高、负低");
            }
            return "--";
        }

        /// <summary>
        /// 转换 MotionControllerELStopTypes 字符串
        /// </summary>
        public static string ELStopToString(MotionControllerELStopTypes t)
        {
            switch (t)
            {
                case MotionControllerELStopTypes.ELPImmed_ELNImmed:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_209", "正负限位立即停止");
                case MotionControllerELStopTypes.ELPSlow_ELNSlow:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_210", "正负限位减速停止");
                case MotionControllerELStopTypes.ELPImmed_ELNSlow:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_211", "正立即、负减速");
                case MotionControllerELStopTypes.ELPSlow_ELNImmed:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_212", "正减速、负立即");
            }
            return "--";
        }

        /// <summary>
        /// 转换 LatchModes 字符串
        /// </summary>
        public static string LatchModeToString(LatchModes mode)
        {
            string str = "";
            switch (mode)
            {
                case LatchModes.None:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_310", "无");
                    break;
                case LatchModes.Single:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_311", "单次锁存");
                    break;
                case LatchModes.Together:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_312", "同时锁存");
                    break;
                case LatchModes.Continuous:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_313", "连续锁存");
                    break;
                case LatchModes.DelayStop:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_314", "延时急停");
                    break;
                default:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_315", "未知");
                    break;
            }

            return str;
        }

        /// <summary>
        /// 转换 LinerTypes 字符串
        /// </summary>
        public static string LinerTypeToString(LinerTypes type)
        {
            // Each listed type returns at once; anything else reaches the unknown text at the end.
            switch (type)
            {
                case LinerTypes.None:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_320", "无");
                case LinerTypes.Line:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_321", "直线插补");
                case LinerTypes.ArcCenter:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_322", "圆心终点圆弧/螺旋线");
                case LinerTypes.ArcRadius:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_323", "半径终点圆弧/螺旋线");
                case LinerTypes.Arc3Points:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_324", "三点圆弧/螺旋线");
                case LinerTypes.Move:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_325", "定位");
                default:
                    break;

            }

            return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_326", "未知");
        }

        /// <summary>
        /// 转换 LinerActions 字符串
        /// </summary>
        public static string LinerActionToString(LinerActions action)
        {
            // Unlisted actions fall through to the unknown text under key _342.
            switch (action)
            {
                case LinerActions.Delay:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_330", "延时");
                case LinerActions.WaitInput:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_331", "等待输入");
                case LinerActions.StartDelayOutput:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_332", "起始延时IO输出");
                case LinerActions.EndAheadOutput:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_333", "结束提前IO输出");
                case LinerActions.EndDelayOutput:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_334", "结束延时IO输出");
                case LinerActions.Output:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_335", "IO输出");
                case LinerActions.ClearIOAction:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_336", "清除IO动作");
                case LinerActions.StartDelayPWM:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_337", "起始滞后PWM输出");
                case LinerActions.EndAheadPWM:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_338", "结束提前PWM输出");
                case LinerActions.PWM:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_339", "PWM输出");
                case LinerActions.DA:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_340", "DA输出");
                case LinerActions.ChangeSpeed:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_341", "变速");
            }

            return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_342", "未知");
        }

        /// <summary>
        /// 转换 LinerBufferStates 字符串
        /// </summary>
        public static string LinerBufferStateToString(LinerBufferStates state)
        {
            // Unlisted states give the text under key _356.
            switch (state)
            {
                case LinerBufferStates.Error:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_350", "错误");
                case LinerBufferStates.Idle:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_351", "空闲");
                case LinerBufferStates.Pause:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_352", "暂停");
                case LinerBufferStates.Running:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_353", "运行中");
                case LinerBufferStates.Stop:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_354", "停止");
                case LinerBufferStates.Unrun:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_355", "未运行");
                default:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_356", "未知");
            }
        }

        /// <summary>
        /// 转换 PWMFollowModes 字符串
        /// </summary>		
        public static string PWMFollowModeToString(PWMFollowModes mode)
        {
            // Unlisted modes give the text under key _365.
            switch (mode)
            {
                case PWMFollowModes.NoFollow:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_360", "不跟随,保持状态");
                case PWMFollowModes.NoFollowLow:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_361", "不跟随,保持低电平");
                case PWMFollowModes.NoFollowHigh:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_362", "不跟随,保持高电平");
                case PWMFollowModes.FollowDuty:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_363", "跟随,占空比自动调整");
                case PWMFollowModes.FollowFre:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_364", "跟随,频率自动调整");
                default:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_365", "未知");
            }
        }

        /// <summary>
        /// 转换 MotionControllerAxisTypes 字符串
        /// </summary>		
        public static string AxisTypeToString(MotionControllerAxisTypes type)
        {
            switch (type)
            {
                case MotionControllerAxisTypes.Pulse:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_370", "脉冲轴");
                case MotionControllerAxisTypes.Virtual:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_371", "虚拟轴");
                case MotionControllerAxisTypes.CANOpen:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_372", "CANOpen");
                case MotionControllerAxisTypes.EtherCAT:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_373", "EtherCAT");
            }

            // Types without a text, Unknown among them, fall back to the enum member name.
            return type.ToString();
        }

        /// <summary>
        /// 转换 MotionControllerAxisStateMachines 字符串
        /// </summary>
        public static string StateMachineToString(MotionControllerAxisStateMachines state)
        {
            string str = "";
            switch (state)
            {
                case MotionControllerAxisStateMachines.NOT_READY_SWITCH_ON:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_380", "初始化状态(NOT_READY_SWITCH_ON)");
                    break;
                case MotionControllerAxisStateMachines.SWITCH_ON_DISABLE:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_381", "初始化完成状态(SWITCH_ON_DISABLE)");
                    break;
                case MotionControllerAxisStateMachines.READ_TO_SWITCH_ON:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_382", "准备启动状态(READ_TO_SWITCH_ON)");
                    break;
                case MotionControllerAxisStateMachines.SWITCH_ON:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_383", "伺服未上电状态(SWITCH_ON)");
                    break;
                case MotionControllerAxisStateMachines.OP_ENABLE:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_384", "伺服上电使能状态(OP_ENABLE)");
                    break;
                case MotionControllerAxisStateMachines.QUICK_STOP:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_385", "停止状态(QUICK_STOP)");
                    break;
                case MotionControllerAxisStateMachines.FAULT_ACTIVE:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_386", "报警触发状态(FAULT_ACTIVE)");
                    break;
                case MotionControllerAxisStateMachines.FAULT:
                    str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Motions.MotionControllerBase_387", "报警状态(FAULT)");
                    break;
                default:
                    // Unlisted states fall back to the enum member name.
                    str = state.ToString();
                    break;
            }

            return str;
        }

        #endregion
    }

}
