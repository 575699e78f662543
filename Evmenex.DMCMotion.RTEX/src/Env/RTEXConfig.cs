/*
 * Holds one RTEXDevice and stores it as an XML file whose Device element sits under an RTEX root.
 * Load and Save catch every exception: Load falls back to a default configuration, and Save
 * reports failure by returning false.
 */
using System;
using System.IO;
using System.Xml;

namespace Evmenex.DMCMotion.RTEX.Env
{
    /// <summary>
    /// RTEX总线配置,以Xml文件保存
    /// </summary>
    public class RTEXConfig
    {
        /// <summary>
        /// 主站设备
        /// </summary>
        public RTEXDevice Device
        {
            get { return _Device; }
        }
        private RTEXDevice _Device = new RTEXDevice();

        /// <summary>
        /// 从文件加载.文件不存在或无法读取时返回默认配置.
        /// </summary>
        public static RTEXConfig Load(string path)
        {
            RTEXConfig config = new RTEXConfig();
            if (!File.Exists(path))
                return config;
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.Load(path);
                XmlNode node = doc.SelectSingleNode("/RTEX/Device");
                // A file without the /RTEX/Device element loads as the defaults.
                if (node != null)
                {
                    config._Device.FromXml(node);
                }
            }
            catch (Exception)
            {
                // A fresh default replaces the object, because FromXml may have filled part of the
                // device before the error.
                config = new RTEXConfig();
            }
            return config;
        }

        /// <summary>
        /// 保存到文件
        /// </summary>
        public bool Save(string path)
        {
            try
            {
                string dir = Path.GetDirectoryName(path);
                // A bare file name gives an empty directory name, which is skipped; otherwise any
                // missing folders are created before writing.
                if (!string.IsNullOrEmpty(dir) && !Directory.Exists(dir))
                {
                    Directory.CreateDirectory(dir);
                }
                XmlDocument doc = new XmlDocument();
                doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", null));
                XmlNode root = doc.AppendChild(doc.CreateElement("RTEX"));
                _Device.ToXml(root.AppendChild(doc.CreateElement("Device")));
                doc.Save(path);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
