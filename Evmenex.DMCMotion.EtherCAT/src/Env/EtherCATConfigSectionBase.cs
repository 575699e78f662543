using System.Xml;

namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// EtherCAT配置节基类
    /// </summary>
    public class EtherCATConfigSectionBase
    {
        /// <summary>
        /// 从Xml文档节内容
        /// </summary>
        internal virtual void FromXml(XmlNode node)
        {
        }

        /// <summary>
        /// 写入Xml文档节内容
        /// </summary>
        internal virtual void ToXml(XmlNode node)
        {
        }

        /// <summary>
        /// Reads the child element of the given name into the section. A missing element leaves
        /// the section as it is.
        /// </summary>
        protected void ReadXmlNodeValue(XmlNode node, string name, EtherCATConfigSectionBase section)
        {
            if (node == null || section == null)
            {
                return;
            }

            XmlNode child = node.SelectSingleNode(string.Format("./{0}", name));
            if (child != null)
            {
                section.FromXml(child);
            }
        }

        /// <summary>
        /// Writes the section into a new child element of the given name.
        /// </summary>
        protected void WriteXmlNodeValue(XmlNode node, string name, EtherCATConfigSectionBase section)
        {
            if (node == null || section == null)
            {
                return;
            }

            XmlNode child = node.OwnerDocument.CreateElement(name);
            node.AppendChild(child);
            section.ToXml(child);
        }
    }
}
