/*
 * Defines the IO map and the register map collections. An IO map refers to one PLC variable by its
 * PDO index, entry index and subindex. The triple is what gets saved, and after a load or a bus
 * change UpdateVariable finds the variable again on the linked slave. Both collections' Update
 * methods first re-link every item's slave through the base class and only then its variable,
 * since the lookup needs the slave. The register collection also gives each entry its Modbus
 * address.
 */
using System.Collections.Generic;
using System.Xml;
using EcCore;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// IO映射
    /// </summary>
    public class EtherCATDeviceIOMap : EtherCATDeviceMapBase
    {
        public DeviceIOTypes IOType { get; set; } = DeviceIOTypes.Digital;

        /// <summary>
        /// IO点数
        /// </summary>
        public int IONum { get; set; }

        /// <summary>
        /// Stays null until a variable is set or found; the PDO triple below outlives it.
        /// </summary>
        private EcSlaveCfgVariables.Variable _Variable = null;
        private uint _PDOIndex = 0;
        private uint _PDOEntityIndex = 0;
        private uint _PDOEntitySubIndex = 0;

        /// <summary>
        /// PLC变量; the PDO triple is kept so the variable can be found again.
        /// </summary>
        public EcSlaveCfgVariables.Variable Variable
        {
            get { return _Variable; }
            set
            {
                _Variable = value;
                // A null variable resets the triple to zeros, so the next UpdateVariable finds
                // nothing to restore.
                _PDOIndex = value == null ? 0 : value.PdoIndex;
                _PDOEntityIndex = value == null ? 0 : value.PdoEntryIndex;
                _PDOEntitySubIndex = value == null ? 0 : value.PdoEntrySubIndex;
            }
        }

        public EtherCATDeviceIOMap(EtherCATDeviceIOMapCollection container)
            : base(container)
        {
        }

        /// <summary>
        /// 更新Variable
        /// </summary>
        internal void UpdateVariable()
        {
            // Cleared first, so a failed lookup or an unlinked slave leaves no variable from an
            // earlier slave, while the triple is kept for a later update.
            _Variable = null;
            if (Slave == null)
            {
                return;
            }

            _Variable = EtherCATContext.GetDeviceVariable(Slave, _PDOIndex, _PDOEntityIndex, _PDOEntitySubIndex);
        }

        internal override void FromXml(XmlNode node)
        {
            // The base class reads the slave address and links the slave before the triple is
            // read, which the UpdateVariable call below relies on.
            base.FromXml(node);
            IONum = XmlHelper.ReadXmlNodeValue(node, "IONum", 0);
            _PDOIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOIndex", 0);
            _PDOEntityIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOEntityIndex", 0);
            _PDOEntitySubIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOEntitySubIndex", 0);
            UpdateVariable();
        }

        internal override void ToXml(XmlNode node)
        {
            base.ToXml(node);
            XmlHelper.WriteXmlNodeValue(node, "IONum", IONum);
            // Written as int to match the int that FromXml reads and casts back to uint.
            XmlHelper.WriteXmlNodeValue(node, "PDOIndex", (int)_PDOIndex);
            XmlHelper.WriteXmlNodeValue(node, "PDOEntityIndex", (int)_PDOEntityIndex);
            XmlHelper.WriteXmlNodeValue(node, "PDOEntitySubIndex", (int)_PDOEntitySubIndex);
        }
    }

    /// <summary>
    /// IO映射集合
    /// </summary>
    public class EtherCATDeviceIOMapCollection : EtherCATDeviceMapCollectionBase
    {
        public override EtherCATDeviceMapBase NewItem()
        {
            return new EtherCATDeviceIOMap(this);
        }

        public override void Update()
        {
            base.Update();
            // Runs after base.Update has re-linked every slave.
            for (int i = 0; i < Count; i++)
            {
                (this[i] as EtherCATDeviceIOMap).UpdateVariable();
            }
        }
    }

    /// <summary>
    /// 寄存器映射集合
    /// </summary>
    public class EtherCATDeviceRegMapCollection : EtherCATDeviceMapCollectionBase
    {
        /// <summary>
        /// Either In or Out, fixed by the constructor.
        /// </summary>
        public EtherCATDeviceRegMapTypes RegMapType { get; private set; }

        public EtherCATDeviceRegMapCollection(EtherCATDeviceRegMapTypes type)
        {
            RegMapType = type;
        }

        public override EtherCATDeviceMapBase NewItem()
        {
            return new EtherCATDeviceRegMap(this);
        }

        /// <summary>
        /// Re-links slaves and variables, then numbers the Modbus addresses in list order: one per
        /// bit variable, one per 16-bit word of larger ones.
        /// </summary>
        public override void Update()
        {
            base.Update();
            // Addresses restart at 0 on every update and follow list order. Example: a Bit entry,
            // a 32-bit Word entry and a 16-bit Word entry get addresses 0, 1 and 3, because (32 +
            // 15) / 16 = 2 words. An entry that is neither Bit nor Word, or a Word of size 0, gets
            // an address but does not advance it.
            int address = 0;
            for (int i = 0; i < Count; i++)
            {
                EtherCATDeviceRegMap map = this[i] as EtherCATDeviceRegMap;
                map.UpdateVariable();
                map.ModbusAddress = address;
                if (map.ModbusType == EtherCATDeviceRegMap.ModbusTypes.Bit)
                {
                    address += 1;
                }
                else if (map.ModbusType == EtherCATDeviceRegMap.ModbusTypes.Word)
                {
                    address += (int)((map.DataSize + 15) / 16);
                }
            }
        }
    }
}
