// Stand-in for the DY.Core library's localisation base: the chosen UI culture and the language strings.
// Strings come from "lang/<base>.<culture>.resources" files beside the program (its assemblies' folder); with none there a lookup
// finds nothing and callers use their default text.
using System.Globalization;
using System.IO;
using System.Resources;
using System.Threading;

namespace DY.Core.Localization
{
    public class AppGlobalBase
    {
        public static CultureInfo AppCulture { get; set; }

        private ResourceManager _Resources;

        public ResourceManager Resources
        {
            get
            {
                if (_Resources == null)
                {
                    _Resources = ResourceManager.CreateFileBasedResourceManager(GetType().Namespace, Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), "lang"), null);
                }
                return _Resources;
            }
            set { _Resources = value; }
        }

        /// <summary>Applies AppCulture (when set) to the current thread.</summary>
        public static void SetCurrentCulture()
        {
            if (AppCulture != null)
            {
                Thread.CurrentThread.CurrentCulture = AppCulture;
                Thread.CurrentThread.CurrentUICulture = AppCulture;
            }
        }
    }
}
