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

        public DeviceMapControl()
        {
            listView1 = new ListView();
            listView1.Dock = DockStyle.Fill;
            listView1.View = View.Details;
            listView1.FullRowSelect = true;
            listView1.GridLines = true;
            listView1.Columns.Add("映射", 90);
            listView1.Columns.Add("序号", 50);
            listView1.Columns.Add("MAC-ID", 60);
            listView1.Columns.Add("名称", 120);
            listView1.Columns.Add("偏移地址", 70);
            listView1.Columns.Add("Modbus地址", 80);
            listView1.Columns.Add("数据大小", 70);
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
                string map = slave.Mode == RTEXDeviceSlave.SlaveModes.Generic ? "轴" : "模块";
                listView1.Items.Add(new ListViewItem(new string[] { map, i.ToString(), slave.MacId.ToString(), slave.DevName, "", "", "" }));
            }
            AddRegMap("输入寄存器", device.RegInMap);
            AddRegMap("输出寄存器", device.RegOutMap);
            listView1.EndUpdate();
        }

        private void AddRegMap(string name, RTEXDeviceRegMapCollection maps)
        {
            for (int i = 0; i < maps.Count; i++)
            {
                RTEXDeviceRegMap m = maps[i];
                listView1.Items.Add(new ListViewItem(new string[] { name, i.ToString(), m.MacId.ToString(), m.ModbusType.ToString(), m.Offset.ToString(), m.ModbusAddress.ToString(), m.DataSize.ToString() }));
            }
        }
    }
}
