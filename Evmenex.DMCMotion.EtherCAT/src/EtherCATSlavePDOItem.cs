/*
 * Holds one EtherCAT slave process-data entry (a name, a PDO index, an entry index and subindex,
 * and a data size) and copies it to and from child values of an XmlNode through XmlHelper. FromXml
 * and ToXml use the same five child names, so a node written by ToXml can be loaded back by
 * FromXml.
 */
using System;
using System.Xml;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT
{
    public class EtherCATSlavePDOItem
    {
        private String _Name = null;
        public String Name
        {
            set { _Name = value; }
            get { return _Name; }
        }

        /// <summary>
        /// The index and size fields start at zero and Name starts at null until a setter or
        /// FromXml assigns them.
        /// </summary>
        private uint _PDOIndex = 0x0000;
        public uint PDOIndex
        {
            set { _PDOIndex = value; }
            get { return _PDOIndex; }
        }

        private uint _PDOEntityIndex = 0x0000;
        public uint PDOEntityIndex
        {
            set { _PDOEntityIndex = value; }
            get { return _PDOEntityIndex; }
        }

        private uint _PDOEntitySubIndex = 0x00;
        public uint PDOEntitySubIndex
        {
            set { _PDOEntitySubIndex = value; }
            get { return _PDOEntitySubIndex; }
        }

        private uint _DataSize = 0x0;
        public uint DataSize
        {
            set { _DataSize = value; }
            get { return _DataSize; }
        }

        public EtherCATSlavePDOItem()
        {
        }

        /// <summary>
        /// Overwrites all five fields from the node's children; the three index reads pass an extra
        /// argument of 16 that the DataSize read leaves out.
        /// </summary>
        public void FromXml(XmlNode node)
        {
            _Name = XmlHelper.ReadXmlNodeValue(node, "Name");

            _PDOIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOIndex", 0, 16);

            _PDOEntityIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOEntityIndex", 0, 16);

            _PDOEntitySubIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOEntitySubIndex", 0, 16);

            _DataSize = (uint)XmlHelper.ReadXmlNodeValue(node, "DataSize", 0);
        }

        /// <summary>
        /// Writes the same fields with the same extra arguments as FromXml, casting each uint to
        /// int to match the int values the helper is given.
        /// </summary>
        public void ToXml(XmlNode node)
        {
            XmlHelper.WriteXmlNodeValue(node, "Name", _Name);

            XmlHelper.WriteXmlNodeValue(node, "PDOIndex", (int)_PDOIndex, 16);

            XmlHelper.WriteXmlNodeValue(node, "PDOEntityIndex", (int)_PDOEntityIndex, 16);

            XmlHelper.WriteXmlNodeValue(node, "PDOEntitySubIndex", (int)_PDOEntitySubIndex, 16);

            XmlHelper.WriteXmlNodeValue(node, "DataSize", (int)_DataSize);
        }
    }
}
