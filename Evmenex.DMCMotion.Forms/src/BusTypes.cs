namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 总线类型
    /// </summary>
    public enum BusTypes
    {
        EtherCAT = 0,
        RTEX = 1,
    }
}
