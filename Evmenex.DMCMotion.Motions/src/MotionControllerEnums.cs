/*
 * Defines the enums shared by the controller classes: call results, card type codes, and the
 * modes, states and signal masks that the card methods convert to and from the driver's numbers.
 * Many enums give one value several names, so every alias compares equal to its target and
 * converts to the same number. Enums marked Flags give each member its own bit so masks combine
 * with |, and HomeModes and LinerActions use a long base because their bits go past bit 31. Where
 * a card method casts a raw driver number straight to an enum or switches on it, the member values
 * must keep matching those numbers.
 */
using System;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 运动控制器调用结果
    /// </summary>
    /// <remarks>
    /// The card code returns Success, Error, NoSupport and NoConnect. The other names are the
    /// spellings the windows use for the same results, so they share those values.
    /// </remarks>
    public enum MotionControllerResult
    {
        /// <summary>
        /// Each alias shares its target's value, so a switch cannot list both Success and OK as
        /// cases because the compiler rejects the duplicate label, and ToString may print either
        /// name.
        /// </summary>
        Success = 0,
        OK = Success,
        ResultSuccess = Success,
        Error = 1,
        ERR = Error,
        Fail = Error,
        Failed = Error,
        Failed_Others = Error,
        NoSupport = 2,
        NotSupported = NoSupport,
        FunctionIsNoSupported = NoSupport,
        NoConnect = 3,
        Disconnect = NoConnect,
        // Initial values only, before any call has answered.
        None = -1,
        ResultUnknown = None,
        /// <summary>
        /// Accept and Prefetch have values of their own and are not aliases of any other member.
        /// </summary>
        Accept = 4,
        Prefetch = 5,
    }

    /// <summary>
    /// 控制卡型号(值为卡类型编码)
    /// </summary>
    public enum MotionControllerType
    {
        DMC2420 = 0x2420,
        DMC2421 = 0x2421,
        DMC3400 = 0x3400,
        DMC3410 = 0x3410,
        DMC5400 = 0x5400,
        DMC5600 = 0x5600,
        /// <summary>
        /// DMCR3032 and DMCR5032 are larger than 0xFFFF, so unlike the other codes they do not fit
        /// in a ushort.
        /// </summary>
        DMCR3032 = 0x23032,
        DMCR5032 = 0x25032,
    }

    /// <summary>
    /// 位置源
    /// </summary>
    public enum PositionSources
    {
        /// <summary>
        /// SetHomeProfile sends a true capture flag only when LatchSource is Encoder, so None is
        /// sent the same way as Cmd.
        /// </summary>
        None = -1,
        /// <summary>指令位置</summary>
        Cmd = 0,
        Command = Cmd,
        CmdPos = Cmd,
        CommandPos = Cmd,
        Profiles = Cmd,
        Position = Cmd,
        /// <summary>反馈位置</summary>
        Encoder = 1,
        Actual = Encoder,
        Real = Encoder,
        Ref = Encoder,
        Feedback = Encoder,
        FbkPos = Encoder,
        EncoderPos = Encoder,
    }

    /// <summary>
    /// 锁存方式
    /// </summary>
    [Flags]
    public enum LatchModes
    {
        /// <summary>
        /// Single, Together, Continuous, DelayStop and Pulse each hold one bit, so they can be
        /// combined; a mask of 5 is Single|Continuous.
        /// </summary>
        None = 0,
        Null = None,
        /// <summary>单次锁存</summary>
        Single = 1,
        HIGH_LATCH = Single,
        TimerValue = Single,
        ExitedLatch = Single,
        Together = 2,
        ALWAYS_LATCH = Together,
        SoftwareMark = Together,
        /// <summary>连续锁存</summary>
        Continuous = 4,
        HIGH_LATCH_EX = Continuous,
        CurveValue = Continuous,
        DelayStop = 8,
        HIGH_LATCH_EX2 = DelayStop,
        Pulse = 16,
    }

    /// <summary>
    /// 锁存触发沿
    /// </summary>
    public enum LatchLogics
    {
        /// <summary>
        /// This enum is not Flags, so Both is its own value 2 and not Down|Up.
        /// </summary>
        Down = 0,
        Up = 1,
        RisingEdge = Up,
        Both = 2,
    }

    /// <summary>
    /// 回零方式
    /// </summary>
    [Flags]
    public enum HomeModes : long
    {
        /// <summary>
        /// The long base is needed because Positive is 1L &lt;&lt; 31, which is 2147483648 and one
        /// past int.MaxValue, and IOFalling reaches 1L &lt;&lt; 36. Outside EtherCAT,
        /// SetHomeProfile passes a HomeMode through HomeModeToInt before sending it; under EtherCAT
        /// the raw HomeModeInput number is sent and this enum is not used.
        /// </summary>
        None = 0,
        Once = 1L << 0,
        OnceBack = 1L << 1,
        Twice = 1L << 2,
        OnceEZ = 1L << 3,
        EZ = 1L << 4,
        OnceBackEZ = 1L << 5,
        HomeLatch = 1L << 6,
        HomeEZLatch = 1L << 7,
        EZLatch = 1L << 8,
        HomeBackEZLatch = 1L << 9,
        TwiceHomeLatch = 1L << 10,
        ELOnce = 1L << 11,
        ELBack = 1L << 12,
        ELTwice = 1L << 13,
        ELBackEZ = 1L << 14,
        ELEZ = 1L << 15,
        HomeModeEL = 1L << 16,
        HomeModeORG = 1L << 17,
        HomeModeLH = 1L << 18,
        HomeModeLHEL = 1L << 19,
        HomeModeLHORG = 1L << 20,
        HomeModeEZERO = 1L << 21,
        HomeModeELEZERO = 1L << 22,
        HomeModeORGEZERO = 1L << 23,
        HomeModeORGEL = 1L << 24,
        HomeModeCurrent = 1L << 25,
        SELF = 1L << 26,
        Encoder = 1L << 27,
        Singal = 1L << 28,
        HomeSwitch = 1L << 29,
        Negative = 1L << 30,
        Positive = 1L << 31,
        IndexMobil = 1L << 32,
        ELIndex = 1L << 33,
        SLIndex = 1L << 34,
        IORising = 1L << 35,
        IOFalling = 1L << 36,
    }

    /// <summary>
    /// 回零速度模式
    /// </summary>
    public enum HomeSpeedModes
    {
        /// <summary>
        /// GetHomeProfile maps a card speed mode of 0 to LowSpeed and any other value to HighSpeed,
        /// and SetHomeProfile sends 1 only for HighSpeed, so None and LowSpeed are both sent as 0.
        /// </summary>
        None = -1,
        LowSpeed = 0,
        One = LowSpeed,
        HighSpeed = 1,
        Two = HighSpeed,
    }

    /// <summary>
    /// 回零结果
    /// </summary>
    public enum HomeResult
    {
        /// <summary>
        /// GetHomeResult sets Error when the card reports 0 and Success for any nonzero value, so
        /// these numbers are not the card's own codes.
        /// </summary>
        Success = 0,
        Error = 1,
    }

    /// <summary>
    /// 回零后位置设置方式
    /// </summary>
    public enum HomeSetPosModes
    {
        Disable = 0,
    }

    /// <summary>
    /// 手轮模式
    /// </summary>
    [Flags]
    public enum HandwheelModes
    {
        None = 0,
        AB = 1,
        PulseDir = 2,
        DoublePulse = 4,
    }

    /// <summary>
    /// 手轮通道类型
    /// </summary>
    public enum HandwheelChannelTypes
    {
        Low = 0,
        High = 1,
    }

    /// <summary>
    /// 编码器计数方式
    /// </summary>
    public enum EncodeModes
    {
        /// <summary>
        /// SetEncoderModeEx sends the pairs (0,1), (1,1), (1,2) and (1,4) for PulseDir, ABx1, ABx2
        /// and ABx4, and returns NoSupport for CWCCW. GetEncoderModeEx reads format 1 with an
        /// unrecognised multiplier, such as 3, as ABx4.
        /// </summary>
        None = 0,
        Null = None,
        PulseDir = 1,
        ABx1 = 2,
        ABx2 = 3,
        ABx4 = 4,
        CWCCW = 5,
    }

    /// <summary>
    /// 脉冲输出方式(值为驱动的模式号)
    /// </summary>
    public enum PulseModes
    {
        PulseHighDirHigh = 0,
        PulseLowDirHigh = 1,
        PulseHighDirLow = 2,
        PulseLowDirLow = 3,
        DoublePulseHigh = 4,
        DoublePulseLow = 5,
    }

    /// <summary>
    /// 比较动作
    /// </summary>
    [Flags]
    public enum CompareActions
    {
        /// <summary>
        /// The bits run from 0 to 19, so any combination fits in an int;
        /// ActionIOOn|ActionIOPulse1ms is 1 + 32 = 33.
        /// </summary>
        None = 0,
        ActionIOOn = 1 << 0,
        ActionIOOff = 1 << 1,
        ActionIOToggle = 1 << 2,
        ActionIOPulse100us = 1 << 3,
        ActionIOPulse500us = 1 << 4,
        ActionIOPulse1ms = 1 << 5,
        ActionIOPulse10ms = 1 << 6,
        ActionIOPulse100ms = 1 << 7,
        ActionAxisSpeed = 1 << 8,
        ActionAxisRun = 1 << 9,
        ActionAxisStop = 1 << 10,
        ActionPwm1 = 1 << 11,
        START = 1 << 12,
        STOP = 1 << 13,
        CLEAR = 1 << 14,
        PULSEMODE = 1 << 15,
        LEVELMODE = 1 << 16,
        MovePos = 1 << 17,
        CaptureMark = 1 << 18,
        CaptureOfflineDataFixedFilterTime = 1 << 19,
    }

    /// <summary>
    /// 高速比较模式(值为驱动的模式号)
    /// </summary>
    public enum CompareHModes
    {
        /// <summary>
        /// ExtCompare is an alias of Disabled and so also has the value 0; PointTable and
        /// PointLiner likewise share the values 4 and 5 of Queue and Linear.
        /// </summary>
        Disabled = 0,
        ExtCompare = Disabled,
        Equal = 1,
        EqualCurrent = Equal,
        Less = 2,
        EqualNegative = Less,
        Greater = 3,
        EqualPositive = Greater,
        Queue = 4,
        PointTable = Queue,
        Linear = 5,
        PointLiner = Linear,
    }

    /// <summary>
    /// 插补模式
    /// </summary>
    [Flags]
    public enum LinerModes
    {
        /// <summary>
        /// The liner methods compare LinerMode with == against Single and Buffer, so even though
        /// this is a Flags enum, a combined value such as Single|Buffer (3) matches neither test.
        /// </summary>
        None = 0,
        /// <summary>单段插补</summary>
        Single = 1,
        Profile = Single,
        /// <summary>连续插补</summary>
        Buffer = 2,
        MassLinear = Buffer,
        Circle = 4,
    }

    /// <summary>
    /// 插补类型
    /// </summary>
    [Flags]
    public enum LinerTypes
    {
        /// <summary>
        /// Line through Ellipse take bits 0 to 18, and masks such as LinerFeature.LinerSingleTypes
        /// hold combinations of them.
        /// </summary>
        None = 0,
        Line = 1 << 0,
        ArcCenter = 1 << 1,
        ArcRadius = 1 << 2,
        Arc3Points = 1 << 3,
        Move = 1 << 4,
        Home = 1 << 5,
        END = 1 << 6,
        User1 = 1 << 7,
        User2 = 1 << 8,
        User3 = 1 << 9,
        User4 = 1 << 10,
        User5 = 1 << 11,
        User6 = 1 << 12,
        User7 = 1 << 13,
        Action = 1 << 14,
        Arc = 1 << 15,
        Arc23Point = 1 << 16,
        ArcCenterOffset3 = 1 << 17,
        Ellipse = 1 << 18,
    }

    /// <summary>
    /// 插补缓冲区动作
    /// </summary>
    [Flags]
    public enum LinerActions : long
    {
        /// <summary>
        /// SetSmooth (1L &lt;&lt; 32) and SetVel (1L &lt;&lt; 33) do not fit in an int, so masks of
        /// these actions must be held in a long. GetLinerProfile reads the DA follow settings only
        /// when the buffer action mask includes DA.
        /// </summary>
        None = 0,
        Delay = 1L << 0,
        WaitInput = 1L << 1,
        InputIO = WaitInput,
        StartDelayOutput = 1L << 2,
        OutputIO_DL = StartDelayOutput,
        EndDelayOutput = 1L << 3,
        OutputIO_DZ = EndDelayOutput,
        EndAheadOutput = 1L << 4,
        OutputIO_DN = EndAheadOutput,
        Output = 1L << 5,
        OutputIO_Dynamic = Output,
        ClearIOAction = 1L << 6,
        StartDelayPWM = 1L << 7,
        Pwm_DL = StartDelayPWM,
        EndAheadPWM = 1L << 8,
        Pwm_DN = EndAheadPWM,
        PWM = 1L << 9,
        PwmFreqOut = PWM,
        DA = 1L << 10,
        DaBind = DA,
        ChangeSpeed = 1L << 11,
        LinerClear = 1L << 12,
        LinerClearAll = 1L << 13,
        LinerStop = 1L << 14,
        LinerDecStop = 1L << 15,
        LinerPause = 1L << 16,
        LinerResume = 1L << 17,
        MoveLin = 1L << 18,
        MoveCirR = 1L << 19,
        MoveArc = 1L << 20,
        MoveCirCenter = 1L << 21,
        MoveConti = 1L << 22,
        DelayPulse = 1L << 23,
        DelayTime = 1L << 24,
        IOBitOut = 1L << 25,
        OutputSync = 1L << 26,
        SetCrc = 1L << 27,
        SetDec = 1L << 28,
        SetEquiv = 1L << 29,
        SetEsr = 1L << 30,
        SetOp = 1L << 31,
        SetSmooth = 1L << 32,
        SetVel = 1L << 33,
    }

    /// <summary>
    /// 连续插补缓冲区状态(0~4为驱动的状态号)
    /// </summary>
    public enum LinerBufferStates
    {
        // Initial value only, before a state is read.
        All = -1,
        /// <summary>
        /// LinerGetBufferState maps card codes 0 to 4 to Running through Idle and casts any other
        /// code directly, so a code of 5 arrives as Error and a code such as 7 arrives as an
        /// unnamed value.
        /// </summary>
        Running = 0,
        Pause = 1,
        Stop = 2,
        Stopped = Stop,
        Unrun = 3,
        Idle = 4,
        Error = 5,
    }

    /// <summary>
    /// 插补运行状态
    /// </summary>
    public enum LinerStates
    {
        /// <summary>
        /// LinerGetState casts 2 when the card's done flag is 0 and 1 otherwise, so Running must
        /// stay 2 and Stop must stay 1. No member has the value 0, so default(LinerStates) has no
        /// name.
        /// </summary>
        Stop = 1,
        Running = 2,
    }

    /// <summary>
    /// 时间或距离(0时间,1距离)
    /// </summary>
    public enum TimeDist
    {
        Time = 0,
        Dist = 1,
    }

    /// <summary>
    /// 轴运行模式(值为驱动的模式号)
    /// </summary>
    public enum AxisRunModes
    {
        /// <summary>
        /// GetAxisRunMode maps card codes 0 to 14 to these members one for one; a code above 14
        /// leaves the caller's value unchanged.
        /// </summary>
        Idle = 0,
        PMove = 1,
        VMove = 2,
        HMove = 3,
        Handwheel = 4,
        Ptt_Pts = 5,
        Pvt_Pvts = 6,
        Gear = 7,
        Cam = 8,
        Line = 9,
        Continue = 10,
        Stoping = 11,
        Limit = 12,
        PP = 13,
        Gantry = 14,
    }

    /// <summary>
    /// EtherCAT轴运行模式
    /// </summary>
    public enum EtherCATAxisRunModes
    {
        PP = 1,
        CSP = 8,
    }

    /// <summary>
    /// IO计数方式
    /// </summary>
    public enum IOCountModes
    {
        Disable = 0,
        RisingEdge = 1,
        FallingEdge = 2,
    }

    /// <summary>
    /// AD输入模式
    /// </summary>
    public enum ADModes
    {
        Voltage = 0,
        AD_V0_5V = Voltage,
        Current = 1,
    }

    /// <summary>
    /// PWM跟随模式
    /// </summary>
    public enum PWMFollowModes
    {
        /// <summary>
        /// GetLinerProfile fills the follow duty and frequency only for FollowDuty and FollowFre,
        /// swapping which of the card's two values goes where; for the three NoFollow modes both
        /// entries stay 0.
        /// </summary>
        NoFollow = 0,
        NoFollowLow = 1,
        NoFollowHigh = 2,
        FollowDuty = 3,
        FollowFre = 4,
    }

    /// <summary>
    /// CAN波特率(值为驱动的波特率序号)
    /// </summary>
    public enum CANBaudRates
    {
        R1000K = 0,
        BaudRate_1000Kbps = R1000K,
        R800K = 1,
        BaudRate_800Kbps = R800K,
        R500K = 2,
        BaudRate_500Kbps = R500K,
        R250K = 3,
        BaudRate_250Kbps = R250K,
        R125K = 4,
        BaudRate_125Kbps = R125K,
        R100K = 5,
        BaudRate_100Kbps = R100K,
    }

    /// <summary>
    /// CAN连接状态(值为驱动的状态号)
    /// </summary>
    public enum CANStates
    {
        /// <summary>
        /// Disconnect, Connect and Error are 0, 1 and 2, and every other name is an alias of one of
        /// them.
        /// </summary>
        Disconnect = 0,
        NoConnect = Disconnect,
        Connect = 1,
        Norm = Connect,
        OP = Connect,
        Error = 2,
        Fault = Error,
        Abormal = Error,
    }

    /// <summary>
    /// 轨迹数据源
    /// </summary>
    public enum TraceFileSources
    {
        Cmd = 0,
        Enc = 1,
        Both = 2,
    }

    /// <summary>
    /// RTEX从站信息类型
    /// </summary>
    public enum RTEXSalveInfoTypes
    {
        Vendor = 0,
        Type = 1,
        Name = 2,
        Version = 3,
    }

    /// <summary>
    /// 总线轴状态机(值为驱动的状态号)
    /// </summary>
    public enum MotionControllerAxisStateMachines
    {
        NOT_READY_SWITCH_ON = 0,
        SWITCH_ON_DISABLE = 1,
        READ_TO_SWITCH_ON = 2,
        SWITCH_ON = 3,
        OP_ENABLE = 4,
        QUICK_STOP = 5,
        FAULT_ACTIVE = 6,
        FAULT = 7,
        HomeDone = 8,
    }

    /// <summary>
    /// 轴类型
    /// </summary>
    public enum MotionControllerAxisTypes
    {
        /// <summary>
        /// These values are not the bits of MotionControllerSetAxisTypes. EtherCAT is 1 here but 2
        /// there, so converting between the two needs a mapping rather than a cast.
        /// </summary>
        Virtual = 0,
        EtherCAT = 1,
        CANOpen = 2,
        Pulse = 3,
        Unknown = 4,
    }

    /// <summary>
    /// 设置项适用的轴类型
    /// </summary>
    [Flags]
    public enum MotionControllerSetAxisTypes
    {
        None = 0,
        Pulse = 1,
        EtherCAT = 2,
        CANOpen = 4,
        Virtual = 8,
    }

    /// <summary>
    /// 轴输入信号类型
    /// </summary>
    [Flags]
    public enum MotionControllerAxisIOInStatusTypes
    {
        None = 0,
        /// <summary>
        /// The signal flags ALM through SLN take bits 0 to 9, and the IO setting flags from
        /// IORevers onward take bits 12 to 28, so a mask of the eight signals ALM to LTC is 255.
        /// </summary>
        ALM = 1 << 0,
        ALARM = ALM,
        AlmOn = ALM,
        InStatusALM = ALM,
        PEL = 1 << 1,
        ELP = PEL,
        LimPEL = PEL,
        PelOn = PEL,
        InStatusEL1 = PEL,
        MEL = 1 << 2,
        ELN = MEL,
        LimNEL = MEL,
        MelOn = MEL,
        InStatusEL2 = MEL,
        ORG = 1 << 3,
        HOME = ORG,
        OrgOn = ORG,
        InStatusORG = ORG,
        EZ = 1 << 4,
        INP = 1 << 5,
        InStatusINP = INP,
        ERC = 1 << 6,
        LTC = 1 << 7,
        LtcOn = LTC,
        InStatusLTC = LTC,
        SLP = 1 << 8,
        SLN = 1 << 9,
        InStatusEMG = 1 << 10,
        InStatusDSTP = 1 << 11,
        SD = InStatusDSTP,
        IORevers = 1 << 12,
        IOReversEnabled = 1 << 13,
        IOLimitElEnabled = 1 << 14,
        IOLimitELInPolarity = 1 << 15,
        IOLimitELReversEnabled = 1 << 16,
        IOLimitElStopping = 1 << 17,
        IOLimitELTips = 1 << 18,
        IOLimitSLEnabled = 1 << 19,
        IOLimitSLInPolarity = 1 << 20,
        IOLimitSLReversEnabled = 1 << 21,
        IOLimitSLStopping = 1 << 22,
        IOLimitSLTips = 1 << 23,
        IOOriginEnabled = 1 << 24,
        IOStop = 1 << 25,
        IOStopInPolarity = 1 << 26,
        IOStopReversEnabled = 1 << 27,
        IOStopTips = 1 << 28,
    }

    /// <summary>
    /// 轴输出信号类型
    /// </summary>
    [Flags]
    public enum MotionControllerAxisIOOutStatusTypes
    {
        None = 0,
        ERC = 1,
        OutStatusERC = ERC,
        SEVON = 2,
        OutStatusRDY = 4,
    }

    /// <summary>
    /// 轴属性
    /// </summary>
    /// <remarks>
    /// Holds the axis capability flags of the card classes and, from bit 16 on, the state columns
    /// the axis state panel of the windows shows.
    /// </remarks>
    [Flags]
    public enum MotionControllerAxisProperty
    {
        /// <summary>
        /// The capability flags end at bit 14 and the state columns start at bit 16, so no member
        /// uses bit 15.
        /// </summary>
        None = 0,
        Logic = 1 << 0,
        Pulse = 1 << 1,
        Level1 = 1 << 2,
        Level2 = 1 << 3,
        AccIncLimit = 1 << 4,
        DecCalculate = 1 << 5,
        System = 1 << 6,
        CanModifyAcc = 1 << 7,
        CanModifyAcc2 = 1 << 8,
        CanModifyDec = 1 << 9,
        CanModifyFactor = 1 << 10,
        CanModifyModulus = 1 << 11,
        CanModifyOffset = 1 << 12,
        CanModifyRevers = 1 << 13,
        IsAngle = 1 << 14,
        /// <summary>指令位置</summary>
        CmdPosition = 1 << 16,
        MPos = CmdPosition,
        /// <summary>反馈位置</summary>
        Position = 1 << 17,
        EPos = Position,
        Pos = Position,
        PrfVelocity = 1 << 18,
        Velocity = 1 << 19,
        Vel = Velocity,
        Speed = Velocity,
        EncVelocity = 1 << 20,
        AxisMotionStatus = 1 << 21,
        MoveState = AxisMotionStatus,
        AxisErrorCode = 1 << 22,
        ErrCode = AxisErrorCode,
        AxisState = 1 << 23,
        Torque = 1 << 24,
        VSpeed = 1 << 25,
        CSpeed = 1 << 26,
        Max = 1 << 27,
        Min = 1 << 28,
        /// <summary>
        /// Default is 65536 + 131072 + 524288 + 2097152 = 2818048, the bits of CmdPosition,
        /// Position, Velocity and AxisMotionStatus.
        /// </summary>
        Default = CmdPosition | Position | Velocity | AxisMotionStatus,
    }

    /// <summary>
    /// 位置模式
    /// </summary>
    [Flags]
    public enum MotionControllerPositionModes
    {
        /// <summary>
        /// The axis methods test Unit before Pulse, so a mask of 3 takes the unit calls, and a mask
        /// of 0 makes them return NoSupport.
        /// </summary>
        None = 0,
        Pulse = 1,
        Unit = 2,
    }

    /// <summary>
    /// 加速度设置方式
    /// </summary>
    [Flags]
    public enum MotionControllerAccSetTypes
    {
        None = 0,
        Value = 1,
        Time = 2,
    }

    /// <summary>
    /// 运动参数类型
    /// </summary>
    [Flags]
    public enum MotionControllerMoveProfileTypes
    {
        /// <summary>
        /// No member has the value 0, so an empty mask has no name.
        /// </summary>
        StartSpeed = 1,
        Speed = 2,
        EndSpeed = 4,
        Acc = 8,
        Dec = 16,
    }

    /// <summary>
    /// 回零参数类型
    /// </summary>
    [Flags]
    public enum MotionControllerHomeProfileTypes
    {
        StartSpeed = 1,
        Speed = 2,
        EndSpeed = 4,
        Acc = 8,
        Dec = 16,
        SpeedUnit = 32,
        AccUnit = 64,
    }

    /// <summary>
    /// 插补参数类型
    /// </summary>
    [Flags]
    public enum MotionControllerLinerProfileTypes
    {
        StartSpeed = 1,
        Speed = 2,
        EndSpeed = 4,
        Acc = 8,
        Dec = 16,
        SCurve = 32,
        SpeedUnit = 64,
        AccUnit = 128,
        Tor = 256,
    }

    /// <summary>
    /// 前瞻模式(0关闭,1开启为驱动的前瞻模式号)
    /// </summary>
    [Flags]
    public enum MotionControllerLookAheadModes
    {
        /// <summary>
        /// GetLinerProfile casts the card's look-ahead mode straight to this type, so a card value
        /// of 3 reads as Mode1|STime and 0 reads as Mode0.
        /// </summary>
        Mode0 = 0,
        Disenable = Mode0,
        Mode1 = 1,
        MassLinear = Mode1,
        STime = 2,
        SpeedRate = 4,
    }

    /// <summary>
    /// 急停方式
    /// </summary>
    public enum MotionControllerEmgTypes
    {
        OnlyOne = 0,
        Axis = 1,
    }

    /// <summary>
    /// 硬限位使能(值为驱动的模式号)
    /// </summary>
    public enum MotionControllerELEnableTypes
    {
        ELPDisabled_ELNDisalbed = 0,
        ELPEnabled_ELNEnabled = 1,
        ELPDisabled_ELNEnabled = 2,
        ELPEnalbled_ELNDisabled = 3,
    }

    /// <summary>
    /// 硬限位有效电平(值为驱动的模式号)
    /// </summary>
    public enum MotionControllerELLogicTypes
    {
        ELPLow_ELNLow = 0,
        ELPHigh_ELNHigh = 1,
        ELPLow_ELNHigh = 2,
        ELPHigh_ELNLow = 3,
    }

    /// <summary>
    /// 硬限位停止方式(值为驱动的模式号)
    /// </summary>
    public enum MotionControllerELStopTypes
    {
        ELPImmed_ELNImmed = 0,
        ELPSlow_ELNSlow = 1,
        ELPImmed_ELNSlow = 2,
        ELPSlow_ELNImmed = 3,
    }

    /// <summary>
    /// 设置项分类
    /// </summary>
    public enum MotionControllerSetTypes
    {
        Axis = 0,
        Liner = 1,
        Other = 2,
    }

    /// <summary>
    /// 设置项编辑方式
    /// </summary>
    public enum MotionControllerSetEditTypes
    {
        /// <summary>
        /// The members after None take consecutive values by position, so Bool is 1 and ELStopType
        /// is 20; inserting a name in the middle shifts every value after it.
        /// </summary>
        None = 0,
        Bool,
        Int,
        Double,
        String,
        Direction,
        HomeMode,
        HomeModeEx,
        PulseMode,
        EncodeMode,
        HandMode,
        HomeSpeedMode,
        IOIn,
        IOOut,
        AxisIOInMap,
        IOLogic,
        StopMode,
        PositionSource,
        ELEnableType,
        ELLogicType,
        ELStopType,
    }
}
