namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// 映射类型
    /// </summary>
    public enum DeviceMapTypes
    {
        None,
        EtherCAT,
        CAN,
        Virtual,
        Local
    }

    /// <summary>
    /// 轴类型
    /// </summary>
    public enum DeviceAxisTypes
    {
        None,
        /// <summary>
        /// 驱动器
        /// </summary>
        Driver,
        /// <summary>
        /// 定位模块
        /// </summary>
        Locate
    }

    /// <summary>
    /// IO类型
    /// </summary>
    public enum DeviceIOTypes
    {
        Digital
    }

    /// <summary>
    /// 寄存器映射方向
    /// </summary>
    public enum EtherCATDeviceRegMapTypes
    {
        In,
        Out
    }
}
