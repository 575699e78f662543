/*
 * Hosts both editors filled over the same area and shows at most one at a time: SetDevice shows
 * the master editor and SetSlave the slave editor, each hiding the other before loading. A device
 * or slave picked in the master editor's topology is sent on to the tree view, so SetTreeView must
 * be called before those picks take effect.
 */
using System;
using System.Windows.Forms;
using EcCore;
using Evmenex.DMCMotion.EtherCAT.EditTab.Master;
using Evmenex.DMCMotion.EtherCAT.EditTab.Slave;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// 设备编辑器: shows the master editor for a device and the slave editor for a slave.
    /// </summary>
    public class DeviceEditor : UserControl
    {
        private MasterTabControl _MasterTab = null;
        private SlaveTabControl _SlaveTab = null;
        private EtherCATTreeView _TreeView = null;

        public DeviceEditor()
        {
            _MasterTab = new MasterTabControl();
            _MasterTab.Dock = DockStyle.Fill;
            _MasterTab.Visible = false;
            // Only the master editor's DeviceSelected is handled; the handler treats its sender as
            // the picked device or slave.
            _MasterTab.DeviceSelected += new EventHandler(MasterTab_DeviceSelected);

            _SlaveTab = new SlaveTabControl();
            _SlaveTab.Dock = DockStyle.Fill;
            _SlaveTab.Visible = false;

            this.Controls.Add(_MasterTab);
            this.Controls.Add(_SlaveTab);
        }

        /// <summary>
        /// 主站编辑控件
        /// </summary>
        public MasterTabControl MasterTab
        {
            get { return _MasterTab; }
        }

        /// <summary>
        /// 从站编辑控件
        /// </summary>
        public SlaveTabControl SlaveTab
        {
            get { return _SlaveTab; }
        }

        /// <summary>
        /// The same explorer is passed to both editors.
        /// </summary>
        public void SetExplorer(ProjectExplorerControl exp)
        {
            _MasterTab.SetExplorer(exp);
            _SlaveTab.SetExplorer(exp);
        }

        public void SetTreeView(EtherCATTreeView tv)
        {
            _TreeView = tv;
        }

        public void SetDevice(EcDevice dev)
        {
            _SlaveTab.Visible = false;
            _MasterTab.SetDevice(dev);
            _MasterTab.Visible = true;
        }

        public void SetSlave(EcSlave slave)
        {
            _MasterTab.Visible = false;
            _SlaveTab.SetSlave(slave);
            _SlaveTab.Visible = true;
        }

        /// <summary>
        /// A click in the topology selects that device or slave in the tree, which opens it here.
        /// </summary>
        private void MasterTab_DeviceSelected(object sender, EventArgs e)
        {
            // Does nothing without a tree view or without a picked object.
            if (sender == null || _TreeView == null)
            {
                return;
            }

            _TreeView.SelectDevice(sender);
        }
    }
}
