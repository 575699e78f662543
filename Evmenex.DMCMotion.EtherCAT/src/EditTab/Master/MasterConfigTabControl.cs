/*
 * Edits the axis map held in the shared EtherCATContext configuration, not in the device passed to
 * SetDevice. Each button opens or changes that map and then rebuilds the list through RefreshMap.
 * The list rows match the axis map by position, so the selected row index is used directly as an
 * index into AxisMap. Download is handed to the configuration form from the same context.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using EcCore;
using Evmenex.DMCMotion.EtherCAT.Env;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// 当前设备配置: the axis map of the card (add, insert, edit, remove), a summary of the IO
    /// and register maps, and the download of the whole configuration.
    /// </summary>
    public class MasterConfigTabControl : MasterTabPageControl
    {
        private ListView listView_axis;
        private Button button_add;
        private Button button_insert;
        private Button button_edit;
        private Button button_remove;
        private Button button_download;
        private Label label_maps;

        public MasterConfigTabControl()
        {
            InitializeComponent();
        }

        internal override void SetDevice(EcDevice dev)
        {
            base.SetDevice(dev);
            // The map comes from EtherCATContext, so setting a device here only refreshes the
            // view.
            RefreshMap();
        }

        private EtherCATDeviceMap DeviceMap
        {
            get { return EtherCATContext.Config.DeviceMap; }
        }

        /// <summary>
        /// 刷新映射列表
        /// </summary>
        private void RefreshMap()
        {
            // The selection is kept by position: after removing row 2 of 5, row 2 is reselected
            // and now shows the former row 3; removing the last row leaves nothing selected.
            int selected = listView_axis.SelectedIndices.Count > 0 ? listView_axis.SelectedIndices[0] : -1;
            EtherCATDeviceAxisMapCollection axisMap = DeviceMap.AxisMap;
            listView_axis.Items.Clear();
            for (int i = 0; i < axisMap.Count; i++)
            {
                EtherCATDeviceAxisMap item = axisMap[i] as EtherCATDeviceAxisMap;
                // Rows without a slave show an empty slave column, and the axis type is shown only
                // for EtherCAT maps. The first column shows the list position i, not a stored
                // number.
                string slave = item.Slave == null ? "" : string.Format("[{0}] {1}", item.Address, item.DeviceName);
                string axisType = item.MapType == DeviceMapTypes.EtherCAT ? item.AxisType.ToString() : "";
                listView_axis.Items.Add(new ListViewItem(new string[] { i.ToString(), item.MapType.ToString(), slave, axisType, item.SubAddress.ToString() }));
            }
            if (selected >= 0 && selected < listView_axis.Items.Count)
            {
                listView_axis.Items[selected].Selected = true;
            }

            label_maps.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_1", "IO输入映射:{0} IO输出映射:{1} 寄存器输入映射:{2} 寄存器输出映射:{3}"),
                DeviceMap.IOInMap.Count, DeviceMap.IOOutMap.Count, DeviceMap.RegInMap.Count, DeviceMap.RegOutMap.Count);
        }

        private int SelectedIndex
        {
            get { return listView_axis.SelectedIndices.Count > 0 ? listView_axis.SelectedIndices[0] : -1; }
        }

        private void button_add_Click(object sender, EventArgs e)
        {
            // The rows are rebuilt only when the dialog returns OK.
            DeviceMapAxisEditForm form = new DeviceMapAxisEditForm(DeviceMap.AxisMap, -1);
            if (form.ShowDialog() == DialogResult.OK)
            {
                RefreshMap();
            }
        }

        private void button_insert_Click(object sender, EventArgs e)
        {
            int index = SelectedIndex;
            // With no selection, the insert position passed is 0.
            DeviceMapAxisEditForm form = new DeviceMapAxisEditForm(DeviceMap.AxisMap, index < 0 ? 0 : index);
            if (form.ShowDialog() == DialogResult.OK)
            {
                RefreshMap();
            }
        }

        private void button_edit_Click(object sender, EventArgs e)
        {
            int index = SelectedIndex;
            if (index < 0)
            {
                return;
            }

            // Also runs on a double-click in the list, and returns when no row is selected.
            DeviceMapAxisEditForm form = new DeviceMapAxisEditForm(DeviceMap.AxisMap, DeviceMap.AxisMap[index] as EtherCATDeviceAxisMap);
            if (form.ShowDialog() == DialogResult.OK)
            {
                RefreshMap();
            }
        }

        private void button_remove_Click(object sender, EventArgs e)
        {
            int index = SelectedIndex;
            if (index < 0)
            {
                return;
            }

            // The entry is removed by object rather than by index, then the list is rebuilt.
            DeviceMap.AxisMap.Remove(DeviceMap.AxisMap[index]);
            RefreshMap();
        }

        private void button_download_Click(object sender, EventArgs e)
        {
            EtherCATConfigForm form = EtherCATContext.ConfigForm;
            // Nothing happens when the context has no configuration form.
            if (form != null)
            {
                form.DownloadConfig();
            }
        }

        private void InitializeComponent()
        {
            this.listView_axis = new ListView();
            this.button_add = new Button();
            this.button_insert = new Button();
            this.button_edit = new Button();
            this.button_remove = new Button();
            this.button_download = new Button();
            this.label_maps = new Label();
            this.SuspendLayout();
            this.listView_axis.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.listView_axis.Location = new Point(3, 3);
            this.listView_axis.Size = new Size(500, 330);
            this.listView_axis.View = View.Details;
            this.listView_axis.FullRowSelect = true;
            this.listView_axis.HideSelection = false;
            this.listView_axis.MultiSelect = false;
            this.listView_axis.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_2", "轴号"), 50);
            this.listView_axis.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_3", "映射类型"), 80);
            this.listView_axis.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_4", "从站"), 200);
            this.listView_axis.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_5", "轴类型"), 80);
            this.listView_axis.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_6", "子地址"), 60);
            this.listView_axis.Name = "listView_axis";
            this.listView_axis.DoubleClick += new EventHandler(this.button_edit_Click);
            this.button_add.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.button_add.Location = new Point(512, 3);
            this.button_add.Size = new Size(80, 25);
            this.button_add.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_7", "添加");
            this.button_add.Name = "button_add";
            this.button_add.Click += new EventHandler(this.button_add_Click);
            this.button_insert.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.button_insert.Location = new Point(512, 34);
            this.button_insert.Size = new Size(80, 25);
            this.button_insert.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_8", "插入");
            this.button_insert.Name = "button_insert";
            this.button_insert.Click += new EventHandler(this.button_insert_Click);
            this.button_edit.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.button_edit.Location = new Point(512, 65);
            this.button_edit.Size = new Size(80, 25);
            this.button_edit.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_9", "编辑");
            this.button_edit.Name = "button_edit";
            this.button_edit.Click += new EventHandler(this.button_edit_Click);
            this.button_remove.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.button_remove.Location = new Point(512, 96);
            this.button_remove.Size = new Size(80, 25);
            this.button_remove.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_10", "删除");
            this.button_remove.Name = "button_remove";
            this.button_remove.Click += new EventHandler(this.button_remove_Click);
            this.button_download.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.button_download.Location = new Point(512, 364);
            this.button_download.Size = new Size(80, 25);
            this.button_download.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl_11", "下载配置");
            this.button_download.Name = "button_download";
            this.button_download.Click += new EventHandler(this.button_download_Click);
            this.label_maps.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.label_maps.Location = new Point(3, 340);
            this.label_maps.Size = new Size(500, 20);
            this.label_maps.Name = "label_maps";
            this.Controls.AddRange(new Control[] { this.listView_axis, this.button_add, this.button_insert, this.button_edit, this.button_remove, this.button_download, this.label_maps });
            this.Name = "MasterConfigTabControl";
            this.Size = new Size(600, 400);
            this.ResumeLayout(false);
        }
    }
}
