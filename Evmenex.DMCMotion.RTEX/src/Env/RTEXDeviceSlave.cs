/*
 * Describes one slave by mode, device name and MAC-ID, and reads and writes these as named values
 * through XmlHelper. ToXml writes Mode as the enum name, which FromXml parses back with
 * Enum.TryParse.
 */
using Evmenex.DMCMotion.Util;
using System;
using System.Xml;

namespace Evmenex.DMCMotion.RTEX.Env
{
    /// <summary>
    /// RTEX从站
    /// </summary>
    public class RTEXDeviceSlave
    {
        /// <summary>
        /// 从站模式
        /// </summary>
        public enum SlaveModes
        {
            /// <summary>
            /// 通用(伺服驱动器)
            /// </summary>
            Generic,
            /// <summary>
            /// 模块
            /// </summary>
            Module
        }
        /// <summary>
        /// 模式
        /// </summary>
        public SlaveModes Mode
        {
            get { return _Mode; }
            set { _Mode = value; }
        }
        /// <summary>
        /// 设备名称
        /// </summary>
        public string DevName
        {
            get { return _DevName; }
            set { _DevName = value; }
        }
        /// <summary>
        /// MAC-ID(节点地址)
        /// </summary>
        public int MacId
        {
            get { return _MacId; }
            set { _MacId = value; }
        }
        private SlaveModes _Mode = SlaveModes.Generic;
        private string _DevName = "";
        private int _MacId = 0;

        internal void FromXml(XmlNode node)
        {
            _MacId = XmlHelper.ReadXmlNodeValue(node, "MacId", 0);
            // A null result becomes an empty string, so DevName stays non-null for display and
            // ToString.
            _DevName = XmlHelper.ReadXmlNodeValue(node, "DevName") ?? "";
            SlaveModes mode;
            // When the text cannot be parsed, _Mode keeps its current value, which is Generic on a
            // new object. Enum.TryParse also accepts numeric text, so 1 reads as Module.
            if (Enum.TryParse(XmlHelper.ReadXmlNodeValue(node, "Mode"), out mode))
            {
                _Mode = mode;
            }
        }

        internal void ToXml(XmlNode node)
        {
            XmlHelper.WriteXmlNodeValue(node, "MacId", _MacId);
            XmlHelper.WriteXmlNodeValue(node, "DevName", _DevName);
            XmlHelper.WriteXmlNodeValue(node, "Mode", _Mode.ToString());
        }

        public override string ToString()
        {
            // For example, a device named Drive with MAC-ID 3 shows as Drive(3).
            return string.Format("{0}({1})", _DevName, _MacId);
        }
    }
}
