// Stand-in for the DY drawing library (DY.Drawing): drawing math helpers.
using System;

namespace DY.Drawing
{
    /// <summary>
    /// 绘图辅助函数
    /// </summary>
    public static class GraphicUtil
    {
        /// <summary>
        /// 反正弦(弧度)，超出 [-1, 1] 的舍入误差按边界计算
        /// </summary>
        public static double Asin(double value)
        {
            if (value > 1)
                value = 1;
            else if (value < -1)
                value = -1;
            return Math.Asin(value);
        }
    }
}
