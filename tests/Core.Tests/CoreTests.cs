/*
 * Tests the localization helpers. GetString reads a named string from whatever ResourceManager is
 * assigned to Resources. It falls back to the given default when the name or the whole resource
 * set is missing, and it turns escaped line breaks into CRLF. Language maps the static AppCulture
 * to an AppLanguages value.
 */
using System;
using System.Globalization;
using System.IO;
using System.Resources;
using Evmenex.DMCMotion.Util;
using Xunit;

namespace Core.Tests
{
    public class CoreTests
    {
        [Fact]
        public void GetStringFallsBackAndUnfoldsLineBreaks()
        {
            string dir = Path.Combine(Path.GetTempPath(), "coretests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            using (ResourceWriter writer = new ResourceWriter(Path.Combine(dir, "strings.resources")))
            {
                // The value holds literal backslash-r-backslash-n and backslash-n sequences, not
                // real line breaks; the assertion below expects GetString to turn both forms into
                // CRLF.
                writer.AddResource("two_lines", "第一行\\r\\n第二行\\n第三行");
            }
            AppGlobalBase global = new AppGlobalBase();
            global.Resources = ResourceManager.CreateFileBasedResourceManager("strings", dir, null);

            Assert.Equal("第一行\r\n第二行\r\n第三行", global.GetString("two_lines", "x"));
            Assert.Equal("默认", global.GetString("missing", "默认"));

            // A manager whose base name matches no embedded resource must still yield the default
            // instead of throwing.
            global.Resources = new ResourceManager("No.Such.Resources", typeof(CoreTests).Assembly);
            Assert.Equal("默认", global.GetString("any", "默认"));
        }

        [Fact]
        public void OnlyAmericanEnglishSelectsEnglish()
        {
            AppGlobalBase global = new AppGlobalBase();
            try
            {
                // The lower-case "en-us" still selects English, while "en-GB" and a null culture
                // both give Default.
                DY.Core.Localization.AppGlobalBase.AppCulture = new CultureInfo("en-us");
                Assert.Equal(AppLanguages.English, global.Language);
                DY.Core.Localization.AppGlobalBase.AppCulture = new CultureInfo("en-GB");
                Assert.Equal(AppLanguages.Default, global.Language);
                DY.Core.Localization.AppGlobalBase.AppCulture = null;
                Assert.Equal(AppLanguages.Default, global.Language);
            }
            finally
            {
                DY.Core.Localization.AppGlobalBase.AppCulture = null;
            }
        }
    }
}
