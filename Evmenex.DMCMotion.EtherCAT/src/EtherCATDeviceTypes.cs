namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// EtherCAT从站设备类型
    /// </summary>
    public enum EtherCATDeviceTypes
    {
        /// <summary>
        /// 伺服驱动器
        /// </summary>
        ServoDriver,
        /// <summary>
        /// 步进驱动器
        /// </summary>
        StepDriver,
        /// <summary>
        /// 定位模块
        /// </summary>
        LocateModule,
        /// <summary>
        /// IO模块
        /// </summary>
        IOModule,
        /// <summary>
        /// 模拟量模块
        /// </summary>
        ADCModule
    }
}
