/*
 * Builds the INI text that RTEXConfigForm.DownloadConfig sends to the card, one section per slave
 * and per register map, with CRLF line ends and values formatted by AppendFormat under the current
 * culture.
 */
using System.Text;
using Evmenex.DMCMotion.RTEX.Env;

namespace Evmenex.DMCMotion.RTEX
{
    /// <summary>
    /// 把RTEX配置打包成下载到控制卡的INI文本
    /// </summary>
    public class RTEXConfigPackge
    {
        /// <summary>
        /// 打包INI.节[RTEX]为周期和从站数,每个从站一节[SlaveN],每个寄存器映射一节[RegInN]/[RegOutN].
        /// </summary>
        public string PackIni(RTEXConfig config)
        {
            StringBuilder sb = new StringBuilder();
            RTEXDevice device = config.Device;
            AppendSection(sb, "RTEX");
            AppendValue(sb, "CycleTime", device.CycleTime);
            AppendValue(sb, "CycleCmdTime", device.CycleCmdTime);
            // SlaveNum and the section numbers follow list order, not MAC-IDs: slaves with MAC-IDs
            // 5 and 2 become [Slave0] MacId=5 and [Slave1] MacId=2.
            AppendValue(sb, "SlaveNum", device.Slaves.Count);
            for (int i = 0; i < device.Slaves.Count; i++)
            {
                RTEXDeviceSlave slave = device.Slaves[i];
                AppendSection(sb, "Slave" + i);
                AppendValue(sb, "MacId", slave.MacId);
                AppendValue(sb, "Name", slave.DevName);
                // Mode and ModbusType are written as their enum numbers, not names.
                AppendValue(sb, "Mode", (int)slave.Mode);
            }
            // Input and output maps are numbered separately from 0, e.g. [RegIn0], [RegIn1], then
            // [RegOut0]; an empty map writes no section.
            AppendRegMap(sb, "RegIn", device.RegInMap);
            AppendRegMap(sb, "RegOut", device.RegOutMap);
            return sb.ToString();
        }

        private void AppendRegMap(StringBuilder sb, string name, RTEXDeviceRegMapCollection maps)
        {
            for (int i = 0; i < maps.Count; i++)
            {
                RTEXDeviceRegMap map = maps[i];
                AppendSection(sb, name + i);
                AppendValue(sb, "MacId", map.MacId);
                AppendValue(sb, "Offset", map.Offset);
                AppendValue(sb, "ModbusAddress", map.ModbusAddress);
                AppendValue(sb, "DataSize", map.DataSize);
                AppendValue(sb, "ModbusType", (int)map.ModbusType);
            }
        }

        private void AppendSection(StringBuilder sb, string section)
        {
            sb.AppendFormat("[{0}]\r\n", section);
        }

        private void AppendValue(StringBuilder sb, string key, object value)
        {
            // A null value prints as nothing, giving e.g. "Name=" for a slave without a name.
            sb.AppendFormat("{0}={1}\r\n", key, value);
        }
    }
}
