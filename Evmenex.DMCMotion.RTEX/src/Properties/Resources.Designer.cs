namespace Evmenex.DMCMotion.RTEX.Properties
{
    /// <summary>
    /// 强类型资源类,图片在Resources.resx中.
    /// </summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources()
        {
        }

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    resourceMan = new global::System.Resources.ResourceManager("Evmenex.DMCMotion.RTEX.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        /// <summary>
        /// 主站图片
        /// </summary>
        internal static global::System.Drawing.Bitmap cart
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("cart", resourceCulture); }
        }

        /// <summary>
        /// 伺服从站图片
        /// </summary>
        internal static global::System.Drawing.Bitmap timg
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("timg", resourceCulture); }
        }

        /// <summary>
        /// 模块从站图片
        /// </summary>
        internal static global::System.Drawing.Bitmap module
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("module", resourceCulture); }
        }
    }
}
