using System;
using System.Xml;

namespace Evmenex.DMCMotion.Util
{
    /// <summary>
    /// Typed read/write helpers for XML attributes and child-element text. Reads return the
    /// caller's default when the node, attribute or child is missing or the text is empty; text
    /// that is present but unparsable throws from Convert.
    /// </summary>
    public class XmlHelper
    {
        //
        // 摘要:
        //     读取节点属性的值
        //
        // 参数:
        //   node:
        //     节点
        //
        //   name:
        //     属性名
        //
        // 返回结果:
        //     属性值. 如果节点或属性不存在则返回null.
        public static string ReadXmlAttrValue(XmlNode node, string name)
        {
            if (node == null)
                return null;

            // Attributes is null for nodes that are not elements, so this line throws for such
            // nodes.
            XmlAttribute attr = node.Attributes[name];
            if (attr == null)
                return null;

            return attr.Value;
        }

       //
        // 摘要:
        //     读取节点属性的值.如果不存在则返回一个默认值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   defaultvalue:
        //     默认值.
        //
        // 返回结果:
        //     属性 值.如果不存则返回传入的 默认值.
        public static int ReadXmlAttrValue(XmlNode node, string name, int defaultvalue)
        {
            string txt = ReadXmlAttrValue(node, name);
            if (string.IsNullOrEmpty(txt))
                return defaultvalue;
            else
                return Convert.ToInt32(txt);
        }

        //
        // 摘要:
        //     读取节点属性的值.如果不存在则返回一个默认值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   defaultvalue:
        //     默认值.
        //
        //   fromBase:
        //     读取的数据是几进制的。
        //
        // 返回结果:
        //     属性 值.如果不存则返回传入的 默认值.
        public static int ReadXmlAttrValue(XmlNode node, string name, int defaultvalue, int fromBase)
        {
            string txt = ReadXmlAttrValue(node, name);
            if (string.IsNullOrEmpty(txt))
                return defaultvalue;
            else
                return Convert.ToInt32(txt, fromBase);
        }

        //
        // 摘要:
        //     读取节点属性的值.如果不存在则返回一个默认值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   defaultvalue:
        //     默认值.
        //
        // 返回结果:
        //     属性 值.如果不存则返回传入的 默认值.
        public static bool ReadXmlAttrValue(XmlNode node, string name, bool defaultvalue)
        {
            string txt = ReadXmlAttrValue(node, name);
            if (string.IsNullOrEmpty(txt))
                return defaultvalue;
            else
                return Convert.ToBoolean(txt);
        }

        //
        // 摘要:
        //     写入节点属性的值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值
        public static void WriteXmlAttrValue(XmlNode node, string name, string value)
        {
            if (node == null)
                return;
            XmlAttribute attr = node.Attributes[name];
            if (attr == null)
            {
                // Requires the node to belong to a document; OwnerDocument is null for an
                // XmlDocument itself.
                attr = node.OwnerDocument.CreateAttribute(name);
                node.Attributes.Append(attr);
            }
            attr.Value = value;
        }

        //
        // 摘要:
        //     写入节点属性的值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值
        public static void WriteXmlAttrValue(XmlNode node, string name, int value)
        {
            WriteXmlAttrValue(node, name, value.ToString());
        }

        //
        // 摘要:
        //     写入节点属性的值.
        //
        // 参数:
        //   node:
        //     XML节点
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值
        //
        //   toBase:
        //     数据转换之后的进制。
        public static void WriteXmlAttrValue(XmlNode node, string name, int value, int toBase)
        {
            // Upper-cased so that hex output reads back in the same form as values written by
            // hand. Example: 255 in base 16 is written as "FF", and -1 as "FFFFFFFF".
            WriteXmlAttrValue(node, name, Convert.ToString(value, toBase).ToUpper());
        }

        //
        // 摘要:
        //     写入节点属性的值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值.
        public static void WriteXmlAttrValue(XmlNode node, string name, bool value)
        {
            // bool.ToString writes "True" or "False", which Convert.ToBoolean reads back.
            WriteXmlAttrValue(node, name, value.ToString());
        }       
       
