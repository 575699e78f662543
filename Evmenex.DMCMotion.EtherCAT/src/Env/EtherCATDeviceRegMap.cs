/*
 * Maps one PDO variable from an EtherCAT slave's configuration to a Modbus register address. The
 * variable is identified by three PDO numbers (PDO index, entry index, entry subindex), which are
 * kept in fields apart from the variable object. ToXml writes these numbers, FromXml reads them
 * back, and UpdateVariable searches the slave's variable list for the entry with the same three
 * numbers. Name, offset, size and the Bit/Word register kind come from the resolved variable, and
 * they fall back to empty, zero or None while no variable is resolved.
 */
using System.Collections.Generic;

using System.Xml;
using EcCore;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// Modbus寄存器映射
    /// </summary>
    public class EtherCATDeviceRegMap : EtherCATDeviceMapBase
    {
        /// <summary>
        /// 寄存器类型映射
        /// </summary>
        public enum ModbusTypes
        {
            None,
            Bit,
            Word
        }

        #region private varlable

        /// <summary>
        /// PLC变量
        /// </summary>
        private EcSlaveCfgVariables.Variable _Variable = null;

        /// <summary>
        /// PLC变量
        /// </summary>
        public EcSlaveCfgVariables.Variable Variable
        {
            get { return _Variable; }
            set
            {
                // Setting a variable copies its three PDO numbers, so later calls to
                // UpdateVariable and ToXml use them. Setting null resets all three to 0.
                _Variable = value;
                if (_Variable != null)
                {
                    _PDOIndex = _Variable.PdoIndex;
                    _PDOEntityIndex = _Variable.PdoEntryIndex;
                    _PDOEntitySubIndex = _Variable.PdoEntrySubIndex;
                }
                else
                {
                    _PDOIndex = 0;
                    _PDOEntityIndex = 0;
                    _PDOEntitySubIndex = 0;
                }
            }
        }

        public string VarName
        {
            get
            {
                // Returns empty when there is no slave, even if a variable object is still held.
                if (Slave == null) return "";
                if (_Variable == null) return "";
                return _Variable.Name;
            }
        }

        private uint _PDOIndex = 0;

        public uint PDOIndex
        {
            get { return _PDOIndex; }
        }

        private uint _PDOEntityIndex = 0;

        public uint PDOEntityIndex
        {
            get { return _PDOEntityIndex; }
        }

        private uint _PDOEntitySubIndex = 0;

        public uint PDOEntitySubIndex
        {
            get { return _PDOEntitySubIndex; }
        }

        /// <summary>
        /// 偏移
        /// </summary>
        public uint Offset
        {
            get
            {
                if (_Variable == null) return 0;
                return _Variable.Offset;
            }
        }

        /// <summary>
        /// 地址
        /// </summary>
        private int _ModbusAddress = 0;

        /// <summary>
        /// 地址
        /// </summary>
        public int ModbusAddress
        {
            get { return _ModbusAddress; }
            set { _ModbusAddress = value; }
        }

        public uint DataSize
        {
            get
            {
                if (_Variable == null) return 0;
                return _Variable.Size;
            }
        }

        public ModbusTypes ModbusType
        {
            get
            {
                // Size 0 (no variable) gives None, size 1 gives Bit, and any larger size, such as
                // 16, gives Word.
                if (DataSize == 0) return ModbusTypes.None;
                else if (DataSize == 1) return ModbusTypes.Bit;
                else return ModbusTypes.Word;
            }
        }

        #endregion

        #region constructor

        public EtherCATDeviceRegMap(EtherCATDeviceRegMapCollection container)
            : base(container)
        {
        }

        #endregion

        #region public function
         

        /// <summary>
        /// 更新Variable
        /// </summary>
        public void UpdateVariable()
        {
            // The numbers are saved before the clear because they are the only search key.
            // _Variable is cleared directly, not through the setter, so when no match is found the
            // old numbers stay and ToXml writes them again.
            uint oldPDOIndex = _PDOIndex;
            uint oldPDOEntityIndex = _PDOEntityIndex;
            uint oldPDOEntitySubIndex = _PDOEntitySubIndex;
            _Variable = null;
            if (Slave != null)
            {
                EcSlaveCfgVariables vardata = Slave.VariablesData;
                IEnumerable<EcSlaveCfgVariables.Variable> vars = vardata.Variables;
                foreach (EcSlaveCfgVariables.Variable var in vars)
                {
                    // Alignment entries are skipped so they can never become the mapped variable.
                    if (var != null && var.IsAlignmentEntry == true) continue;//忽略空对齐项

                    // The first variable whose three PDO numbers all match is taken.
                    if (var.PdoIndex == oldPDOIndex && var.PdoEntryIndex == oldPDOEntityIndex
                        && var.PdoEntrySubIndex == oldPDOEntitySubIndex)//找到,之前保存的映射需要恢复
                    {
                        _Variable = var;
                        break;
                    }
                }
            }
        }

        #endregion

        #region Serialize

        /// <summary>
        /// 读取xml节点
        /// </summary>
        internal override void FromXml(XmlNode node)
        {
            base.FromXml(node);
            _ModbusAddress = XmlHelper.ReadXmlNodeValue(node, "ModbusAddress", 0);

            _PDOIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOIndex", 0);
            _PDOEntityIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOEntityIndex", 0);
            _PDOEntitySubIndex = (uint)XmlHelper.ReadXmlNodeValue(node, "PDOEntitySubIndex", 0);
            // This must run after the three numbers are read, since it searches the slave's
            // variables with them.
            UpdateVariable();
        }

        /// <summary>
        /// 写入xml节点
        /// </summary>
        internal override void ToXml(XmlNode node)
        {
            base.ToXml(node);
            XmlHelper.WriteXmlNodeValue(node, "ModbusAddress", _ModbusAddress);
            // The uint values are written through int casts, and FromXml casts them back to uint.
            XmlHelper.WriteXmlNodeValue(node, "PDOIndex", (int)PDOIndex);
            XmlHelper.WriteXmlNodeValue(node, "PDOEntityIndex", (int)PDOEntityIndex);
            XmlHelper.WriteXmlNodeValue(node, "PDOEntitySubIndex", (int)PDOEntitySubIndex);
        }

        #endregion
    }
}
