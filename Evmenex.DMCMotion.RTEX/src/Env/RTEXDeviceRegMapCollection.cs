/*
 * A list of register maps that reads and writes itself as Item child nodes. Items read from XML
 * are built with NewItem, so each one names this collection as its container.
 */
using System.Collections.Generic;
using System.Xml;

namespace Evmenex.DMCMotion.RTEX.Env
{
    /// <summary>
    /// 寄存器映射集合
    /// </summary>
    public class RTEXDeviceRegMapCollection : List<RTEXDeviceRegMap>
    {
        /// <summary>
        /// 新建一个属于本集合的映射项(未加入集合)
        /// </summary>
        public RTEXDeviceRegMap NewItem()
        {
            return new RTEXDeviceRegMap(this);
        }
        /// <summary>
        /// 从Xml节点读取,每一项是一个Item子节点
        /// </summary>
        internal void FromXml(XmlNode node)
        {
            Clear();
            // Clear runs before the null check, so a missing node leaves the list empty rather
            // than holding old entries.
            if (node == null)
                return;
            foreach (XmlNode itemNode in node.SelectNodes("./Item"))
            {
                RTEXDeviceRegMap map = NewItem();
                map.FromXml(itemNode);
                Add(map);
            }
        }
        /// <summary>
        /// 写入Xml节点
        /// </summary>
        internal void ToXml(XmlNode node)
        {
            // Items are written in list order and FromXml adds them back in that order, so indexes
            // survive a save and load.
            foreach (RTEXDeviceRegMap map in this)
            {
                XmlNode itemNode = node.OwnerDocument.CreateElement("Item");
                node.AppendChild(itemNode);
                map.ToXml(itemNode);
            }
        }
    }
}
