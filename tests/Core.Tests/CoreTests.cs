using System;
using System.Globalization;
using System.IO;
using System.Resources;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Util;
using Xunit;

namespace Core.Tests
{
    public class CoreTests
    {
        [Fact]
        public void SettingsSavedAreLoadedBack()
        {
            // set/set.config sits beside the test host, which every test project shares: the test
            // changes only settings nothing else reads, and puts the file back afterwards.
            string path = MotionContext.GetSetPath("set.config");
            byte[] before = File.Exists(path) ? File.ReadAllBytes(path) : null;
            try
            {
                MotionConfig config = MotionConfig.Load() ?? new MotionConfig();
                config.WorkPath = "/tmp/core-tests";
                config.IOOutNames.Add(new MotionConfig.NameItem { Index = 90, Name = "测试输出" });
                Assert.True(config.Save());

                MotionConfig loaded = MotionConfig.Load();
                Assert.Equal("/tmp/core-tests", loaded.WorkPath);
                Assert.Equal("测试输出", loaded.IOOutNames.GetItemByIndex(90).Name);
                Assert.Equal(config.PathAxisX, loaded.PathAxisX);
                Assert.Null(loaded.IOOutNames.GetItemByIndex(91));
            }
            finally
            {
                if (before != null)
                    File.WriteAllBytes(path, before);
                else
                    File.Delete(path);
            }
        }

        [Fact]
        public void GetStringFallsBackAndUnfoldsLineBreaks()
        {
            string dir = Path.Combine(Path.GetTempPath(), "coretests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            using (ResourceWriter writer = new ResourceWriter(Path.Combine(dir, "strings.resources")))
            {
                writer.AddResource("two_lines", "第一行\\r\\n第二行\\n第三行");
                writer.AddResource("empty", "");
            }
            AppGlobalBase global = new AppGlobalBase();
            global.Resources = ResourceManager.CreateFileBasedResourceManager("strings", dir, null);

            Assert.Equal("第一行\r\n第二行\r\n第三行", global.GetString("two_lines", "x"));
            Assert.Equal("默认", global.GetString("empty", "默认"));
            Assert.Equal("默认", global.GetString("missing", "默认"));

            global.Resources = new ResourceManager("No.Such.Resources", typeof(CoreTests).Assembly);
            Assert.Equal("默认", global.GetString("any", "默认"));
        }

        [Fact]
        public void OnlyAmericanEnglishSelectsEnglish()
        {
            AppGlobalBase global = new AppGlobalBase();
            try
            {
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
