namespace Evmenex.DMCMotion.EtherCAT.Properties
{
    /// <summary>
    /// 强类型资源类,图片在Resources.resx中(空白占位图).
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
                    resourceMan = new global::System.Resources.ResourceManager("Evmenex.DMCMotion.EtherCAT.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static global::System.Drawing.Bitmap append
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("append", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap at
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("at", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap cart
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("cart", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap check
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("check", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap ecat
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("ecat", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap export
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("export", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap globe
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("globe", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap insert
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("insert", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap module
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("module", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap open
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("open", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap remove
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("remove", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap step
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("step", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap timg
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("timg", resourceCulture); }
        }

        internal static global::System.Drawing.Bitmap uncheck
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("uncheck", resourceCulture); }
        }
    }
}
