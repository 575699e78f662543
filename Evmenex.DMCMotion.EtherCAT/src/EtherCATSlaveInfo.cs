/*
 * Holds one slave model's description and moves it to and from XML: it is keyed by ESI file name
 * plus vendor, product and revision, and it holds device type, axis and IO counts and four PDO
 * lists. FromXml and ToXml use the same child element names. Each PDO list is a named child with
 * one Item element per entry, so a node that ToXml wrote reads back into the same lists.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 从站型号信息(设备类型、轴数、IO及寄存器PDO), 按ESI文件与标识保存
    /// </summary>
    public class EtherCATSlaveInfo
    {
        public string EsiFileName { get; set; }

        public uint VendorId { get; set; }

        public uint ProductCode { get; set; }

        public uint RevisionNo { get; set; }

        /// <summary>
        /// FromXml keeps this value when the stored type text does not parse as an enum name, so an
        /// unknown or missing type stays ServoDriver on a new object.
        /// </summary>
        public EtherCATDeviceTypes DeviceType { get; set; } = EtherCATDeviceTypes.ServoDriver;

        public int AxisNum { get; set; } = 1;

        public int IOInNum { get; set; }

        public int IOOutNum { get; set; }

        /// <summary>
        /// The lists are read-only references that FromXml refills in place, so references held
        /// elsewhere see the loaded items.
        /// </summary>
        public List<EtherCATSlavePDOItem> IOInPDO { get; } = new List<EtherCATSlavePDOItem>();

        public List<EtherCATSlavePDOItem> IOOutPDO { get; } = new List<EtherCATSlavePDOItem>();

        public List<EtherCATSlavePDOItem> RegInPDO { get; } = new List<EtherCATSlavePDOItem>();

        public List<EtherCATSlavePDOItem> RegOutPDO { get; } = new List<EtherCATSlavePDOItem>();

        /// <summary>
        /// Identity values are written in base 16, like the PDO indexes of EtherCATSlavePDOItem.
        /// </summary>
        public void FromXml(XmlNode node)
        {
            EsiFileName = XmlHelper.ReadXmlNodeValue(node, "EsiFileName");
            VendorId = (uint)XmlHelper.ReadXmlNodeValue(node, "VendorId", 0, 16);
            ProductCode = (uint)XmlHelper.ReadXmlNodeValue(node, "ProductCode", 0, 16);
            RevisionNo = (uint)XmlHelper.ReadXmlNodeValue(node, "RevisionNo", 0, 16);
            string type = XmlHelper.ReadXmlNodeValue(node, "DeviceType");
            EtherCATDeviceTypes dt;
            if (Enum.TryParse(type, out dt))
            {
                DeviceType = dt;
            }
            AxisNum = XmlHelper.ReadXmlNodeValue(node, "AxisNum", 0);
            IOInNum = XmlHelper.ReadXmlNodeValue(node, "IOInNum", 0);
            IOOutNum = XmlHelper.ReadXmlNodeValue(node, "IOOutNum", 0);
            // Each list is cleared before reading, so loading into a used object replaces the PDO
            // items rather than appending to them.
            ReadList(node, "IOInPDO", IOInPDO);
            ReadList(node, "IOOutPDO", IOOutPDO);
            ReadList(node, "RegInPDO", RegInPDO);
            ReadList(node, "RegOutPDO", RegOutPDO);
        }

        public void ToXml(XmlNode node)
        {
            XmlHelper.WriteXmlNodeValue(node, "EsiFileName", EsiFileName);
            XmlHelper.WriteXmlNodeValue(node, "VendorId", (int)VendorId, 16);
            XmlHelper.WriteXmlNodeValue(node, "ProductCode", (int)ProductCode, 16);
            XmlHelper.WriteXmlNodeValue(node, "RevisionNo", (int)RevisionNo, 16);
            XmlHelper.WriteXmlNodeValue(node, "DeviceType", DeviceType.ToString());
            XmlHelper.WriteXmlNodeValue(node, "AxisNum", AxisNum);
            XmlHelper.WriteXmlNodeValue(node, "IOInNum", IOInNum);
            XmlHelper.WriteXmlNodeValue(node, "IOOutNum", IOOutNum);
            WriteList(node, "IOInPDO", IOInPDO);
            WriteList(node, "IOOutPDO", IOOutPDO);
            WriteList(node, "RegInPDO", RegInPDO);
            WriteList(node, "RegOutPDO", RegOutPDO);
        }

        private static void ReadList(XmlNode node, string name, List<EtherCATSlavePDOItem> list)
        {
            // Because the list is cleared first, an absent list element leaves the list empty
            // instead of keeping older items.
            list.Clear();
            XmlNode listNode = node.SelectSingleNode(name);
            if (listNode == null)
            {
                return;
            }

            // Only direct Item children are read, in document order, so the list order matches the
            // order WriteList wrote.
            foreach (XmlNode itemNode in listNode.SelectNodes("./Item"))
            {
                EtherCATSlavePDOItem item = new EtherCATSlavePDOItem();
                item.FromXml(itemNode);
                list.Add(item);
            }
        }

        private static void WriteList(XmlNode node, string name, List<EtherCATSlavePDOItem> list)
        {
            // An element is appended even for an empty list, and nothing is removed from node
            // first, so ToXml needs a fresh node; with a repeated element, ReadList's
            // SelectSingleNode reads only the first one.
            XmlNode listNode = node.OwnerDocument.CreateElement(name);
            node.AppendChild(listNode);
            foreach (EtherCATSlavePDOItem item in list)
            {
                XmlNode itemNode = node.OwnerDocument.CreateElement("Item");
                listNode.AppendChild(itemNode);
                item.ToXml(itemNode);
            }
        }
    }
}
