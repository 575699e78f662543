using System;
using System.Drawing;
using System.IO;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 工具函数
    /// </summary>
    public static class Utility
    {
        /// <summary>
        /// 字节数组转图片; 空数据或无法解析时返回null
        /// </summary>
        public static Bitmap ArrayToImage(byte[] data)
        {
            if (data == null || data.Length <= 0)
            {
                return null;
            }

            try
            {
                using (MemoryStream ms = new MemoryStream(data))
                {
                    // The bitmap is copied so it does not depend on the stream after it closes.
                    return new Bitmap(Image.FromStream(ms));
                }
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
