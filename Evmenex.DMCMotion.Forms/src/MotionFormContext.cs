namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 窗体上下文, 其他窗口经由它回调主窗口
    /// </summary>
    public static class MotionFormContext
    {
        /// <summary>
        /// 主窗口, 由MainForm构造时设置
        /// </summary>
        public static MainForm MainForm { get; set; }
    }
}
