/*
 * Describes one mapped axis: its type and its index inside the slave, plus the map type and slave
 * from the base class. The XML form is the base fields followed by AxisType and SubAddress. The
 * collection creates one such item per Item element through NewItem.
 */
using System.Xml;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// 轴映射
    /// </summary>
    public class EtherCATDeviceAxisMap : EtherCATDeviceMapBase
    {
        public DeviceAxisTypes AxisType { get; set; } = DeviceAxisTypes.Driver;

        /// <summary>
        /// 从站内的轴序号(定位模块)
        /// </summary>
        public int SubAddress { get; set; }

        /// <summary>
        /// 从站地址
        /// </summary>
        public int Address
        {
            // Read from the linked slave, so it is 0 when no slave is linked, unlike the saved
            // SlaveAddress.
            get { return Slave == null ? 0 : Slave.Address; }
        }

        /// <summary>
        /// 从站名称
        /// </summary>
        public string DeviceName
        {
            get { return Slave == null ? "" : Slave.DisplayName; }
        }

        public EtherCATDeviceAxisMap(EtherCATDeviceAxisMapCollection container)
            : base(container)
        {
        }

        internal override void FromXml(XmlNode node)
        {
            base.FromXml(node);
            DeviceAxisTypes type;
            // Unknown or missing text leaves AxisType as it was, which is Driver for a new item.
            if (System.Enum.TryParse(XmlHelper.ReadXmlNodeValue(node, "AxisType"), out type))
            {
                AxisType = type;
            }
            // A missing element gives SubAddress 0.
            SubAddress = XmlHelper.ReadXmlNodeValue(node, "SubAddress", 0);
        }

        internal override void ToXml(XmlNode node)
        {
            base.ToXml(node);
            XmlHelper.WriteXmlNodeValue(node, "AxisType", AxisType.ToString());
            XmlHelper.WriteXmlNodeValue(node, "SubAddress", SubAddress);
        }
    }

    /// <summary>
    /// 轴映射集合
    /// </summary>
    public class EtherCATDeviceAxisMapCollection : EtherCATDeviceMapCollectionBase
    {
        public override EtherCATDeviceMapBase NewItem()
        {
            return new EtherCATDeviceAxisMap(this);
        }
    }
}
