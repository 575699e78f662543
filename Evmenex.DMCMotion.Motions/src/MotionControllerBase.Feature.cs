/*
 * Defines the nested capability records and data carriers of MotionControllerBase. Each FeatureXxx
 * class stores what one area of a controller supports: counts, flag sets of modes and parameter
 * kinds, ranges and switches. The FeatureBase-derived types also keep a back reference to the
 * owning controller, which FeatureEncoder.Num reads to count one encoder per axis. Every *Has
 * method tests its flag set the same way and is true only when all bits of the argument are
 * present. The remaining classes are plain holders for axis signals, motion, homing and
 * interpolation parameters, trace samples and RTEX log frames, which the controller's Read, Get
 * and Set methods fill or consume; apart from CurrentPositionMode's setter, no setter checks its
 * value.
 */
using System.Drawing;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 运动控制器基类
    /// </summary>
    public partial class MotionControllerBase
    {
        #region 功能特性

        /// <summary>
        /// 控制器功能类
        /// </summary>
        public class FeatureController
        {
            /// <summary>
            /// 产品代码
            /// </summary>
            private string _ModelGuid = null;

            /// <summary>
            /// 产品代码
            /// </summary>
            public string ModelGuid
            {
                // Holds the identity of one card (model code, name, numeric model id, picture,
                // info link) and its card-local axis and IO counts. Unlike the FeatureBase types
                // it has no link to a controller and is created by a field initializer in
                // MotionControllerBase, so it exists before the constructor body runs. The model
                // fields have internal setters, so only code in this assembly fills them, and each
                // keeps its null or zero default until then.
                get { return _ModelGuid; }
                // Internal setter: code outside this assembly can read the model code but not
                // change it.
                internal set { _ModelGuid = value; }
            }

            /// <summary>
            /// 产品名称
            /// </summary>
            private string _ModelName = null;

            /// <summary>
            /// 产品名称
            /// </summary>
            public string ModelName
            {
                // MotionControllerBase.Name combines this with CardId as "{ModelName}-{CardId}";
                // while it is still null, string.Format treats it as empty, so a fresh controller
                // is named "-0".
                get { return _ModelName; }
                internal set { _ModelName = value; }
            }

            /// <summary>
            /// 产品型号
            /// </summary>
            private int _ModelId = 0;

            /// <summary>
            /// 产品型号
            /// </summary>
            public int ModelId
            {
                // Numeric model code, 0 until this assembly sets it; plain storage with no range
                // check.
                get { return _ModelId; }
                internal set { _ModelId = value; }
            }

            /// <summary>
            /// 板卡Id
            /// </summary>
            private int _CardId = 0;

            /// <summary>
            /// 板卡Id
            /// </summary>
            public int CardId
            {
                // Public setter, unlike the other identity fields, so callers outside the assembly
                // can pick the card number; Name picks up the change on its next read, e.g.
                // ModelName "X" with CardId 3 gives "X-3".
                get { return _CardId; }
                set { _CardId = value; }
            }

            /// <summary>
            /// 外观图像
            /// </summary>
            private Image _Appearance = null;

            /// <summary>
            /// 外观图像
            /// </summary>
            public Image Appearance
            {
                // Holds a reference to the image object; the class neither copies nor disposes it,
                // so the object stays owned by whoever assigned it.
                get { return _Appearance; }
                internal set { _Appearance = value; }
            }

            /// <summary>
            /// 详细信息地址
            /// </summary>
            private string _Url = null;

            /// <summary>
            /// 详细信息地址
            /// </summary>
            public string Url
            {
                // Text link to details about the model; stored as given, never opened or checked
                // here.
                get { return _Url; }
                internal set { _Url = value; }
            }

            /// <summary>
            /// 版本显示含义(1:3.0-4.0,2:5.0-6.0,3:7.0-8.0,4:9.0及以上)
            /// </summary>
            private int _CardVersionDisplay = 10;

            /// <summary>
            /// 版本显示含义(1:3.0-4.0,2:5.0-6.0,3:7.0-8.0,4:9.0及以上)
            /// </summary>
            public int CardVersionDisplay
            {
                // Stored as a plain int with a public setter; nothing in this class maps it to the
                // version ranges named in the summary or rejects values outside them.
                get { return _CardVersionDisplay; }
                set { _CardVersionDisplay = value; }
            }

            /// <summary>
            /// 本卡轴数目
            /// </summary>
            private int _LocalAxisNum = 0;

            /// <summary>
            /// 本卡轴数目
            /// </summary>
            public int LocalAxisNum
            {
                // Card-local counts kept apart from the feature objects: base Init writes
                // AxisFeature, IOFeature, ADFeature and DAFeature but not these three, so they
                // change only when a caller assigns them.
                get { return _LocalAxisNum; }
                set { _LocalAxisNum = value; }
            }

            /// <summary>
            /// 本卡输入IO数目
            /// </summary>
            private int _LocalIOInNum = 0;

            /// <summary>
            /// 本卡输入IO数目
            /// </summary>
            public int LocalIOInNum
            {
                // Card-local input count, independent of IOFeature.InNum, which Init fills
                // instead.
                get { return _LocalIOInNum; }
                set { _LocalIOInNum = value; }
            }

            /// <summary>
            /// 本卡输出IO数目
            /// </summary>
            private int _LocalIOOutNum = 0;

            /// <summary>
            /// 本卡输出IO数目
            /// </summary>
            public int LocalIOOutNum
            {
                // Card-local output count, likewise independent of IOFeature.OutNum.
                get { return _LocalIOOutNum; }
                set { _LocalIOOutNum = value; }
            }
        }


        /// <summary>
        /// 系统功能类
        /// </summary>
        public class FeatureSystem
        {
            /// <summary>
            /// 仿真模式
            /// </summary>
            private bool _SimulateMode = false;

            /// <summary>
            /// 仿真模式
            /// </summary>
            public bool SimulateMode
            {
                // System-wide switches for one controller, created by a field initializer and not
                // derived from FeatureBase. SimulateMode is the only one base Init writes: when
                // the EtherCAT feature is enabled it takes the value reported by
                // EtherCATGetSimulateMode, or false if that query fails; otherwise the value set
                // earlier is kept.
                get { return _SimulateMode; }
                // Public setter, so a caller can also switch simulate mode directly; a later Init
                // with EtherCAT enabled overwrites it.
                set { _SimulateMode = value; }
            }

            /// <summary>
            /// 过期时间设置Api是否可用
            /// </summary>
            private bool _ExpirationSetEnabled = false;

            /// <summary>
            /// 过期时间设置Api是否可用
            /// </summary>
            public bool ExpirationSetEnabled
            {
                // Internal setter: only this assembly decides whether the expiration API is
                // offered; it reads false until then.
                get { return _ExpirationSetEnabled; }
                internal set { _ExpirationSetEnabled = value; }
            }

            /// <summary>
            /// fash格式化Api是否可用
            /// </summary>
            private bool _FlashFormatEnabled = false;

            /// <summary>
            /// fash格式化Api是否可用
            /// </summary>
            public bool FlashFormatEnabled
            {
                // Same pattern for the flash format API: false by default and set only from within
                // the assembly.
                get { return _FlashFormatEnabled; }
                internal set { _FlashFormatEnabled = value; }
            }

            /// <summary>
            /// 急停类型
            /// </summary>
            private MotionControllerEmgTypes _EmgType = MotionControllerEmgTypes.OnlyOne;

            /// <summary>
            /// 急停类型
            /// </summary>
            public MotionControllerEmgTypes EmgType
            {
                // Emergency-stop style reported to callers, OnlyOne by default; internal setter,
                // so outside code can only read it.
                get { return _EmgType; }
                internal set { _EmgType = value; }
            }

            /// <summary>
            /// 进度条是否可用
            /// </summary>
            private bool _ProgressEnabled = true;

            /// <summary>
            /// 进度条是否可用
            /// </summary>
            public bool ProgressEnabled
            {
                // Unlike the other switches in this class it defaults to true and has a public
                // setter.
                get { return _ProgressEnabled; }
                set { _ProgressEnabled = value; }
            }
        }

        /// <summary>
        /// 功能特性基类
        /// </summary>
        public class FeatureBase
        {
            /// <summary>
            /// 从属的控制器
            /// </summary>
            private MotionControllerBase _Controller = null;

            /// <summary>
            /// 从属的控制器
            /// </summary>
            public MotionControllerBase Controller
            {
                // Shared base of all controller-bound features. The owner is fixed in the
                // protected constructor and has no setter, so a feature cannot be moved to another
                // controller; FeatureEncoder.Num uses it to reach AxisFeature.
                get { return _Controller; }
            }

            /// <summary>
            /// 是否有效
            /// </summary>
            private bool _Enabled = false;

            /// <summary>
            /// 是否有效
            /// </summary>
            public bool Enabled
            {
                // False unless a constructor or caller sets it. FeatureAxis, FeatureHome,
                // FeatureLiner and FeatureIO enable themselves; every other feature starts
                // disabled. Init reads this flag on the EtherCAT, CANOpen and RTEX features to
                // decide whether to query counts at all, and on EtherCAT alone to decide whether
                // to read simulate mode.
                get { return _Enabled; }
                // Public setter, so a subclass or caller can switch a feature on after
                // construction, for example to make Init query bus counts.
                set { _Enabled = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            protected FeatureBase(MotionControllerBase controller)
            {
                // Stored as given; a null controller is accepted here and only fails where
                // Controller is dereferenced, such as FeatureEncoder.Num when AxisEncNum is
                // negative.
                _Controller = controller;
            }
        }

        /// <summary>
        /// 坐标轴功能
        /// </summary>
        public class FeatureAxis : FeatureBase
        {
            /// <summary>
            /// 坐标轴数量
            /// </summary>
            private int _AxisNum = 0;

            /// <summary>
            /// 坐标轴数量
            /// </summary>
            public int AxisNum
            {
                // Total axis count. Base Init overwrites it with local plus bus axes, e.g. 4 local
                // and 8 bus axes give 12; Stop(bool) and UpdateAxisTypes loop over this many axes.
                get { return _AxisNum; }
                set { _AxisNum = value; }
            }

            /// <summary>
            /// 扩展坐标轴数量
            /// </summary>
            private int _AxisNumEx = 0;

            /// <summary>
            /// 扩展坐标轴数量
            /// </summary>
            public int AxisNumEx
            {
                // Number of bus (extension) axes; Init sets it only when BusGetAxisNum succeeds,
                // otherwise the earlier value stays.
                get { return _AxisNumEx; }
                set { _AxisNumEx = value; }
            }

            /// <summary>
            /// 本地坐标轴数量
            /// </summary>
            public int AxisNumLocal
            {
                // Derived, not stored: total minus extension axes. With AxisNum 12 and AxisNumEx 8
                // it returns 4. Init uses this value as the base count when the local axis query
                // fails, so the two stored counts must agree before Init runs.
                get { return _AxisNum - _AxisNumEx; }
            }

            /// <summary>
            /// 支持的坐标轴属性
            /// </summary>
            private MotionControllerAxisProperty _AxisProperty = MotionControllerAxisProperty.Logic | MotionControllerAxisProperty.Pulse;

            /// <summary>
            /// 支持的坐标轴属性
            /// </summary>
            public MotionControllerAxisProperty AxisProperty
            {
                // Flag set of supported axis properties, Logic and Pulse by default;
                // AxisPropertyHas tests it.
                get { return _AxisProperty; }
                set { _AxisProperty = value; }
            }

            /// <summary>
            /// 支持的坐标模式
            /// </summary>
            private MotionControllerPositionModes _SupportPositionMode = MotionControllerPositionModes.Pulse;

            /// <summary>
            /// 支持的坐标模式
            /// </summary>
            public MotionControllerPositionModes SupportPositionMode
            {
                // Flag set of supported position modes, Pulse only by default. Narrowing it can
                // make CurrentPositionMode fall back on its next read.
                get { return _SupportPositionMode; }
                set { _SupportPositionMode = value; }
            }

            /// <summary>
            /// 当前使用的坐标模式
            /// </summary>
            private MotionControllerPositionModes _CurrentPositionMode = MotionControllerPositionModes.Pulse;

            /// <summary>
            /// 当前使用的坐标模式,当前坐标模式不在支持的坐标模式内时,返回优先使用的支持坐标模式
            /// </summary>
            public MotionControllerPositionModes CurrentPositionMode
            {
                get
                {
                    // The stored mode is kept only if all of its bits lie inside the supported
                    // set; e.g. with Unit stored and only Pulse supported the test fails and a
                    // replacement is chosen below.
                    if ((_CurrentPositionMode & _SupportPositionMode) != _CurrentPositionMode)
                    {
                        // Fallback order is Pulse, then Unit, then None when neither is supported;
                        // so a supported set of Pulse and Unit yields Pulse, not Unit.
                        if ((_SupportPositionMode & MotionControllerPositionModes.Pulse) == MotionControllerPositionModes.Pulse)
                            _CurrentPositionMode = MotionControllerPositionModes.Pulse;
                        else if ((_SupportPositionMode & MotionControllerPositionModes.Unit) == MotionControllerPositionModes.Unit)
                            _CurrentPositionMode = MotionControllerPositionModes.Unit;
                        else
                            _CurrentPositionMode = MotionControllerPositionModes.None;
                    }
                    // The getter has written any fallback back into the field, so the corrected
                    // mode persists even if SupportPositionMode is widened again later.
                    return _CurrentPositionMode;
                }
                set
                {
                    // A mode outside the supported set is ignored without error, so callers should
                    // read the property back to learn which mode is in effect; e.g. setting Unit
                    // while only Pulse is supported leaves Pulse.
                    if((SupportPositionMode & value)==value)
                        _CurrentPositionMode = value;
                }
            }

            /// <summary>
            /// 加速度参数设置方式
            /// </summary>
            private MotionControllerAccSetTypes _AccSetType = MotionControllerAccSetTypes.Value;

            /// <summary>
            /// 加速度参数设置方式
            /// </summary>
            public MotionControllerAccSetTypes AccSetType
            {
                // How acceleration values are given for point moves, Value by default.
                get { return _AccSetType; }
                set { _AccSetType = value; }
            }

            /// <summary>
            /// 定位运动参数的类型
            /// </summary>
            private MotionControllerMoveProfileTypes _MoveProfileType = MotionControllerMoveProfileTypes.StartSpeed | MotionControllerMoveProfileTypes.Speed | MotionControllerMoveProfileTypes.EndSpeed | MotionControllerMoveProfileTypes.Acc | MotionControllerMoveProfileTypes.Dec;

            /// <summary>
            /// 定位运动参数的类型
            /// </summary>
            public MotionControllerMoveProfileTypes MoveProfileType
            {
                // Flag set of motion parameters the controller accepts; by default exactly start,
                // drive and end speed plus acceleration and deceleration.
                get { return _MoveProfileType; }
                set { _MoveProfileType = value; }
            }

            /// <summary>
            /// 轴输入状态类型
            /// </summary>
            private MotionControllerAxisIOInStatusTypes _AxisIOInStatusType = MotionControllerAxisIOInStatusTypes.ORG | MotionControllerAxisIOInStatusTypes.ALM | MotionControllerAxisIOInStatusTypes.ELP | MotionControllerAxisIOInStatusTypes.ELN | MotionControllerAxisIOInStatusTypes.SLP | MotionControllerAxisIOInStatusTypes.SLN;

            /// <summary>
            /// 轴输入状态类型
            /// </summary>
            public MotionControllerAxisIOInStatusTypes AxisIOInStatusType
            {
                // Which axis input signals can be read; by default origin, alarm, both hard limits
                // and both slow-down inputs. AxisIOInStatus has further fields outside this
                // default set.
                get { return _AxisIOInStatusType; }
                set { _AxisIOInStatusType = value; }
            }

            /// <summary>
            /// 轴输出状态类型
            /// </summary>
            private MotionControllerAxisIOOutStatusTypes _AxisIOOutStatusType = MotionControllerAxisIOOutStatusTypes.None;

            /// <summary>
            /// 轴输出状态类型
            /// </summary>
            public MotionControllerAxisIOOutStatusTypes AxisIOOutStatusType
            {
                // Which axis output signals can be driven through ReadAxisIOOut and
                // WriteAxisIOOut; starts as None.
                get { return _AxisIOOutStatusType; }
                set { _AxisIOOutStatusType = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureAxis(MotionControllerBase controller)
                : base(controller)
            {
                // Axis support is assumed present, so the feature enables itself at construction.
                Enabled = true;
            }

            /// <summary>
            /// 指定坐标轴属性项是否包含
            /// </summary>
            public bool AxisPropertyHas(MotionControllerAxisProperty property)
            {
                // Subset test: true only when every bit of the argument is set. With the default
                // Logic and Pulse, asking for Pulse or for Logic plus Pulse is true, while a
                // combination holding any other bit is false.
                return (_AxisProperty & property) == property;
            }

            /// <summary>
            /// 指定坐标轴属性项是否包含
            /// </summary>
            public bool SupportPositionModeHas(MotionControllerPositionModes mode)
            {
                // Same subset test on SupportPositionMode; it reads the field directly and so does
                // not apply CurrentPositionMode's fallback.
                return (_SupportPositionMode & mode) == mode;
            }

            /// <summary>
            /// 指定定位参数类型是否包含
            /// </summary>
            public bool MoveProfileTypeHas(MotionControllerMoveProfileTypes type)
            {
                // Subset test on MoveProfileType; a combined argument needs all of its flags.
                return (_MoveProfileType & type) == type;
            }

            /// <summary>
            /// 指定轴输入状态类型是否包含
            /// </summary>
            public bool AxisIOInStatusTypeHas(MotionControllerAxisIOInStatusTypes type)
            {
                // Subset test on the readable axis input signals.
                return (_AxisIOInStatusType & type) == type;
            }

            /// <summary>
            /// 指定轴输出状态类型是否包含
            /// </summary>
            public bool AxisIOOutStatusTypeHas(MotionControllerAxisIOOutStatusTypes type)
            {
                // Subset test on the writable axis output signals.
                return (_AxisIOOutStatusType & type) == type;
            }
        }


        /// <summary>
        /// 回零功能
        /// </summary>
        public class FeatureHome : FeatureBase
        {
            /// <summary>
            /// 回零参数的类型
            /// </summary>
            private MotionControllerHomeProfileTypes _HomeProfileType = MotionControllerHomeProfileTypes.StartSpeed | MotionControllerHomeProfileTypes.Speed | MotionControllerHomeProfileTypes.EndSpeed | MotionControllerHomeProfileTypes.Acc | MotionControllerHomeProfileTypes.Dec;

            /// <summary>
            /// 回零参数的类型
            /// </summary>
            public MotionControllerHomeProfileTypes HomeProfileType
            {
                // Homing capabilities. HomeProfileType lists the homing parameters a controller
                // accepts and defaults to the same five speed and acceleration flags as point
                // moves.
                get { return _HomeProfileType; }
                set { _HomeProfileType = value; }
            }

            /// <summary>
            /// 回零方式
            /// </summary>
            private HomeModes _HomeModes = HomeModes.None;

            /// <summary>
            /// 回零方式
            /// </summary>
            public HomeModes HomeModes
            {
                // Flag set of homing methods offered, None at start; HomeModesHas tests it.
                get { return _HomeModes; }
                set { _HomeModes = value; }
            }

            /// <summary>
            /// 原点输入信号替代输入信号作为触发信号
            /// </summary>
            private bool _HomeModeInput = false;

            /// <summary>
            /// 原点输入信号替代输入信号作为触发信号
            /// </summary>
            public bool HomeModeInput
            {
                // Capability switch only; the per-axis trigger input number lives in
                // AxisHomeProfile.HomeModeInput, which is an int.
                get { return _HomeModeInput; }
                set { _HomeModeInput = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureHome(MotionControllerBase controller)
                : base(controller)
            {
                // Homing is enabled by default.
                Enabled = true;
            }

            /// <summary>
            /// 指定回零参数类型是否包含
            /// </summary>
            public bool HomeProfileTypeHas(MotionControllerHomeProfileTypes type)
            {
                // Subset test on HomeProfileType; a combined argument needs every flag.
                return (_HomeProfileType & type) == type;
            }

            /// <summary>
            /// 指定回零方式是否包含
            /// </summary>
            public bool HomeModesHas(HomeModes mode)
            {
                // The parameter's type is the HomeModes enum; inside this class the same name also
                // denotes the property, which C# resolves from context.
                return (_HomeModes & mode) == mode;
            }
        }


        /// <summary>
        /// 插补功能
        /// </summary>
        public class FeatureLiner : FeatureBase
        {
            /// <summary>
            /// 坐标系数量
            /// </summary>
            private int _CoordinateNum = 2;

            /// <summary>
            /// 坐标系数量
            /// </summary>
            public int CoordinateNum
            {
                // Number of coordinate systems, 2 by default; plain storage with no link to the
                // axis count.
                get { return _CoordinateNum; }
                set { _CoordinateNum = value; }
            }

            /// <summary>
            /// 插补缓冲间参数加速度设置方式
            /// </summary>
            private MotionControllerAccSetTypes _LinerAccSetType = MotionControllerAccSetTypes.Value;

            /// <summary>
            /// 插补缓冲间参数加速度设置方式
            /// </summary>
            public MotionControllerAccSetTypes LinerAccSetType
            {
                // How acceleration is given for buffered interpolation; LinerAccSetTypeHas tests
                // it as a flag set.
                get { return _LinerAccSetType; }
                set { _LinerAccSetType = value; }
            }

            /// <summary>
            /// 插补缓冲间参数
            /// </summary>
            private MotionControllerLinerProfileTypes _LinerProfileType = MotionControllerLinerProfileTypes.StartSpeed | MotionControllerLinerProfileTypes.Speed | MotionControllerLinerProfileTypes.EndSpeed | MotionControllerLinerProfileTypes.Acc | MotionControllerLinerProfileTypes.Dec | MotionControllerLinerProfileTypes.SCurve;

            /// <summary>
            /// 插补缓冲间参数
            /// </summary>
            public MotionControllerLinerProfileTypes LinerProfileType
            {
                // Flag set of interpolation profile parameters, all six including S-curve by
                // default.
                get { return _LinerProfileType; }
                set { _LinerProfileType = value; }
            }

            /// <summary>
            /// 插补模式
            /// </summary>
            private LinerModes _LinerModes = LinerModes.None;

            /// <summary>
            /// 插补模式
            /// </summary>
            public LinerModes LinerModes
            {
                // Interpolation modes offered, None at start.
                get { return _LinerModes; }
                set { _LinerModes = value; }
            }

            /// <summary>
            /// 插补缓冲间功能支持的插补类型
            /// </summary>
            private LinerTypes _LinerBufferTypes = LinerTypes.None;

            /// <summary>
            /// 插补缓冲间功能支持的插补类型
            /// </summary>
            public LinerTypes LinerBufferTypes
            {
                // Interpolation kinds allowed in the buffer; LinerSingleTypes is the separate set
                // for single-step use.
                get { return _LinerBufferTypes; }
                set { _LinerBufferTypes = value; }
            }

            /// <summary>
            /// 插补缓冲间功能支持的动作类型
            /// </summary>
            private LinerActions _LinerBufferActions = LinerActions.None;

            /// <summary>
            /// 插补缓冲间功能支持的动作类型
            /// </summary>
            public LinerActions LinerBufferActions
            {
                // Action kinds (outputs, delays, waits and so on) allowed in the buffer; see the
                // LinerAction subclasses for the recorded forms.
                get { return _LinerBufferActions; }
                set { _LinerBufferActions = value; }
            }

            /// <summary>
            /// 插补缓冲间参数类型
            /// </summary>
            private MotionControllerLinerProfileTypes _LinerBufferProfileType = MotionControllerLinerProfileTypes.StartSpeed | MotionControllerLinerProfileTypes.Speed | MotionControllerLinerProfileTypes.EndSpeed | MotionControllerLinerProfileTypes.Acc | MotionControllerLinerProfileTypes.Dec | MotionControllerLinerProfileTypes.SCurve;

            /// <summary>
            /// 插补缓冲间参数类型
            /// </summary>
            public MotionControllerLinerProfileTypes LinerBufferProfileType
            {
                // Profile parameters accepted per buffer segment, all six by default.
                get { return _LinerBufferProfileType; }
                set { _LinerBufferProfileType = value; }
            }

            /// <summary>
            /// 插补缓冲间是否多速度段
            /// </summary>
            private bool _LinerBufferMutiSpeed = false;

            /// <summary>
            /// 插补缓冲间是否多速度段
            /// </summary>
            public bool LinerBufferMutiSpeed
            {
                // Whether each buffered segment may carry its own speed; false by default.
                get { return _LinerBufferMutiSpeed; }
                set { _LinerBufferMutiSpeed = value; }
            }

            /// <summary>
            /// 插补缓冲间是否支持插补拐弯光滑过渡
            /// </summary>
            private bool _LinerBufferBlend = false;

            /// <summary>
            /// 插补缓冲间是否支持插补拐弯光滑过渡
            /// </summary>
            public bool LinerBufferBlend
            {
                // Whether corner blending is available in the buffer; LinerProfile.BlendEnabled
                // requests it per buffer.
                get { return _LinerBufferBlend; }
                set { _LinerBufferBlend = value; }
            }

            /// <summary>
            /// 插补缓冲间是否支持插补有限前瞻
            /// </summary>
            private bool _LinerBufferLookAhead = false;

            /// <summary>
            /// 插补缓冲间是否支持插补有限前瞻
            /// </summary>
            public bool LinerBufferLookAhead
            {
                // Whether look-ahead over buffered segments is available; false by default.
                get { return _LinerBufferLookAhead; }
                set { _LinerBufferLookAhead = value; }
            }

            /// <summary>
            /// 插补缓冲间是否支持插补有限前瞻模式
            /// </summary>
            private MotionControllerLookAheadModes _LinerBufferLookAheadModes = MotionControllerLookAheadModes.Mode1;

            /// <summary>
            /// 插补缓冲间是否支持插补有限前瞻模式
            /// </summary>
            public MotionControllerLookAheadModes LinerBufferLookAheadModes
            {
                // Look-ahead modes offered, Mode1 by default; LinerProfile.LookAheadMode starts at
                // Mode0, so a fresh profile's mode can lie outside this set.
                get { return _LinerBufferLookAheadModes; }
                set { _LinerBufferLookAheadModes = value; }
            }

            /// <summary>
            /// 插补缓冲间是否支持圆心角限制
            /// </summary>
            private bool _LinerArcLimit = false;

            /// <summary>
            /// 插补缓冲间是否支持圆心角限制
            /// </summary>
            public bool LinerArcLimit
            {
                // Whether the arc-angle limit is offered; LinerProfile.ArcLimit is the matching
                // per-buffer switch.
                get { return _LinerArcLimit; }
                set { _LinerArcLimit = value; }
            }

            /// <summary>
            /// 插补单步功能支持的插补类型
            /// </summary>
            private LinerTypes _LinerSingleTypes = LinerTypes.None;

            /// <summary>
            /// 插补单步功能支持的插补类型
            /// </summary>
            public LinerTypes LinerSingleTypes
            {
                // Interpolation kinds allowed as single-step moves, None at start.
                get { return _LinerSingleTypes; }
                set { _LinerSingleTypes = value; }
            }

            /// <summary>
            /// 插补单步功能支持的动作类型
            /// </summary>
            private LinerActions _LinerSingleActions = LinerActions.None;

            /// <summary>
            /// 插补单步功能支持的动作类型
            /// </summary>
            public LinerActions LinerSingleActions
            {
                // Action kinds allowed in single-step use, None at start.
                get { return _LinerSingleActions; }
                set { _LinerSingleActions = value; }
            }

            /// <summary>
            /// 是否支持插补间连续插补过程中实时变速
            /// </summary>
            private bool _LinerBufferChangeSpeedRatioEnabled = false;

            /// <summary>
            /// 是否支持插补间连续插补过程中实时变速
            /// </summary>
            public virtual bool LinerBufferChangeSpeedRatioEnabled
            {
                // Virtual, so a subclass can compute this instead of storing it; the base returns
                // the stored value, false by default.
                get { return _LinerBufferChangeSpeedRatioEnabled; }
                set { _LinerBufferChangeSpeedRatioEnabled = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureLiner(MotionControllerBase controller)
                : base(controller)
            {
                // Interpolation is enabled by default.
                Enabled = true;
            }

            /// <summary>
            /// 指定插补缓冲间参数类型是否包含
            /// </summary>
            public bool LinerAccSetTypeHas(MotionControllerAccSetTypes type)
            {
                // Subset test on LinerAccSetType.
                return (_LinerAccSetType & type) == type;
            }

            /// <summary>
            /// 指定插补缓冲间参数类型是否包含
            /// </summary>
            public bool LinerProfileTypeHas(MotionControllerLinerProfileTypes type)
            {
                // Subset test on LinerProfileType; a combined argument needs all its flags.
                return (_LinerProfileType & type) == type;
            }

            /// <summary>
            /// 指定插补模式是否包含
            /// </summary>
            public bool LinerModesHas(LinerModes mode)
            {
                // Subset test on the offered interpolation modes.
                return (_LinerModes & mode) == mode;
            }

            /// <summary>
            /// 指定插补缓冲间支持的插补类型是否包含
            /// </summary>
            public bool LinerBufferTypesHas(LinerTypes type)
            {
                // Subset test on the interpolation kinds allowed in the buffer.
                return (_LinerBufferTypes & type) == type;
            }

            /// <summary>
            /// 指定插补缓冲间支持的动作类型是否包含
            /// </summary>
            public bool LinerBufferActionsHas(LinerActions action)
            {
                // Subset test on the action kinds allowed in the buffer.
                return (_LinerBufferActions & action) == action;
            }

            /// <summary>
            /// 指定插补缓冲间参数类型是否包含
            /// </summary>
            public bool LinerBufferProfileTypeHas(MotionControllerLinerProfileTypes type)
            {
                // Subset test on the per-segment profile flags.
                return (_LinerBufferProfileType & type) == type;
            }

            /// <summary>
            /// 指定插补缓冲间是否支持插补有限前瞻模式是否包含
            /// </summary>
            public bool LinerBufferLookAheadModesHas(MotionControllerLookAheadModes mode)
            {
                // Subset test on the offered look-ahead modes.
                return (_LinerBufferLookAheadModes & mode) == mode;
            }

            /// <summary>
            /// 指定插补单步功能支持的插补类型是否包含
            /// </summary>
            public bool LinerSingleTypesHas(LinerTypes type)
            {
                // Subset test on the single-step interpolation kinds.
                return (_LinerSingleTypes & type) == type;
            }

            /// <summary>
            /// 指定插补单步功能支持的动作类型是否包含
            /// </summary>
            public bool LinerSingleActionsHas(LinerActions action)
            {
                // Subset test on the single-step action kinds.
                return (_LinerSingleActions & action) == action;
            }
        }


        /// <summary>
        /// 编码器功能
        /// </summary>
        public class FeatureEncoder : FeatureBase
        {
            /// <summary>
            /// Encoders tied to axes. A negative value means one encoder per axis, taken live from
            /// AxisFeature.AxisNum inside Num.
            /// </summary>
            private int _AxisEncNum = 0;
            /// <summary>
            /// Extra encoders not tied to axes, added on top in both branches of Num.
            /// </summary>
            private int _EncExNum = 0;

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureEncoder(MotionControllerBase controller)
                : base(controller)
            {
            }

            /// <summary>
            /// 编码器总数量
            /// </summary>
            public int Num
            {
                get
                {
                    // Example: with AxisEncNum -1, AxisNum 8 and EncExNum 2, Num is 10; with
                    // AxisEncNum 4 it is 6 whatever AxisNum is. The negative branch tracks later
                    // changes to AxisNum, such as those made by Init.
                    if (_AxisEncNum < 0)
                        return Controller.AxisFeature.AxisNum + _EncExNum;
                    else
                        return _AxisEncNum + _EncExNum;
                }
            }

            /// <summary>
            /// 轴编码器数量
            /// </summary>
            public int AxisEncNum
            {
                // Assigning a negative value switches Num to per-axis counting; 0 means no axis
                // encoders.
                get { return _AxisEncNum; }
                set { _AxisEncNum = value; }
            }

            /// <summary>
            /// 扩展编码器数量
            /// </summary>
            public int EncExNum
            {
                // Added to Num in both branches.
                get { return _EncExNum; }
                set { _EncExNum = value; }
            }
        }

        /// <summary>
        /// PVT功能
        /// </summary>
        public class FeaturePVT : FeatureBase
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            public FeaturePVT(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// PWM功能
        /// </summary>
        public class FeaturePWM : FeatureBase
        {
            /// <summary>
            /// 总的数量
            /// </summary>
            private int _Num = 0;

            /// <summary>
            /// 总的数量
            /// </summary>
            public int Num
            {
                // PWM channel count; plain storage not touched by Init, and the feature starts
                // disabled.
                get { return _Num; }
                set { _Num = value; }
            }


            /// <summary>
            /// 构造函数
            /// </summary>
            public FeaturePWM(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// 输入输出功能
        /// </summary>
        public class FeatureIO : FeatureBase
        {
            /// <summary>
            /// IO输入数量
            /// </summary>
            private int _InNum = 0;

            /// <summary>
            /// IO输入数量
            /// </summary>
            public int InNum
            {
                // Input count; Init replaces it with local plus bus inputs, e.g. 16 local and 32
                // bus inputs give 48.
                get { return _InNum; }
                set { _InNum = value; }
            }

            /// <summary>
            /// IO输出数量
            /// </summary>
            private int _OutNum = 0;

            /// <summary>
            /// IO输出数量
            /// </summary>
            public int OutNum
            {
                // Output count, filled by Init in the same way.
                get { return _OutNum; }
                set { _OutNum = value; }
            }

            /// <summary>
            /// IO输出电平翻转有效
            /// </summary>
            private bool _ReverseIOOutEnabled = false;

            /// <summary>
            /// IO输出电平翻转有效
            /// </summary>
            public bool ReverseIOOutEnabled
            {
                // Whether output level inversion is offered; false by default.
                get { return _ReverseIOOutEnabled; }
                set { _ReverseIOOutEnabled = value; }
            }


            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureIO(MotionControllerBase controller)
                : base(controller)
            {
                // IO is enabled by default.
                Enabled = true;
            }
        }

        /// <summary>
        /// AD功能
        /// </summary>
        public class FeatureAD : FeatureBase
        {
            /// <summary>
            /// AD采集数量
            /// </summary>
            private int _Num = 0;

            /// <summary>
            /// AD采集数量
            /// </summary>
            public int Num
            {
                // AD input count; Init sets it from the first count reported by GetADCNum plus
                // that of BusGetADCNum.
                get { return _Num; }
                set { _Num = value; }
            }

            /// <summary>
            /// 最小采集值
            /// </summary>
            private double _Min = 0.0;

            /// <summary>
            /// 最小采集值
            /// </summary>
            public double Min
            {
                // Lower end of the input range, 0.0 by default; stored only and not used to clamp
                // readings.
                get { return _Min; }
                set { _Min = value; }
            }

            /// <summary>
            /// 最大采集值
            /// </summary>
            private double _Max = 5.0;

            /// <summary>
            /// 最大采集值
            /// </summary>
            public double Max
            {
                // Upper end, 5.0 by default; Min is not checked against it.
                get { return _Max; }
                set { _Max = value; }
            }

            /// <summary>
            /// AD动作有效
            /// </summary>
            private bool _ActionEnabled = true;

            /// <summary>
            /// AD动作有效
            /// </summary>
            public bool ActionEnabled
            {
                // True by default, unlike most switches in these features.
                get { return _ActionEnabled; }
                set { _ActionEnabled = value; }
            }


            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureAD(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// Da功能
        /// </summary>
        public class FeatureDA : FeatureBase
        {
            /// <summary>
            /// DA输出的数量
            /// </summary>
            private int _Num = 0;

            /// <summary>
            /// DA输出的数量
            /// </summary>
            public int Num
            {
                // DA output count; Init sets it from the second count of GetADCNum plus that of
                // BusGetADCNum.
                get { return _Num; }
                set { _Num = value; }
            }

            /// <summary>
            /// 最小输出值
            /// </summary>
            private double _Min = 0.0;

            /// <summary>
            /// 最小输出值
            /// </summary>
            public double Min
            {
                // Lower end of the output range, 0.0 by default; the base DASetOutput does not use
                // it.
                get { return _Min; }
                set { _Min = value; }
            }

            /// <summary>
            /// 最大输出值
            /// </summary>
            private double _Max = 5.0;

            /// <summary>
            /// 最大输出值
            /// </summary>
            public double Max
            {
                // Upper end, 5.0 by default; no check against Min.
                get { return _Max; }
                set { _Max = value; }
            }


            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureDA(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// LTC功能
        /// </summary>
        public class FeatureLTC : FeatureBase
        {
            /// <summary>
            /// 数量
            /// </summary>
            private int _LTCNum = 0;

            /// <summary>
            /// 数量
            /// </summary>
            public int LTCNum
            {
                // Number of hardware latch ports.
                get { return _LTCNum; }
                set { _LTCNum = value; }
            }

            /// <summary>
            /// 锁存方式
            /// </summary>
            private LatchModes _LTCSetModes = LatchModes.Together | LatchModes.Continuous;

            /// <summary>
            /// 锁存方式
            /// </summary>
            public LatchModes LTCSetModes
            {
                // Flag set of latch modes, Together and Continuous by default; LTCSetModesHas
                // tests it.
                get { return _LTCSetModes; }
                set { _LTCSetModes = value; }
            }

            /// <summary>
            /// 是否支持联动输出
            /// </summary>
            private bool _LTCOutModeEnabled = false;

            /// <summary>
            /// 是否支持联动输出
            /// </summary>
            public virtual bool LTCOutModeEnabled
            {
                // Virtual so a subclass may derive it; the base stores a plain flag.
                get { return _LTCOutModeEnabled; }
                set { _LTCOutModeEnabled = value; }
            }

            /// <summary>
            /// 外扩IO指示
            /// </summary>
            private bool _LTCExEnabled = false;

            /// <summary>
            /// 外扩IO指示
            /// </summary>
            public bool LTCExEnabled
            {
                // Whether latch inputs on extension IO are available.
                get { return _LTCExEnabled; }
                set { _LTCExEnabled = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureLTC(MotionControllerBase controller)
                : base(controller)
            {
            }

            /// <summary>
            /// 指定锁存模式类型是否包含
            /// </summary>
            public bool LTCSetModesHas(LatchModes mode)
            {
                // Subset test: with the default modes, asking for Together plus Continuous is
                // true, and any combination with another bit is false.
                return (_LTCSetModes & mode) == mode;
            }

        }

        /// <summary>
        /// 软锁存功能
        /// </summary>
        public class FeatureSoftLTC : FeatureBase
        {
            /// <summary>
            /// 数量
            /// </summary>
            private int _LTCNum = 0;

            /// <summary>
            /// 数量
            /// </summary>
            public int LTCNum
            {
                // Software latch count, kept separate from the hardware LTC count.
                get { return _LTCNum; }
                set { _LTCNum = value; }
            }

            /// <summary>
            /// 锁存方式
            /// </summary>
            private LatchModes _LTCSetModes = LatchModes.Together | LatchModes.Continuous;

            /// <summary>
            /// 锁存方式
            /// </summary>
            public LatchModes LTCSetModes
            {
                // Same default mode set as FeatureLTC, stored independently.
                get { return _LTCSetModes; }
                set { _LTCSetModes = value; }
            }


            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureSoftLTC(MotionControllerBase controller)
                : base(controller)
            {
            }

            /// <summary>
            /// 指定锁存模式类型是否包含
            /// </summary>
            public bool LTCSetModesHas(LatchModes mode)
            {
                // Subset test on the software latch modes.
                return (_LTCSetModes & mode) == mode;
            }

        }

        /// <summary>
        /// 原点锁存功能
        /// </summary>
        public class FeatureHomeLatch : FeatureBase
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureHomeLatch(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// EZ锁存功能
        /// </summary>
        public class FeatureEZLatch : FeatureBase
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureEZLatch(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// 比较功能
        /// </summary>
        public class FeatureCompare : FeatureBase
        {
            /// <summary>
            /// 比较动作
            /// </summary>
            private CompareActions _CompareActions = CompareActions.None;

            /// <summary>
            /// 比较动作
            /// </summary>
            public CompareActions CompareActions
            {
                // Actions single-axis compare points may trigger, None at start;
                // CompareActionToInt converts one action to its controller code.
                get { return _CompareActions; }
                set { _CompareActions = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureCompare(MotionControllerBase controller)
                : base(controller)
            {
            }
            /// <summary>
            /// 指定比较动作是否包含
            /// </summary>
            public bool CompareActionsHas(CompareActions action)
            {
                // Subset test on CompareActions.
                return (_CompareActions & action) == action;
            }
        }

        /// <summary>
        /// 同步比较功能
        /// </summary>
        public class FeatureCompare2D : FeatureBase
        {
            /// <summary>
            /// 比较动作
            /// </summary>
            private CompareActions _CompareActions = CompareActions.None;

            /// <summary>
            /// 比较动作
            /// </summary>
            public CompareActions CompareActions
            {
                // Separate flag set for two-axis compare, also None at start.
                get { return _CompareActions; }
                set { _CompareActions = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureCompare2D(MotionControllerBase controller)
                : base(controller)
            {
            }
            /// <summary>
            /// 指定比较动作是否包含
            /// </summary>
            public bool CompareActionsHas(CompareActions action)
            {
                // Subset test on the two-axis compare actions.
                return (_CompareActions & action) == action;
            }
        }

        /// <summary>
        /// 高速比较功能
        /// </summary>
        public class FeatureCompareH : FeatureBase
        {
            /// <summary>
            /// 高速比较数量
            /// </summary>
            private int _CompareHNum = 0;

            /// <summary>
            /// 高速比较数量
            /// </summary>
            public int CompareHNum
            {
                // High-speed comparator count; the base CompareHIsEnable reports every comparator
                // as usable regardless of this number.
                get { return _CompareHNum; }
                set { _CompareHNum = value; }
            }

            /// <summary>
            /// 是否支持扩展
            /// </summary>
            private bool _CompareExEnabled = false;

            /// <summary>
            /// 是否支持扩展
            /// </summary>
            public bool CompareExEnabled
            {
                // Whether extended high-speed compare is offered.
                get { return _CompareExEnabled; }
                set { _CompareExEnabled = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureCompareH(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// 手轮功能
        /// </summary>
        public class FeatureHandwheel : FeatureBase
        {
            /// <summary>
            /// 手轮数量
            /// </summary>
            private int _HandwheelNum = 0;

            /// <summary>
            /// 手轮数量
            /// </summary>
            public int HandwheelNum
            {
                // Number of handwheels.
                get { return _HandwheelNum; }
                set { _HandwheelNum = value; }
            }

            /// <summary>
            /// 手轮模式
            /// </summary>
            private HandwheelModes _HandwheelModes = HandwheelModes.None;

            /// <summary>
            /// 手轮模式
            /// </summary>
            public HandwheelModes HandwheelModes
            {
                // Handwheel input modes offered; HandwheelModeToInt gives codes only for AB and
                // PulseDir, other modes become 0.
                get { return _HandwheelModes; }
                set { _HandwheelModes = value; }
            }

            /// <summary>
            /// 固定轴通道的数量
            /// </summary>
            private int _HandwheelAxisChannelNum = 4;

            /// <summary>
            /// 固定轴通道的数量
            /// </summary>
            public int HandwheelAxisChannelNum
            {
                // Number of fixed axis-select channels, 4 by default.
                get { return _HandwheelAxisChannelNum; }
                set { _HandwheelAxisChannelNum = value; }
            }

            /// <summary>
            /// 固定速度通道的数量
            /// </summary>
            private int _HandwheelSpeedChannelNum = 3;

            /// <summary>
            /// 固定速度通道的数量
            /// </summary>
            public int HandwheelSpeedChannelNum
            {
                // Number of fixed speed channels, 3 by default.
                get { return _HandwheelSpeedChannelNum; }
                set { _HandwheelSpeedChannelNum = value; }
            }


            /// <summary>
            /// 手轮实时位置可见
            /// </summary>
            private bool _HandwheelEncoderVisible = false;

            /// <summary>
            /// 手轮实时位置可见
            /// </summary>
            public bool HandwheelEncoderVisible
            {
                // Whether the handwheel's live position is shown; false by default.
                get { return _HandwheelEncoderVisible; }
                set { _HandwheelEncoderVisible = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureHandwheel(MotionControllerBase controller)
                : base(controller)
            {
            }

            /// <summary>
            /// 指定手轮模式是否包含
            /// </summary>
            public bool HandwheelModesHas(HandwheelModes mode)
            {
                // Subset test on HandwheelModes.
                return (_HandwheelModes & mode) == mode;
            }

        }

        /// <summary>
        /// 齿轮功能
        /// </summary>
        public class FeatureGear : FeatureBase
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureGear(MotionControllerBase controller)
                : base(controller)
            {
            }
        }


        /// <summary>
        /// CAN功能
        /// </summary>
        public class FeatureCAN : FeatureBase
        {
            /// <summary>
            /// 最大的节点数
            /// </summary>
            private int _NodeNumMax = 4;

            /// <summary>
            /// 当前的节点数
            /// </summary>
            private int _NodeNum = 0;

            /// <summary>
            /// 状态
            /// </summary>
            private CANStates _State = CANStates.Disconnect;


            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureCAN(MotionControllerBase controller)
                : base(controller)
            {
            }

            /// <summary>
            /// 最大的节点数
            /// </summary>
            public int NodeNumMax
            {
                // Upper node limit, 4 by default; NodeNum is not checked against it.
                get { return _NodeNumMax; }
                set { _NodeNumMax = value; }
            }

            /// <summary>
            /// 当前的节点数
            /// </summary>
            public int NodeNum
            {
                // Current node count, 0 until set.
                get { return _NodeNum; }
                set { _NodeNum = value; }
            }

            /// <summary>
            /// 状态
            /// </summary>
            public CANStates State
            {
                // Connection state, Disconnect until set.
                get { return _State; }
                set { _State = value; }
            }
        }

        /// <summary>
        /// CANOpen功能
        /// </summary>
        public class FeatureCANOpen : FeatureBase
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureCANOpen(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// EtherCAT功能
        /// </summary>
        public class FeatureEtherCAT : FeatureBase
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureEtherCAT(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        /// <summary>
        /// RTEX功能
        /// </summary>
        public class FeatureRTEX : FeatureBase
        {
            /// <summary>
            /// 通道数
            /// </summary>
            private int _ChannelNum = 2;

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureRTEX(MotionControllerBase controller)
                : base(controller)
            {
            }

            /// <summary>
            /// 通道数
            /// </summary>
            public int ChannelNum
            {
                // RTEX channel count, 2 by default.
                get { return _ChannelNum; }
                set { _ChannelNum = value; }
            }
        }


        /// <summary>
        /// trace功能
        /// </summary>
        public class FeatureTrace : FeatureBase
        {
            /// <summary>
            /// 轨迹文件类型
            /// </summary>
            public enum TraceFileTypes : int
            {
                /// <summary>
                /// 固定为XYZ三轴
                /// </summary>
                AxisXYZ,
                /// <summary>
                /// 轴数为动态
                /// </summary>
                AxisNumDynamic,
            }

            /// <summary>
            /// trace是否支持自定义信号源
            /// </summary>
            private bool _TraceSourceEnabled = false;

            /// <summary>
            /// 设置trace是否支持自定义信号源
            /// </summary>
            public bool TraceSourceEnabled
            {
                // Whether trace sources can be chosen; false by default.
                get { return _TraceSourceEnabled; }
                set { _TraceSourceEnabled = value; }
            }

            /// <summary>
            /// 轨迹文件类型
            /// </summary>
            private TraceFileTypes _TraceFileType = TraceFileTypes.AxisXYZ;

            /// <summary>
            /// 轨迹文件类型
            /// </summary>
            public TraceFileTypes TraceFileType
            {
                // File layout, AxisXYZ (value 0) by default, AxisNumDynamic (value 1) otherwise.
                get { return _TraceFileType; }
                set { _TraceFileType = value; }
            }

            /// <summary>
            /// 轨迹文件是否包含反馈数据
            /// </summary>
            private bool _TraceFileFeedbackDataEnabled = false;

            /// <summary>
            /// 轨迹文件是否包含反馈数据
            /// </summary>
            public bool TraceFileFeedbackDataEnabled
            {
                // Whether trace files carry feedback position and speed as well, matching the
                // extra fields of TraceFileDataItem.
                get { return _TraceFileFeedbackDataEnabled; }
                set { _TraceFileFeedbackDataEnabled = value; }
            }

            /// <summary>
            /// 轨迹是否支持位置比较
            /// </summary>
            private bool _TracePositionCompareEnabled = false;

            /// <summary>
            /// 轨迹是否支持位置比较
            /// </summary>
            public bool TracePositionCompareEnabled
            {
                // Whether position compare is available during trace.
                get { return _TracePositionCompareEnabled; }
                set { _TracePositionCompareEnabled = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public FeatureTrace(MotionControllerBase controller)
                : base(controller)
            {
            }
        }

        #endregion


        #region 内部类型

        /// <summary>
        /// 轴输入信号
        /// </summary>
        public class AxisIOInStatus
        {
            /// <summary>
            /// 原点
            /// </summary>
            public bool ORG
            {
                // Snapshot of one axis's input signals, filled by ReadAxisIOIn. All twelve flags
                // start false, and the object keeps no link to the axis it came from, so one
                // instance can be reused across reads; a read that fails leaves the earlier values
                // in place.
                get { return _ORG; }
                set { _ORG = value; }
            }

            /// <summary>
            /// 报警
            /// </summary>
            public bool ALM
            {
                get { return _ALM; }
                set { _ALM = value; }
            }

            /// <summary>
            /// 正限
            /// </summary>
            public bool ELP
            {
                get { return _ELP; }
                set { _ELP = value; }
            }

            /// <summary>
            /// 负限
            /// </summary>
            public bool ELN
            {
                get { return _ELN; }
                set { _ELN = value; }
            }

            /// <summary>
            /// 正减速
            /// </summary>
            public bool SLP
            {
                get { return _SLP; }
                set { _SLP = value; }
            }

            /// <summary>
            /// 负减速
            /// </summary>
            public bool SLN
            {
                get { return _SLN; }
                set { _SLN = value; }
            }

            /// <summary>
            /// 减速停止
            /// </summary>
            public bool SD
            {
                get { return _SD; }
                set { _SD = value; }
            }

            /// <summary>
            /// 到位
            /// </summary>
            public bool INP
            {
                get { return _INP; }
                set { _INP = value; }
            }

            /// <summary>
            /// EZ
            /// </summary>
            public bool EZ
            {
                get { return _EZ; }
                set { _EZ = value; }
            }

            /// <summary>
            /// 驱动器就绪
            /// </summary>
            public bool RDY
            {
                get { return _RDY; }
                set { _RDY = value; }
            }

            /// <summary>
            /// 急停
            /// </summary>
            public bool EMG
            {
                get { return _EMG; }
                set { _EMG = value; }
            }

            /// <summary>
            /// 驱动停止
            /// </summary>
            public bool DSTP
            {
                get { return _DSTP; }
                set { _DSTP = value; }
            }

            /// <summary>
            /// Backing fields for the twelve signals; each starts false.
            /// </summary>
            private bool _ORG = false;
            private bool _ALM = false;
            private bool _ELP = false;
            private bool _ELN = false;
            public  bool _SLP = false;
            private bool _SLN = false;
            private bool _SD  = false;
            private bool _INP = false;
            private bool _EZ  = false;
            private bool _RDY = false;
            private bool _EMG = false;
            private bool _DSTP = false;
        }


        /// <summary>
        /// 轴输入信号使能状态
        /// </summary>
        public class AxisIOInEnable
        {
            /// <summary>
            /// 原点
            /// </summary>
            public bool ORG
            {
                // Enable state of the axis inputs, filled by ReadAxisIOInEnabled. It holds eleven
                // flags, the AxisIOInStatus set without DSTP.
                get { return _ORG; }
                set { _ORG = value; }
            }

            /// <summary>
            /// 报警
            /// </summary>
            public bool ALM
            {
                get { return _ALM; }
                set { _ALM = value; }
            }

            /// <summary>
            /// 正限
            /// </summary>
            public bool ELP
            {
                get { return _ELP; }
                set { _ELP = value; }
            }

            /// <summary>
            /// 负限
            /// </summary>
            public bool ELN
            {
                get { return _ELN; }
                set { _ELN = value; }
            }

            /// <summary>
            /// 正减速开关
            /// </summary>
            public bool SLP
            {
                get { return _SLP; }
                set { _SLP = value; }
            }

            /// <summary>
            /// 负减速
            /// </summary>
            public bool SLN
            {
                get { return _SLN; }
                set { _SLN = value; }
            }

            /// <summary>
            /// 减速停止
            /// </summary>
            public bool SD
            {
                get { return _SD; }
                set { _SD = value; }
            }

            /// <summary>
            /// 轴到位
            /// </summary>
            public bool INP
            {
                get { return _INP; }
                set { _INP = value; }
            }

            /// <summary>
            /// EZ
            /// </summary>
            public bool EZ
            {
                get { return _EZ; }
                set { _EZ = value; }
            }

            /// <summary>
            /// 驱动器准备
            /// </summary>
            public bool RDY
            {
                get { return _RDY; }
                set { _RDY = value; }
            }

            /// <summary>
            /// 急停按钮
            /// </summary>
            public bool EMG
            {
                get { return _EMG; }
                set { _EMG = value; }
            }

            /// <summary>
            /// Backing fields for the eleven enable flags, all false at start.
            /// </summary>
            private bool _ORG = false;
            private bool _ALM = false;
            private bool _ELP = false;
            private bool _ELN = false;
            public  bool _SLP = false;
            private bool _SLN = false;
            private bool _SD  = false;
            private bool _INP = false;
            private bool _EZ  = false;
            private bool _RDY = false;
            private bool _EMG = false;
        }


        /// <summary>
        /// 定位运动参数
        /// </summary>
        public class AxisMoveProfile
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
                // Point-move parameters exchanged by GetMoveProfile and SetMoveProfile; every
                // value starts at 0.0 and none is range-checked. FeatureAxis.MoveProfileType says
                // which of them a controller uses.
                get { return _StartSpeed; }
                set { _StartSpeed = value; }
            }

            /// <summary>
            /// 驱动速度
            /// </summary>
            private double _Speed = 0.0;

            /// <summary>
            /// 驱动速度
            /// </summary>
            public double Speed
            {
                get { return _Speed; }
                set { _Speed = value; }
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
                // S-curve smoothing time; FeatureAxis.MoveProfileTypeHas reports whether the
                // controller uses it.
                get { return _SCurve; }
                set { _SCurve = value; }
            }
        }

        /// <summary>
        /// 回零运动参数
        /// </summary>
        public class AxisHomeProfile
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
                // Homing parameters exchanged by GetHomeProfile and SetHomeProfile; the first six
                // mirror AxisMoveProfile and start at 0.0.
                get { return _StartSpeed; }
                set { _StartSpeed = value; }
            }

            /// <summary>
            /// 驱动速度
            /// </summary>
            private double _Speed = 0.0;

            /// <summary>
            /// 驱动速度
            /// </summary>
            public double Speed
            {
                get { return _Speed; }
                set { _Speed = value; }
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
            /// 回零方向
            /// </summary>
            private bool _HomeDir = false;

            /// <summary>
            /// 回零方向
            /// </summary>
            public bool HomeDir
            {
                // Direction as a bool, false at start; which value means which way is left to the
                // implementing class.
                get { return _HomeDir; }
                set { _HomeDir = value; }
            }

            /// <summary>
            /// 回零工作方式
            /// </summary>
            private HomeModes _HomeMode = HomeModes.None;

            /// <summary>
            /// 回零工作方式
            /// </summary>
            public HomeModes HomeMode
            {
                // Homing method, None at start; HomeModeToInt turns it into the controller code,
                // with None mapping to 0 like Once.
                get { return _HomeMode; }
                set { _HomeMode = value; }
            }

            /// <summary>
            /// 回零输入口
            /// </summary>
            private int _HomeModeInput = 0;

            /// <summary>
            /// 回零输入口
            /// </summary>
            public int HomeModeInput
            {
                // Trigger input number for homing, 0 at start; FeatureHome.HomeModeInput says
                // whether an input may replace the origin signal.
                get { return _HomeModeInput; }
                set { _HomeModeInput = value; }
            }

            /// <summary>
            /// 回零速度模式
            /// </summary>
            private HomeSpeedModes _HomeSpeedMode = HomeSpeedModes.HighSpeed;

            /// <summary>
            /// 回零速度模式
            /// </summary>
            public HomeSpeedModes HomeSpeedMode
            {
                // HighSpeed by default; HomeSpeedModeToInt gives 1 for it and 0 for LowSpeed.
                get { return _HomeSpeedMode; }
                set { _HomeSpeedMode = value; }
            }

            /// <summary>
            /// 回零锁存模式位置源
            /// </summary>
            private PositionSources _LatchSource = PositionSources.Cmd;

            /// <summary>
            /// 回零锁存模式位置源
            /// </summary>
            public PositionSources LatchSource
            {
                // Position source latched during homing, command position by default;
                // PositionSourceToInt gives 0 for Cmd and 1 for Encoder.
                get { return _LatchSource; }
                set { _LatchSource = value; }
            }

            /// <summary>
            /// 设置回零位置
            /// </summary>
            private HomeSetPosModes _HomeSetPosMode = HomeSetPosModes.Disable;

            /// <summary>
            /// 设置回零位置
            /// </summary>
            public HomeSetPosModes HomeSetPosMode
            {
                // Whether the position is replaced after homing; Disable by default.
                get { return _HomeSetPosMode; }
                set { _HomeSetPosMode = value; }
            }

            /// <summary>
            /// 要替换的位置
            /// </summary>
            private double _SetHomePos = 0.0;

            /// <summary>
            /// 要替换的位置
            /// </summary>
            public double SetHomePos
            {
                // Position value written when HomeSetPosMode asks for it; 0.0 by default.
                get { return _SetHomePos; }
                set { _SetHomePos = value; }
            }
        }


        /// <summary>
        /// 插补运动参数
        /// </summary>
        public class LinerProfile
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
                // Buffer-wide interpolation parameters exchanged by GetLinerProfile and
                // SetLinerProfile: speeds, acceleration, S-curve, blending, look-ahead, and PWM
                // and DA follow settings. Scalars start at 0 or false and the array members start
                // as null.
                get { return _StartSpeed; }
                set { _StartSpeed = value; }
            }

            /// <summary>
            /// 驱动速度
            /// </summary>
            private double _Speed = 0.0;

            /// <summary>
            /// 驱动速度
            /// </summary>
            public double Speed
            {
                get { return _Speed; }
                set { _Speed = value; }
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
            /// 是否支持光滑过渡
            /// </summary>
            private bool _BlendEnabled = false;

            /// <summary>
            /// 是否支持光滑过渡
            /// </summary>
            public bool BlendEnabled
            {
                // Request for corner blending; FeatureLiner.LinerBufferBlend says whether it is
                // offered.
                get { return _BlendEnabled; }
                set { _BlendEnabled = value; }
            }

            /// <summary>
            /// 前瞻模式
            /// </summary>
            private MotionControllerLookAheadModes _LookAheadMode = MotionControllerLookAheadModes.Mode0;

            /// <summary>
            /// 前瞻模式
            /// </summary>
            public MotionControllerLookAheadModes LookAheadMode
            {
                // Mode0 by default, which is outside FeatureLiner's default supported set of
                // Mode1.
                get { return _LookAheadMode; }
                set { _LookAheadMode = value; }
            }

            /// <summary>
            /// 前瞻段数
            /// </summary>
            private int _LookAheadSegments = 0;

            /// <summary>
            /// 前瞻段数
            /// </summary>
            public int LookAheadSegments
            {
                // Segments considered by look-ahead, 0 at start.
                get { return _LookAheadSegments; }
                set { _LookAheadSegments = value; }
            }

            /// <summary>
            /// 拐角允许误差值
            /// </summary>
            private double _LookAheadTolerance = 0.0;

            /// <summary>
            /// 拐角允许误差值
            /// </summary>
            public double LookAheadTolerance
            {
                // Allowed corner deviation, 0.0 at start.
                get { return _LookAheadTolerance; }
                set { _LookAheadTolerance = value; }
            }

            /// <summary>
            /// 光滑拐角加速度
            /// </summary>
            private double _LookAheadAcc = 0.0;

            /// <summary>
            /// 光滑拐角加速度
            /// </summary>
            public double LookAheadAcc
            {
                // Acceleration for smoothed corners, 0.0 at start.
                get { return _LookAheadAcc; }
                set { _LookAheadAcc = value; }
            }

            /// <summary>
            /// 限制合成速度
            /// </summary>
            private bool _ArcLimit = false;

            /// <summary>
            /// 限制合成速度
            /// </summary>
            public bool ArcLimit
            {
                // Per-buffer switch for the arc limit offered by FeatureLiner.LinerArcLimit.
                get { return _ArcLimit; }
                set { _ArcLimit = value; }
            }

            /// <summary>
            /// PWM1功能有效
            /// </summary>
            private bool _PWMEnable = false;

            /// <summary>
            /// PWM1功能有效
            /// </summary>
            public bool PWMEnable
            {
                // Switch for the PWM follow settings that follow; false by default.
                get { return _PWMEnable; }
                set { _PWMEnable = value; }
            }

            /// <summary>
            /// PWM1输出占空比
            /// </summary>
            private double[] _PWMOnDuty = null;

            /// <summary>
            /// PWM1输出占空比
            /// </summary>
            public double[] PWMOnDuty
            {
                // From here on the PWM and DA members are arrays that stay null until a caller
                // assigns them; nothing in this class allocates them or checks that their lengths
                // agree.
                get { return _PWMOnDuty; }
                set { _PWMOnDuty = value; }
            }

            /// <summary>
            /// PWM1输出关停比
            /// </summary>
            private double[] _PWMOffDuty = null;


            /// <summary>
            /// PWM1输出关停比
            /// </summary>
            public double[] PWMOffDuty
            {
                get { return _PWMOffDuty; }
                set { _PWMOffDuty = value; }
            }

            /// <summary>
            /// PWM1输出频率
            /// </summary>
            private double[] _PWMFre = null;

            /// <summary>
            /// PWM1输出频率
            /// </summary>
            public double[] PWMFre
            {
                get { return _PWMFre; }
                set { _PWMFre = value; }
            }

            /// <summary>
            /// PWM1速度跟随模式
            /// </summary>
            private PWMFollowModes[] _PWMFollowMode = null;

            /// <summary>
            /// PWM1速度跟随模式
            /// </summary>
            public PWMFollowModes[] PWMFollowMode
            {
                // One follow mode per element; PWMFollowModeToInt converts each, and an unknown
                // code read back becomes NoFollow.
                get { return _PWMFollowMode; }
                set { _PWMFollowMode = value; }
            }

            /// <summary>
            /// PWM1速度跟随最大值
            /// </summary>
            private double[] _PWMFollowMaxVel = null;

            /// <summary>
            /// PWM1速度跟随最大值
            /// </summary>
            public double[] PWMFollowMaxVel
            {
                get { return _PWMFollowMaxVel; }
                set { _PWMFollowMaxVel = value; }
            }

            /// <summary>
            /// PWM1占空比最小值
            /// </summary>
            private double[] _PWMFollowDuty = null;

            /// <summary>
            /// PWM1占空比最小值
            /// </summary>
            public double[] PWMFollowDuty
            {
                get { return _PWMFollowDuty; }
                set { _PWMFollowDuty = value; }
            }

            /// <summary>
            /// PWM1频率最小值
            /// </summary>
            private double[] _PWMFollowFre = null;

            /// <summary>
            /// PWM1频率最小值
            /// </summary>
            public double[] PWMFollowFre
            {
                get { return _PWMFollowFre; }
                set { _PWMFollowFre = value; }
            }

            /// <summary>
            /// DA编码器有效
            /// </summary>
            private bool[] _DAEncoderEnabled = null;

            /// <summary>
            /// DA编码器有效
            /// </summary>
            public bool[] DAEncoderEnabled
            {
                // DA follow switches as a bool array, null by default like the other arrays.
                get { return _DAEncoderEnabled; }
                set { _DAEncoderEnabled = value; }
            }

            /// <summary>
            /// 跟随的最大速度
            /// </summary>
            public double[] _DAMaxVel = null;

            /// <summary>
            /// 跟随的最大速度
            /// </summary>
            public double[] DAMaxVel
            {
                get { return _DAMaxVel; }
                set { _DAMaxVel = value; }
            }

            /// <summary>
            /// DA最大输出值
            /// </summary>
            private double[] _DAMaxValue = null;

            /// <summary>
            /// DA最大输出值
            /// </summary>
            public double[] DAMaxValue
            {
                get { return _DAMaxValue; }
                set { _DAMaxValue = value; }
            }

            /// <summary>
            /// DA加速度偏移量
            /// </summary>
            private double[] _DAAccOffset = null;

            /// <summary>
            /// DA加速度偏移量
            /// </summary>
            public double[] DAAccOffset
            {
                get { return _DAAccOffset; }
                set { _DAAccOffset = value; }
            }

            /// <summary>
            /// DA减速度偏移量
            /// </summary>
            private double[] _DADecOffset = null;


            /// <summary>
            /// DA减速度偏移量
            /// </summary>
            public double[] DADecOffset
            {
                get { return _DADecOffset; }
                set { _DADecOffset = value; }
            }

            /// <summary>
            /// DA加速度转换距离
            /// </summary>
            private double[] _DAAccDist = null;

            /// <summary>
            /// DA加速度转换距离
            /// </summary>
            public double[] DAAccDist
            {
                get { return _DAAccDist; }
                set { _DAAccDist = value; }
            }

            /// <summary>
            /// DA减速距离
            /// </summary>
            private double[] _DADecDist = null;

            /// <summary>
            /// DA减速距离
            /// </summary>
            public double[] DADecDist
            {
                get { return _DADecDist; }
                set { _DADecDist = value; }
            }
        }

        /// <summary>
        /// 轨迹详细数据集合
        /// </summary>
        public class TraceFileDataCollection : System.Collections.CollectionBase
        {
            /// <summary>
            /// 获取指定数据项
            /// </summary>
            public TraceFileDataItem this[int index]
            {
                // Typed view over CollectionBase; the as-cast yields null for an entry of another
                // type instead of throwing, and an index out of range throws from the inner list.
                get { return InnerList[index] as TraceFileDataItem; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public TraceFileDataCollection()
            {
            }

            /// <summary>
            /// 添加新数据项
            /// </summary>
            public int Add(TraceFileDataItem item)
            {
                // Returns the new item's position, 0 for the first add; null items are accepted.
                return InnerList.Add(item);
            }
        }

        /// <summary>
        /// 轴轨迹详细数据项
        /// </summary>
        public class TraceFileDataItem
        {
            /// <summary>
            /// 时间戳
            /// </summary>
            private double _Time = 0.0;

            /// <summary>
            /// 时间戳
            /// </summary>
            public double Time
            {
                // One trace sample: time, command position and speed, and optionally feedback
                // position and speed, all 0.0 until set.
                get { return _Time; }
                set { _Time = value; }
            }

            /// <summary>
            /// 位置
            /// </summary>
            private double _Pos = 0.0;

            /// <summary>
            /// 位置
            /// </summary>
            public double Pos
            {
                get { return _Pos; }
                set { _Pos = value; }
            }

            /// <summary>
            /// 速度
            /// </summary>
            private double _Speed = 0.0;

            /// <summary>
            /// 速度
            /// </summary>
            public double Speed
            {
                get { return _Speed; }
                set { _Speed = value; }
            }

            /// <summary>
            /// 反馈位置
            /// </summary>
            private double _FeedbackPos = 0.0;

            /// <summary>
            /// 反馈位置
            /// </summary>
            public double FeedbackPos
            {
                get { return _FeedbackPos; }
                set { _FeedbackPos = value; }
            }

            /// <summary>
            /// 反馈速度
            /// </summary>
            private double _FeedbackSpeed = 0.0;

            /// <summary>
            /// 反馈速度
            /// </summary>
            public double FeedbackSpeed
            {
                get { return _FeedbackSpeed; }
                set { _FeedbackSpeed = value; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public TraceFileDataItem(double time, double pos, double speed)
            {
                // Sets the three command values; the feedback values stay 0.0.
                _Time = time;
                _Pos = pos;
                _Speed = speed;
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public TraceFileDataItem(double time, double pos, double speed, double feedbackpos, double feedbackspeed)
                : this(time, pos, speed)
            {
                // Runs the three-argument constructor first, then adds the feedback values.
                _FeedbackPos = feedbackpos;
                _FeedbackSpeed = feedbackspeed;
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public TraceFileDataItem()
            {
            }
        }

        /// <summary>
        /// RTEX日志数据集合
        /// </summary>
        public class RTEXLogDataCollection : System.Collections.CollectionBase
        {
            /// <summary>
            /// 获取指定数据项
            /// </summary>
            public RTEXLogDataItem this[int index]
            {
                // Typed view over CollectionBase for RTEX log frames; an entry of another type
                // reads as null.
                get { return InnerList[index] as RTEXLogDataItem; }
            }

            /// <summary>
            /// 构造函数
            /// </summary>
            public RTEXLogDataCollection()
            {
            }

            /// <summary>
            /// 添加新数据项
            /// </summary>
            public void Add(RTEXLogDataItem item)
            {
                // Unlike TraceFileDataCollection.Add this one returns no index.
                InnerList.Add(item);
            }
        }

        /// <summary>
        /// RTEX日志数据项
        /// </summary>
        public class RTEXLogDataItem
        {
            /// <summary>
            /// Each item owns two 16-byte buffers created with it.
            /// </summary>
            private byte[] _RX = new byte[16];
            public  byte[] _TX = new byte[16];

            /// <summary>
            /// Returns the buffer itself, not a copy, so filling it in place updates the item.
            /// </summary>
            public byte[] RX
            {
                get { return _RX; }
            }

            /// <summary>
            /// Same for the transmit buffer: the array is returned by reference.
            /// </summary>
            public byte[] TX
            {
                get { return _TX; }
            }
        }

        #endregion
    }
}