        //
        // 摘要:
        //     读取节点或节点的文本。
        //
        // 参数:
        //   node:
        //     节点
        //
        //   name:
        //     如果等于""，则读取node节点的InnerText，如果不等于"",则读取node节点下name子节点的InnerText。
        //
        // 返回结果:
        //     属性值. 如果节点不存在则返回null.
        public static string ReadXmlNodeValue(XmlNode node, string name)
        {
            if (node == null)
                return null;

            // A null or empty name reads the node's own InnerText, which joins the text of all its
            // descendants.
            if (string.IsNullOrEmpty(name))
            {
                string valueStr = node.InnerText;
                return valueStr;
            }

            // The name goes into an XPath expression, so it must be a plain child element name;
            // only the first match is used.
            XmlNode valueNode = node.SelectSingleNode(string.Format("./{0}", name));
            if (valueNode == null)
                return null;

            string valueString = valueNode.InnerText;
            return valueString;
            
        }

        //
        // 摘要:
        //     读取节点或节点的文本。
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     如果等于""，则读取node节点的InnerText，如果不等于"",则读取node节点下name子节点的InnerText。
        //
        //   defaultvalue:
        //     默认值.
        //
        // 返回结果:
        //     属性 值.如果不存则返回传入的 默认值.
        public static int ReadXmlNodeValue(XmlNode node, string name, int defaultvalue)
        {
            string txt = ReadXmlNodeValue(node, name);
            if (string.IsNullOrEmpty(txt))
                return defaultvalue;
            else
                return Convert.ToInt32(txt);
        }

        //
        // 摘要:
        //     读取节点或节点的文本。
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     如果等于""，则读取node节点的InnerText，如果不等于"",则读取node节点下name子节点的InnerText。
        //
        //   defaultvalue:
        //     默认值.
        //
        //   fromBase:
        //     数据的进制。
        //
        // 返回结果:
        //     属性 值.如果不存则返回传入的 默认值.
        public static int ReadXmlNodeValue(XmlNode node, string name, int defaultvalue, int fromBase)
        {
            string txt = ReadXmlNodeValue(node, name);
            if (string.IsNullOrEmpty(txt))
                return defaultvalue;
            else
                return Convert.ToInt32(txt, fromBase);
        }

        //
        // 摘要:
        //     读取节点或节点的文本。
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     如果等于""，则读取node节点的InnerText，如果不等于"",则读取node节点下name子节点的InnerText。
        //
        //   defaultvalue:
        //     默认值.
        //
        // 返回结果:
        //     属性 值.如果不存则返回传入的 默认值.
        public static bool ReadXmlNodeValue(XmlNode node, string name, bool defaultvalue)
        {
            string txt = ReadXmlNodeValue(node, name);
            if (string.IsNullOrEmpty(txt))
                return defaultvalue;
            else
                return Convert.ToBoolean(txt);
        }
    
        //
        // 摘要:
        //     写入节点的值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值
        public static void WriteXmlNodeValue(XmlNode node, string name, string value)
        {
            if (node == null)
                return;

            // Always appends a new child and never replaces an existing one of the same name, so
            // calling this twice leaves duplicates. Reads through SelectSingleNode then return
            // only the first.
            XmlNode valueNode = node.OwnerDocument.CreateElement(name);
            node.AppendChild(valueNode);
            valueNode.InnerText = value;
        }

        //
        // 摘要:
        //     写入节点属性的值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值
        public static void WriteXmlNodeValue(XmlNode node, string name, int value)
        {
            WriteXmlNodeValue(node, name, value.ToString());
        }

        //
        // 摘要:
        //     写入节点属性的值.
        //
        // 参数:
        //   node:
        //     XML节点
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值
        //
        //   toBase:
        //     数据转换之后的进制。
        public static void WriteXmlNodeValue(XmlNode node, string name, int value, int toBase)
        {
            // Same formatting as the attribute version: 10 in base 16 is stored as "A".
            WriteXmlNodeValue(node, name, Convert.ToString(value,toBase).ToUpper());
        }

        //
        // 摘要:
        //     写入节点属性的值.
        //
        // 参数:
        //   node:
        //     XML节点.
        //
        //   name:
        //     属性名.
        //
        //   value:
        //     属性值.
        public static void WriteXmlNodeValue(XmlNode node, string name, bool value)
        {
            WriteXmlNodeValue(node, name, value.ToString());
        }
    }
}
