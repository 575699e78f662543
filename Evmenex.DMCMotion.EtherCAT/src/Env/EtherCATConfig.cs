/*
 * Holds the tool settings sent to the card, the cycle time and the device map, and converts them
 * to and from one XML text. ToXmlString writes an EtherCAT root with a Device child and a
 * DeviceMap child, each filled by its section's ToXml. FromXmlString reads the same layout back
 * into the existing section objects rather than new ones.
 */
using System.Xml;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// EtherCAT工具配置: 周期时间与设备映射, 以XML下载到控制卡
    /// </summary>
    public class EtherCATConfig
    {
        /// <summary>
        /// 主站设备参数
        /// </summary>
        public class DeviceSection : EtherCATConfigSectionBase
        {
            /// <summary>
            /// 周期时间(us)
            /// </summary>
            public int CycleTime { get; set; } = 1000;

            internal override void FromXml(XmlNode node)
            {
                // A missing CycleTime element gives the 1000 us default.
                CycleTime = XmlHelper.ReadXmlNodeValue(node, "CycleTime", 1000);
            }

            internal override void ToXml(XmlNode node)
            {
                XmlHelper.WriteXmlNodeValue(node, "CycleTime", CycleTime);
            }
        }

        private DeviceSection _Device = new DeviceSection();
        private EtherCATDeviceMap _DeviceMap = new EtherCATDeviceMap();

        public DeviceSection Device
        {
            get { return _Device; }
        }

        public EtherCATDeviceMap DeviceMap
        {
            get { return _DeviceMap; }
        }

        /// <summary>
        /// 转为XML文本
        /// </summary>
        public string ToXmlString()
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(@"<?xml version=""1.0"" encoding=""UTF-8""?><EtherCAT></EtherCAT>");
            XmlNode root = xDoc.DocumentElement;

            XmlNode devNode = xDoc.CreateElement("Device");
            root.AppendChild(devNode);
            _Device.ToXml(devNode);

            XmlNode mapNode = xDoc.CreateElement("DeviceMap");
            root.AppendChild(mapNode);
            _DeviceMap.ToXml(mapNode);

            return xDoc.OuterXml;
        }

        /// <summary>
        /// 从XML文本读取; returns false for text without an EtherCAT root.
        /// </summary>
        public bool FromXmlString(string text)
        {
            if (string.IsNullOrEmpty(text))
            {
                return false;
            }

            XmlDocument xDoc = new XmlDocument();
            // With no resolver, external DTDs and entities referenced by the text are not fetched.
            xDoc.XmlResolver = null;
            try
            {
                xDoc.LoadXml(text);
            }
            catch (XmlException)
            {
                return false;
            }

            XmlNode root = xDoc.SelectSingleNode("/EtherCAT");
            if (root == null)
            {
                return false;
            }

            XmlNode devNode = root.SelectSingleNode("./Device");
            // A missing section leaves the values already held, while a present DeviceMap section
            // replaces all of its items.
            if (devNode != null)
            {
                _Device.FromXml(devNode);
            }

            XmlNode mapNode = root.SelectSingleNode("./DeviceMap");
            if (mapNode != null)
            {
                _DeviceMap.FromXml(mapNode);
            }
            // True means only that the text parsed and had an EtherCAT root; the sections are read
            // without further checks.
            return true;
        }
    }
}
