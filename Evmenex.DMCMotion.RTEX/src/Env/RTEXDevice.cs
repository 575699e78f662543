/*
 * Holds the master's settings: two cycle times in microseconds, the slaves in bus order, and the
 * input and output register maps. FromXml and ToXml mirror each other. Cycle times are named
 * values through XmlHelper, each slave is a Slave node under Slaves, and each map list sits under
 * its own RegInMap or RegOutMap node.
 */
using Evmenex.DMCMotion.Util;
using System.Collections.Generic;
using System.Xml;

namespace Evmenex.DMCMotion.RTEX.Env
{
    /// <summary>
    /// RTEX主站设备
    /// </summary>
    public class RTEXDevice
    {
        /// <summary>
        /// 同步周期(us)
        /// </summary>
        public int CycleTime
        {
            get { return _CycleTime; }
            set { _CycleTime = value; }
        }
        /// <summary>
        /// 通信周期(us)
        /// </summary>
        public int CycleCmdTime
        {
            get { return _CycleCmdTime; }
            set { _CycleCmdTime = value; }
        }
        /// <summary>
        /// 从站,按总线顺序
        /// </summary>
        public List<RTEXDeviceSlave> Slaves
        {
            get { return _Slaves; }
        }
        /// <summary>
        /// 输入寄存器映射
        /// </summary>
        public RTEXDeviceRegMapCollection RegInMap
        {
            get { return _RegInMap; }
        }
        /// <summary>
        /// 输出寄存器映射
        /// </summary>
        public RTEXDeviceRegMapCollection RegOutMap
        {
            get { return _RegOutMap; }
        }
        private int _CycleTime = 500;
        private int _CycleCmdTime = 500;
        private List<RTEXDeviceSlave> _Slaves = new List<RTEXDeviceSlave>();
        private RTEXDeviceRegMapCollection _RegInMap = new RTEXDeviceRegMapCollection();
        private RTEXDeviceRegMapCollection _RegOutMap = new RTEXDeviceRegMapCollection();

        internal void FromXml(XmlNode node)
        {
            // The fallback passed here is 500, the same value as the field defaults.
            _CycleTime = XmlHelper.ReadXmlNodeValue(node, "CycleTime", 500);
            _CycleCmdTime = XmlHelper.ReadXmlNodeValue(node, "CycleCmdTime", 500);
            // Clearing first makes a reload replace the slave list rather than add to it; the
            // slave order in the file becomes the bus order.
            _Slaves.Clear();
            foreach (XmlNode slaveNode in node.SelectNodes("./Slaves/Slave"))
            {
                RTEXDeviceSlave slave = new RTEXDeviceSlave();
                slave.FromXml(slaveNode);
                _Slaves.Add(slave);
            }
            // SelectSingleNode returns null when the node is missing, and the collection is then
            // left empty.
            _RegInMap.FromXml(node.SelectSingleNode("./RegInMap"));
            _RegOutMap.FromXml(node.SelectSingleNode("./RegOutMap"));
        }

        internal void ToXml(XmlNode node)
        {
            // New elements come from the node's own document, since XmlNode.AppendChild rejects a
            // node created by another document; node must therefore belong to a document.
            XmlDocument doc = node.OwnerDocument;
            XmlHelper.WriteXmlNodeValue(node, "CycleTime", _CycleTime);
            XmlHelper.WriteXmlNodeValue(node, "CycleCmdTime", _CycleCmdTime);
            XmlNode slavesNode = node.AppendChild(doc.CreateElement("Slaves"));
            foreach (RTEXDeviceSlave slave in _Slaves)
            {
                slave.ToXml(slavesNode.AppendChild(doc.CreateElement("Slave")));
            }
            _RegInMap.ToXml(node.AppendChild(doc.CreateElement("RegInMap")));
            _RegOutMap.ToXml(node.AppendChild(doc.CreateElement("RegOutMap")));
        }
    }
}
