namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 属性的编辑方式，决定MotionControllerPropertySetPanel中单元格的编辑控件
    /// </summary>
    public enum PropertyEditTypes
    {
        /// <summary>只显示</summary>
        None,
        /// <summary>勾选(bool)</summary>
        Bool,
        /// <summary>整数，限定在MinValue与MaxValue之间</summary>
        Int,
        /// <summary>小数，限定在MinValue与MaxValue之间</summary>
        Double,
        /// <summary>方向(bool，true为正方向)</summary>
        Direction,
        /// <summary>回零方式(HomeModes)</summary>
        HomeMode,
        /// <summary>总线回零方式(整数)</summary>
        HomeModeEx,
        /// <summary>回零速度模式(HomeSpeedModes)</summary>
        HomeSpeedMode,
        /// <summary>编码器模式(EncodeModes)</summary>
        EncExMode,
        /// <summary>锁存方式(LatchModes)</summary>
        LatchMode,
        /// <summary>位置源(PositionSources)</summary>
        PosSrc,
        /// <summary>锁存触发沿(bool，true为上升沿)</summary>
        LatchLogic,
        /// <summary>锁存触发沿(LatchLogics)</summary>
        LatchLogicEx,
        /// <summary>AD模式(ADModes)</summary>
        ADMode,
        /// <summary>脉冲模式(PulseModes)</summary>
        PulseMode,
        /// <summary>手轮模式(HandwheelModes)</summary>
        HandMode,
        /// <summary>有效电平(bool，true为高电平)</summary>
        IOLogic,
        /// <summary>停止方式(bool，true为减速停止)</summary>
        StopMode,
        /// <summary>硬限位使能(MotionControllerELEnableTypes)</summary>
        ELEnableType,
        /// <summary>硬限位电平(MotionControllerELLogicTypes)</summary>
        ELLogicType,
        /// <summary>硬限位停止方式(MotionControllerELStopTypes)</summary>
        ELStopType,
    }
}
