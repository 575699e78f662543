/*
 * Shows a device's master settings as label/value rows in a two-column details ListView. Each
 * SetDevice call stores the device, clears the list, then adds four fixed rows (name, master
 * description, slave count and cycle time in microseconds) followed by one row per master property
 * in the dictionary's enumeration order. A null device leaves the list empty.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// 主站属性: name, master description and its master properties.
    /// </summary>
    public class MasterPropertiesTabControl : MasterTabPageControl
    {
        private ListView listView1;

        public MasterPropertiesTabControl()
        {
            InitializeComponent();
        }

        internal override void SetDevice(EcDevice dev)
        {
            base.SetDevice(dev);
            // Clearing comes before the null check, so passing null also empties the list.
            listView1.Items.Clear();
            if (dev == null)
            {
                return;
            }

            // A null device name shows as an empty cell.
            listView1.Items.Add(new ListViewItem(new string[] { AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterPropertiesTabControl_1", "名称"), dev.Name ?? "" }));
            listView1.Items.Add(new ListViewItem(new string[] { AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterPropertiesTabControl_2", "主站描述"), dev.Emi.Description }));
            listView1.Items.Add(new ListViewItem(new string[] { AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterPropertiesTabControl_3", "从站数量"), dev.Slaves.Count.ToString() }));
            listView1.Items.Add(new ListViewItem(new string[] { AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterPropertiesTabControl_4", "周期时间(us)"), dev.SettingsData.Settings.CycleTimeUs.ToString() }));
            // Each property row uses the property's description as its label and its value string
            // as its value.
            foreach (KeyValuePair<string, EcEmiProperty> pair in dev.Emi.MasterGrp.Properties)
            {
                listView1.Items.Add(new ListViewItem(new string[] { pair.Value.Description, pair.Value.Value }));
            }
        }

        private void InitializeComponent()
        {
            this.listView1 = new ListView();
            this.SuspendLayout();
            this.listView1.Dock = DockStyle.Fill;
            this.listView1.View = View.Details;
            this.listView1.FullRowSelect = true;
            this.listView1.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterPropertiesTabControl_5", "属性"), 200);
            this.listView1.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterPropertiesTabControl_6", "值"), 300);
            this.listView1.Name = "listView1";
            this.Controls.Add(this.listView1);
            this.Name = "MasterPropertiesTabControl";
            this.Size = new Size(600, 400);
            this.ResumeLayout(false);
        }
    }
}
