/*
 * Edits one existing axis map entry or adds new entries to an axis map collection, offering the
 * None, EtherCAT and Virtual map types. The constructor picks the mode: a non-null entry means
 * edit, otherwise an insert index is kept (-1 appends). On load the combo boxes are filled and, in
 * edit mode, set from the entry, then MapTypeChanged shows the matching panel. OK refuses an
 * EtherCAT slave that another entry already uses, unless that entry is a Locate axis with a
 * different sub-address. It then creates entries when adding (several at once for Virtual), writes
 * the type, slave and sub-address into the entry, and closes with DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Evmenex.DMCMotion.EtherCAT.Env;
using DY.Core.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// 轴映射编辑窗口
    /// </summary>
    public partial class DeviceMapAxisEditForm : Form
    {
        /// <summary>
        /// 映射类型
        /// </summary>
        class ComboBoxItemMapType
        {
            /// <summary>
            /// 映射类型
            /// </summary>
            public DeviceMapTypes Type
            {
                get { return _Type; }
            }
            private DeviceMapTypes _Type = DeviceMapTypes.None;
            /// <summary>
            /// Instantiates a new instance of the <see cref="ComboBoxItemMapType"/> class.
            /// </summary>
            /// <param name="type">The type.</param>
            public ComboBoxItemMapType(DeviceMapTypes type)
            {
                _Type = type;
            }
            /// <summary>
            /// Returns a <see cref="System.String"/> that represents this instance.
            /// </summary>
            public override string ToString()
            {
                // The combo box shows each item through ToString, so this is the text the user
                // sees. EtherCAT and CAN come back as fixed text, and the other cases go through
                // AppGlobal.GetString with a resource key and a default string.
                switch (_Type)
                {
                    case DeviceMapTypes.None:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_5", "无");
                    case DeviceMapTypes.EtherCAT:
                        return "EtherCAT";
                    case DeviceMapTypes.CAN:
                        return "CAN";
                    case DeviceMapTypes.Virtual:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_2", "虚拟");
                    case DeviceMapTypes.Local:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_3", "本地");
                    default:
                        // Any enum value not listed above shows as the unknown text.
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_4", "未知");
                }
            }
        }

        /// <summary>
        /// 轴类型
        /// </summary>
        class ComboBoxItemAxisType
        {
            /// <summary>
            /// 轴类型
            /// </summary>
            public DeviceAxisTypes Type
            {
                get { return _Type; }
            }
            private DeviceAxisTypes _Type = DeviceAxisTypes.None;
            /// <summary>
            /// Instantiates a new instance of the <see cref="ComboBoxItemAxisType"/> class.
            /// </summary>
            /// <param name="type">The type.</param>
            public ComboBoxItemAxisType(DeviceAxisTypes type)
            {
                _Type = type;
            }
            /// <summary>
            /// Returns a <see cref="System.String"/> that represents this instance.
            /// </summary>
            public override string ToString()
            {
                // Only Driver and Locate are ever added to the axis combo box, but None and any
                // other value still get a display text here.
                switch (_Type)
                {
                    case DeviceAxisTypes.None:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_5", "无");
                    case DeviceAxisTypes.Driver:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_6", "驱动器");
                    case DeviceAxisTypes.Locate:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_7", "定位模块");
                    default:
                        return AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_4", "未知");
                }
            }
        }



        #region private variable

        /// <summary>
        /// 轴映射集合
        /// </summary>
        private EtherCATDeviceAxisMapCollection _AxisMap = null;

        /// <summary>
        /// 轴映射
        /// </summary>
        private EtherCATDeviceAxisMap _AxisMapItem = null;

        /// <summary>
        /// 插入位置
        /// </summary>
        private int _InsertIndex = -1;

        /// <summary>
        /// 关联从站
        /// </summary>
        private EcSlave _MapSlave = null;

        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceMapAxisEditForm"/> class.
        /// </summary>
        /// <param name="axismap">The axismap.</param>
        /// <param name="axismapitem">The axismapitem.</param>
        public DeviceMapAxisEditForm(EtherCATDeviceAxisMapCollection axismap, EtherCATDeviceAxisMap axismapitem)
        {
            InitializeComponent();

            // A null axismapitem puts the form in add mode and a non-null one in edit mode. In
            // edit mode the entry's current slave becomes the starting choice for the slave picker
            // and for the save.
            _AxisMap = axismap;
            _AxisMapItem = axismapitem;
            if (_AxisMapItem != null)
            {
                _MapSlave = _AxisMapItem.Slave;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceMapAxisEditForm"/> class.
        /// </summary>
        /// <param name="axismap">The axismap.</param>
        /// <param name="insertindex">The insertindex.</param>
        public DeviceMapAxisEditForm(EtherCATDeviceAxisMapCollection axismap, int insertindex)
            : this(axismap, null)
        {
            // The field default of -1 means append at the end of the collection. A value of 0 or
            // more means insert at that index.
            _InsertIndex = insertindex;
        }


        /// <summary>
        /// Handles the Load event of the DeviceMapAxisEditForm control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void DeviceMapAxisEditForm_Load(object sender, EventArgs e)
        {
            // Only three map types are offered, and their order matters because the next line
            // picks Virtual with SelectedIndex 2.
            comboBox_maptype.Items.Add(new ComboBoxItemMapType(DeviceMapTypes.None));
            comboBox_maptype.Items.Add(new ComboBoxItemMapType(DeviceMapTypes.EtherCAT));
            comboBox_maptype.Items.Add(new ComboBoxItemMapType(DeviceMapTypes.Virtual));
            // Virtual is the default for a new entry. In edit mode it stays selected only if the
            // entry's own type matches none of the three items, for example CAN or Local.
            comboBox_maptype.SelectedIndex = 2;

            // This order ties index 0 to Driver and index 1 to Locate. button_ok_Click and
            // comboBox_axistype_SelectedIndexChanged both rely on those indexes.
            comboBox_axistype.Items.Add(new ComboBoxItemAxisType(DeviceAxisTypes.Driver));
            comboBox_axistype.Items.Add(new ComboBoxItemAxisType(DeviceAxisTypes.Locate));
            // Moving from no selection to index 0 raises SelectedIndexChanged, which disables the
            // sub-address box for Driver.
            comboBox_axistype.SelectedIndex = 0;

            if (_AxisMapItem != null)
            {
                // The slave text is built from the entry's stored Address and DeviceName, not from
                // _MapSlave.
                textBox_slave.Text = string.Format("[{0}] {1}", _AxisMapItem.Address, _AxisMapItem.DeviceName);
                foreach (ComboBoxItemMapType item in comboBox_maptype.Items)
                {
                    if (item.Type == _AxisMapItem.MapType)
                    {
                        comboBox_maptype.SelectedItem = item;
                        break;
                    }
                }
                // There is no break here, so the last matching item wins. An AxisType that matches
                // neither item leaves Driver selected.
                foreach (ComboBoxItemAxisType item in comboBox_axistype.Items)
                {
                    if (item.Type == _AxisMapItem.AxisType)
                    {
                        comboBox_axistype.SelectedItem = item;
                    }
                }
                // The sub-address control accepts 0 to 1: its Minimum is the default 0 and its
                // Maximum is set to 1 in the designer.
                numericUpDown_SubAddress.Value = (decimal)_AxisMapItem.SubAddress;
            }
            else
            {
                // In add mode the Virtual batch count starts at 1, and its control allows up to
                // 10000.
                numericUpDown_num.Value = 1;
            }

            // This is called directly so the panels match the final selection even when the
            // assignments above raised no change event, for example when the selected item did not
            // change.
            MapTypeChanged();
        }

        /// <summary>
        /// Handles the Click event of the button_ok control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void button_ok_Click(object sender, EventArgs e)
        {
            // No selection is treated as None.
            DeviceMapTypes maptype = DeviceMapTypes.None;
            if (comboBox_maptype.SelectedItem != null)
            {
                maptype = (comboBox_maptype.SelectedItem as ComboBoxItemMapType).Type;
            }

            #region 判断EtherCAT从站是否已添加，扩充轴不需要判断

            // In add mode every entry already on the chosen slave is checked. For example, an
            // existing Locate entry with sub-address 0 lets a new entry with sub-address 1 through
            // but blocks sub-address 0, and an existing Driver entry on that slave blocks every
            // new one.
            if (_AxisMapItem == null)
            {
                if (maptype == DeviceMapTypes.EtherCAT)
                {
                    int subaddress = decimal.ToInt32(numericUpDown_SubAddress.Value);
                    for (int i = 0; i < _AxisMap.Count; i++)
                    {
                        EtherCATDeviceAxisMap item = _AxisMap[i] as EtherCATDeviceAxisMap;
                        // Entries are matched to the chosen slave by reference.
                        if (item.Slave == _MapSlave)
                        {
                            bool isok = true;
                            if (item.AxisType == DeviceAxisTypes.Locate)//如果映射的是定位轴
                            {
                                if (item.SubAddress == subaddress)//并且定位器地址也一致，则不允许
                                {
                                    isok = false;
                                }
                            }
                            else
                            {
                                isok = false;
                            }
                            
                            if (isok == false)
                            {
                                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_1", "从站已添加!请选择其他从站."));
                                return;
                            }
                        }
                    }
                }
            }
            else
            {
                // When editing, another entry on the same slave blocks the save unless it is a
                // Locate axis with a different sub-address.
                if (maptype == DeviceMapTypes.EtherCAT)
                {
                    int subaddress = decimal.ToInt32(numericUpDown_SubAddress.Value);
                    for (int i = 0; i < _AxisMap.Count; i++)
                    {
                        EtherCATDeviceAxisMap item = _AxisMap[i] as EtherCATDeviceAxisMap;
                        // The entry being edited is skipped so it cannot conflict with itself. The
                        // condition gives the same result as the add-mode check above.
                        if (item != _AxisMapItem && item.Slave == _MapSlave
                            && (item.AxisType != DeviceAxisTypes.Locate || item.SubAddress == subaddress))
                        {
                            MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.DeviceMapAxisEditForm_1", "从站已添加!请选择其他从站."));
                            return;
                        }
                    }
                }
            }
            #endregion

            #region 虚拟轴的批量处理
            if (_AxisMapItem == null)
            {
                if (maptype == DeviceMapTypes.Virtual)
                {
                    // For a Virtual add, num entries are built first and then placed with a single
                    // InsertRange at _InsertIndex, or AddRange at the end. Each entry gets MapType
                    // Virtual, no slave and sub-address 0, and its AxisType is left as NewItem
                    // produced it.
                    List<EtherCATDeviceMapBase> items = new List<EtherCATDeviceMapBase>();

                    int num = decimal.ToInt32(numericUpDown_num.Value);
                    for (int i = 0; i < num; i++)
                    {
                        EtherCATDeviceAxisMap item = _AxisMap.NewItem() as EtherCATDeviceAxisMap;

                        item.MapType = maptype;
                        item.Slave = null;
                        item.SubAddress = 0;

                        items.Add(item);
                    }
                    if (_InsertIndex >= 0)
                    {
                        _AxisMap.InsertRange(_InsertIndex, items);
                    }
                    else
                    {
                        _AxisMap.AddRange(items);
                    }
                }
                else
                {
                    // For None and EtherCAT one entry is created and placed. It then becomes
                    // _AxisMapItem, so the block below fills it in exactly like an edited entry.
                    _AxisMapItem = _AxisMap.NewItem() as EtherCATDeviceAxisMap;
                    if (_InsertIndex >= 0)
                    {
                        _AxisMap.Insert(_InsertIndex, _AxisMapItem);
                    }
                    else
                    {
                        _AxisMap.Add(_AxisMapItem);
                    }
                }
            }

            #endregion


            // After a Virtual batch _AxisMapItem is still null, so this block is skipped and the
            // batch entries keep only the values set in the loop.
            if (_AxisMapItem != null)
            {
                _AxisMapItem.MapType = maptype;
                // None and Virtual clear the slave and sub-address and leave AxisType unchanged.
                if (maptype == DeviceMapTypes.None || maptype == DeviceMapTypes.Virtual)
                {
                    _AxisMapItem.Slave = null;
                    _AxisMapItem.SubAddress = 0;
                }
                else if (maptype == DeviceMapTypes.EtherCAT)
                {
                    // The mapping goes by index. Driver forces sub-address 0, and with no
                    // selection (-1) neither case runs, so AxisType and SubAddress keep their
                    // previous values.
                    switch (comboBox_axistype.SelectedIndex)
                    {
                        case 0:
                            _AxisMapItem.AxisType = DeviceAxisTypes.Driver;
                            _AxisMapItem.SubAddress = 0;
                            break;
                        case 1:
                            _AxisMapItem.AxisType = DeviceAxisTypes.Locate;
                            _AxisMapItem.SubAddress = decimal.ToInt32(numericUpDown_SubAddress.Value);
                            break;
                    }
                    // This is the slave picked through button_select_Click, or the edited entry's
                    // original slave if none was picked.
                    _AxisMapItem.Slave = _MapSlave;
                }
            }

            // The collection has already been changed by this point. DialogResult is what the
            // caller gets back from ShowDialog.
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Handles the Click event of the button_cancel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void button_cancel_Click(object sender, EventArgs e)
        {
            // The collection is left as it was, because every change happens only in
            // button_ok_Click.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        #region Event

        /// <summary>
        /// 映射类型修改
        /// </summary>
        private void MapTypeChanged()
        {
            // panel1 holds the slave, axis type and sub-address controls, and panel2 holds the
            // Virtual batch count. panel2 is shown only when adding Virtual entries, because the
            // count is read only in add mode.
            DeviceMapTypes maptype = DeviceMapTypes.None;
            if (comboBox_maptype.SelectedItem != null)
            {
                maptype = (comboBox_maptype.SelectedItem as ComboBoxItemMapType).Type;
            }

            switch (maptype)
            {
                // None keeps the slave panel visible but disabled. Types not handled in this
                // switch leave both panels as they were.
                case DeviceMapTypes.None:
                    panel1.Enabled = false;
                    panel1.Visible = true;
                    panel2.Visible = false;
                    break;
                case DeviceMapTypes.EtherCAT:
                    panel1.Enabled = true;
                    panel1.Visible = true;
                    panel2.Visible = false;
                    break;
                case DeviceMapTypes.Virtual:
                    panel1.Enabled = false;
                    if (_AxisMapItem != null)
                    {
                        panel1.Visible = true;
                        panel2.Visible = false;
                    }
                    else
                    {
                        panel1.Visible = false;
                        panel2.Visible = true;
                    }
                    break;
            }
        }

        /// <summary>
        /// Handles the SelectedIndexChanged event of the comboBox_maptype control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void comboBox_maptype_SelectedIndexChanged(object sender, EventArgs e)
        {
            MapTypeChanged();
        }

        /// <summary>
        /// Handles the Click event of the button_select control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void button_select_Click(object sender, EventArgs e)
        {
            // The picker opens on the current slave, and only an OK result changes _MapSlave. OK
            // with no slave chosen clears both the field and the text box.
            DeviceMapSelectSlaveForm form = new DeviceMapSelectSlaveForm();
            form.Slave = _MapSlave;
            DialogResult dr = form.ShowDialog();
            if (dr == DialogResult.OK)
            {
                EcSlave slave = form.Slave;
                if (slave != null)
                {
                    _MapSlave = slave;
                    textBox_slave.Text = string.Format("[{0}] {1}", _MapSlave.Address, _MapSlave.Name);
                }
                else
                {
                    _MapSlave = null;
                    textBox_slave.Text = "";
                }
            }
        }

        /// <summary>
        /// Handles the SelectedIndexChanged event of the comboBox_axistype control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void comboBox_axistype_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 0 is Driver, which stores no sub-address, so the box is disabled. Any other
            // index, including -1, enables it.
            if (comboBox_axistype.SelectedIndex == 0)
            {
                numericUpDown_SubAddress.Enabled = false;
            }
            else
            {
                numericUpDown_SubAddress.Enabled = true;
            }
        }

        #endregion
    }
}
