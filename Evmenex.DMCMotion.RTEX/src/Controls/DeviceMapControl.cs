/*
 * Shows the bus configuration from RTEXContext.Config as one flat details list: a row per slave,
 * then a row per input register map entry, then a row per output register map entry. The
 * constructor only builds the seven columns. Rows appear after RefreshUI, which rebuilds them all
 * from the current configuration on each call.
 */
using System.Windows.Forms;
using Evmenex.DMCMotion.RTEX.Env;

namespace Evmenex.DMCMotion.RTEX.Controls
{
    /// <summary>
    /// 设备映射:列出RTEXContext.Config中的从站(轴号为其在总线上的序号)和寄存器映射
    /// </summary>
    public class DeviceMapControl : UserControl
    {
        private ListView listView1;
        private System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DeviceMapControl));

        public DeviceMapControl()
        {
            listView1 = new ListView();
            listView1.Dock = DockStyle.Fill;
            listView1.View = View.Details;
            listView1.FullRowSelect = true;
            listView1.GridLines = true;
            // Header text comes from this control's resources by key; only the MAC-ID header is
            // fixed text.
            listView1.Columns.Add(resources.GetString("column_map"), 90);
            listView1.Columns.Add(resources.GetString("column_index"), 50);
            listView1.Columns.Add("MAC-ID", 60);
            listView1.Columns.Add(resources.GetString("column_name"), 120);
            listView1.Columns.Add(resources.GetString("column_offset"), 70);
            listView1.Columns.Add(resources.GetString("column_modbus"), 80);
            listView1.Columns.Add(resources.GetString("column_size"), 70);
            Controls.Add(listView1);
        }

        /// <summary>
        /// 按当前配置重建列表
        /// </summary>
        public void RefreshUI()
        {
            RTEXDevice device = RTEXContext.Config.Device;
            listView1.BeginUpdate();
            listView1.Items.Clear();
            for (int i = 0; i < device.Slaves.Count; i++)
            {
                RTEXDeviceSlave slave = device.Slaves[i];
                // Generic slaves are tagged with the map_axis text, and every other mode with
                // map_module.
                string map = slave.Mode == RTEXDeviceSlave.SlaveModes.Generic ? resources.GetString("map_axis") : resources.GetString("map_module");
                // Slave rows leave the last three cells empty, because offset, Modbus address and
                // size exist only on register maps. The index cell is the slave's position in the
                // list.
                listView1.Items.Add(new ListViewItem(new string[] { map, i.ToString(), slave.MacId.ToString(), slave.DevName, "", "", "" }));
            }
            AddRegMap(resources.GetString("map_regin"), device.RegInMap);
            AddRegMap(resources.GetString("map_regout"), device.RegOutMap);
            listView1.EndUpdate();
        }

        private void AddRegMap(string name, RTEXDeviceRegMapCollection maps)
        {
            for (int i = 0; i < maps.Count; i++)
            {
                RTEXDeviceRegMap m = maps[i];
                // The name column holds the ModbusType here. The index restarts at 0 for each map
                // list, so two input maps and one output map show the indexes 0, 1 and then 0.
                listView1.Items.Add(new ListViewItem(new string[] { name, i.ToString(), m.MacId.ToString(), m.ModbusType.ToString(), m.Offset.ToString(), m.ModbusAddress.ToString(), m.DataSize.ToString() }));
            }
        }
    }
}
