/*
 * Describes one register mapping for an RTEX device: an offset, a Modbus address and a data size,
 * on top of what the base map class holds. The Modbus access type is not stored but derived from
 * DataSize. The three numbers round-trip through XML values of the same names, after the base
 * class handles its own part.
 */
using Evmenex.DMCMotion.Util;
using System.Windows.Forms;
using System.Xml;

namespace Evmenex.DMCMotion.RTEX.Env
{
    /// <summary>
    /// 寄存器映射
    /// </summary>
    public class RTEXDeviceRegMap : RTEXDeviceMapBase
    {
        /// <summary>
        /// 偏移地址
        /// </summary>
        public int Offset
        {
            get { return _Offset; }
            set { _Offset = value; }
        }
        /// <summary>
        /// Modbus地址
        /// </summary>
        public int ModbusAddress
        {
            get { return _ModbusAddress; }
            set { _ModbusAddress = value; }
        }
        /// <summary>
        /// 数据大小
        /// </summary>
        public int DataSize
        {
            get { return _DataSize; }
            set { _DataSize = value; }
        }
        /// <summary>
        /// ModbusType
        /// </summary>
        public ModbusTypes ModbusType
        {
            // DataSize 0 or negative gives None, exactly 1 gives Bit, and anything larger, e.g.
            // 16, gives Word.
            get
            {
                if (DataSize <= 0)
                    return ModbusTypes.None;
                if (DataSize == 1)
                    return ModbusTypes.Bit;
                else
                    return ModbusTypes.Word;
            }
        }
        public enum ModbusTypes
        {
            None,
            /// <summary>
            /// 位
            /// </summary>
            Bit,
            /// <summary>
            /// 字
            /// </summary>
            Word
        }
        private int _Offset = 0;
        private int _ModbusAddress = 0;
        private int _DataSize = 0;

        public RTEXDeviceRegMap(RTEXDeviceRegMapCollection container) : base(container)
        {
        }
        /// <summary>
        /// Missing values read as 0, so a map without DataSize reports ModbusType None.
        /// </summary>
        internal override void FromXml(XmlNode node)
        {
            base.FromXml(node);
            _ModbusAddress = XmlHelper.ReadXmlNodeValue(node, "ModbusAddress", 0);
            _Offset = XmlHelper.ReadXmlNodeValue(node, "Offset", 0);
            _DataSize = XmlHelper.ReadXmlNodeValue(node, "DataSize", 0);
        }
        /// <summary>
        /// Writes under the same names FromXml reads, so a saved map reloads with the same three
        /// values.
        /// </summary>
        internal override void ToXml(XmlNode node)
        {
            base.ToXml(node);
            XmlHelper.WriteXmlNodeValue(node, "ModbusAddress", _ModbusAddress);
            XmlHelper.WriteXmlNodeValue(node, "Offset", _Offset);
            XmlHelper.WriteXmlNodeValue(node, "DataSize", _DataSize);
        }
    }
}
