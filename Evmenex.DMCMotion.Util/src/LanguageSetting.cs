/*
 * Extends the library's AppGlobalBase with a language choice and a resource lookup. Language maps
 * the current culture name to an AppLanguages value, and GetString reads a named resource, falling
 * back to the caller's default.
 */
using System;
using System.Text;
using DY.Core.Localization;

namespace Evmenex.DMCMotion.Util
{
    public class AppGlobalBase : DY.Core.Localization.AppGlobalBase
    {
        public AppLanguages Language
        {
            get
            {
                string  str = "zh-CN";
                if (DY.Core.Localization.AppGlobalBase.AppCulture != null)
                {
                    str = AppCulture.Name;
                }

                // The comparison ignores case, and only en-US gives English. Any other name, such
                // as en-GB or the zh-CN fallback, gives Default.
                if (string.Compare(str, "en-US", true) == 0)
                {
                    return AppLanguages.English;
                }
                else
                {
                    return AppLanguages.Default;
                }
            }
        }

        public string  GetString(string name, string defaultstring)
        {
            DY.Core.Localization.AppGlobalBase.SetCurrentCulture();
            try
            {
                string str = Resources.GetString(name);
                if (string.IsNullOrEmpty(str))
                {
                    return defaultstring;
                }
                // Literal \r\n text is first cut to \n, so no literal \r is left before the break.
                // Every literal \n then becomes a real CRLF.
                str = str.Replace("\\r\\n", "\\n");
                str = str.Replace("\\n", "\r\n");
                return str;
            }
            catch (Exception)
            {
                return defaultstring;
            }
        }
    }

    public enum AppLanguages
    {
        Default=0,
        English=1,
    }
}
