/*
 * Base of every map entry: it holds the map type, the owning collection and the linked slave. The
 * slave object itself is not saved; its address is. UpdateSlave turns that address back into a
 * slave of EtherCATContext.Device after a load or a bus change. Setting Slave records the address
 * at once, so ToXml has it to write.
 */
using System.Xml;
using EcCore;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// 映射项基类: 映射类型及所映射的从站
    /// </summary>
    public class EtherCATDeviceMapBase
    {
        /// <summary>
        /// Set only by the constructor; adding the item to another collection with Add or Insert
        /// does not change it.
        /// </summary>
        private EtherCATDeviceMapCollectionBase _Container = null;

        /// <summary>
        /// 所属集合
        /// </summary>
        public EtherCATDeviceMapCollectionBase Container
        {
            get { return _Container; }
        }

        public DeviceMapTypes MapType { get; set; } = DeviceMapTypes.None;

        private EcSlave _Slave = null;

        /// <summary>
        /// 映射的从站
        /// </summary>
        public EcSlave Slave
        {
            get { return _Slave; }
            set
            {
                _Slave = value;
                _SlaveAddress = _Slave == null ? 0 : _Slave.Address;
            }
        }

        private int _SlaveAddress = 0;

        /// <summary>
        /// 从站地址(保存及恢复用)
        /// </summary>
        public int SlaveAddress
        {
            get { return _SlaveAddress; }
        }

        public EtherCATDeviceMapBase(EtherCATDeviceMapCollectionBase container)
        {
            _Container = container;
        }

        /// <summary>
        /// A slave still on the current device is kept and its new address noted; otherwise the
        /// slave is found again by its saved address. The address is kept when no slave has it.
        /// </summary>
        internal void UpdateSlave()
        {
            EcDevice dev = EtherCATContext.Device;
            // A slave still on the bus keeps its link, and its current address replaces the saved
            // one.
            if (dev != null && _Slave != null && dev.Slaves.Contains(_Slave))
            {
                _SlaveAddress = _Slave.Address;
                return;
            }

            // From here the slave is looked up by its saved address, and address 0 is not looked
            // up at all. Example: a saved address of 1002 with a bus slave at 1002 links that
            // slave. With no match, Slave stays null but 1002 is kept for a later update.
            int address = _SlaveAddress;
            _Slave = null;
            if (dev == null || address == 0)
            {
                return;
            }

            foreach (EcSlave slave in dev.Slaves)
            {
                if (slave.Address == address)
                {
                    _Slave = slave;
                    break;
                }
            }
        }

        internal virtual void FromXml(XmlNode node)
        {
            DeviceMapTypes type;
            // Unknown or missing text leaves MapType as it was, which is None for a new item.
            if (System.Enum.TryParse(XmlHelper.ReadXmlNodeValue(node, "MapType"), out type))
            {
                MapType = type;
            }

            _SlaveAddress = XmlHelper.ReadXmlNodeValue(node, "SlaveAddress", 0);
            UpdateSlave();
        }

        internal virtual void ToXml(XmlNode node)
        {
            XmlHelper.WriteXmlNodeValue(node, "MapType", MapType.ToString());
            // The address from the last link or load, not a fresh read from the slave.
            XmlHelper.WriteXmlNodeValue(node, "SlaveAddress", _SlaveAddress);
        }
    }
}
