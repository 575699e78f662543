/*
 * Common base for map entries: it ties an entry to the collection passed at construction and reads
 * and writes its MacId value. An override of FromXml or ToXml that skips the base call leaves
 * MacId out of the XML round trip.
 */
using Evmenex.DMCMotion.Util;
using System.Xml;

namespace Evmenex.DMCMotion.RTEX.Env
{
    /// <summary>
    /// 设备映射基类
    /// </summary>
    public abstract class RTEXDeviceMapBase
    {
        /// <summary>
        /// 所属集合
        /// </summary>
        public RTEXDeviceRegMapCollection Container
        {
            get { return _Container; }
        }
        /// <summary>
        /// 从站MAC-ID
        /// </summary>
        public int MacId
        {
            get { return _MacId; }
            set { _MacId = value; }
        }
        private RTEXDeviceRegMapCollection _Container = null;
        private int _MacId = 0;

        protected RTEXDeviceMapBase(RTEXDeviceRegMapCollection container)
        {
            // Container is set only here and has no setter, so it stays the same even if the entry
            // is later added to another list.
            _Container = container;
        }
        /// <summary>
        /// 从Xml节点读取
        /// </summary>
        internal virtual void FromXml(XmlNode node)
        {
            _MacId = XmlHelper.ReadXmlNodeValue(node, "MacId", 0);
        }
        /// <summary>
        /// 写入Xml节点
        /// </summary>
        internal virtual void ToXml(XmlNode node)
        {
            XmlHelper.WriteXmlNodeValue(node, "MacId", _MacId);
        }
    }
}
