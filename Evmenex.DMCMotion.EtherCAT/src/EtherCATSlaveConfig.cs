/*
 * Loads and saves the slave info collection as XML in EtherCAT\SlaveConfig.xml under the
 * application's startup folder, nested below an EtherCAT root and a SlaveInfos element.
 */
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace Evmenex.DMCMotion.EtherCAT
{
    public class EtherCATSlaveConfig
    {
        private EtherCATSlaveInfoCollection _SlaveInfos = new EtherCATSlaveInfoCollection();
        public EtherCATSlaveInfoCollection SlaveInfos
        {
            get
            {
                return _SlaveInfos;
            }
        }

        public EtherCATSlaveConfig()
        {
        }

        /// <summary>
        /// Returns false only when the file is missing. Items are added to the existing collection
        /// rather than replacing it, and clearing XmlResolver stops external resources from being
        /// resolved while parsing.
        /// </summary>
        public bool Load()
        {
            string fileName = Path.Combine(Application.StartupPath, @"EtherCAT\SlaveConfig.xml");
            if (!File.Exists(fileName)) return false;

            XmlDocument xDoc = new XmlDocument();
            xDoc.XmlResolver = null;
            xDoc.Load(fileName);
            XmlNode node = xDoc.SelectSingleNode(@"/EtherCAT");
            XmlNode node2 = node.SelectSingleNode("./SlaveInfos");
            if (node2 != null)
            {
                _SlaveInfos.FromXml(node2);
            }
            return true;
        }

        /// <summary>
        /// Builds a new document each time, creates the EtherCAT folder if needed, and overwrites
        /// the file. Always returns true; I/O failures surface as exceptions.
        /// </summary>
        public bool Save()
        {
            string fileName = Path.Combine(Application.StartupPath, @"EtherCAT\SlaveConfig.xml");

            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(@"<?xml version=""1.0"" encoding=""UTF-8""?><EtherCAT></EtherCAT>");

            XmlNode node = xDoc.SelectSingleNode(@"/EtherCAT");
            XmlNode node2 = xDoc.CreateElement("SlaveInfos");
            node.AppendChild(node2);
            _SlaveInfos.ToXml(node2);

            Directory.CreateDirectory(Path.GetDirectoryName(fileName));
            xDoc.Save(fileName);
            return true;
        }
    }
}
