/*
 * Hosts the master device's editing pages in one tab control and draws the bus topology next to
 * the EtherCAT cycle time. SetDevice hands the device to every child page, fills the cycle-time
 * list from the shared configuration and rebuilds the topology tree from the device's enabled and
 * disabled slaves. Clicking a tree entry raises DeviceSelected with the slave or device behind it.
 * Changing the cycle time writes the new value to both EtherCATContext.Config and the device's
 * settings. The _IsInit flag keeps programmatic selection changes from being saved, and four of
 * the six pages can be hidden or shown with SetAdvOptVisible.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.EtherCAT.Controls;
using Evmenex.DMCMotion.EtherCAT.Env;
using Evmenex.DMCMotion.EtherCAT.Properties;
using Evmenex.DMCMotion.Motions;
using EcCore;
using EcEniEngine;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// 主站信息编辑控件
    /// </summary>
    public class MasterTabControl : TabControlBase
    {
        private TabControl tabControl1;
        private TabPage tabPage1;
        private MasterPropertiesTabControl masterPropertiesTabControlcs1;
        private TabPage tabPage2;
        private MasterProcessDataImageTabControl masterProcessDataImageTabControl1;
        private TabPage tabPage3;
        private MasterConfigTabControl masterConfigTabControl1;
        private TabPage tabPage4;
        private TopFigureControl topFigureControl1;
        private TextBox textBox_cycle;
        private Label label2;
        private ComboBox comboBox_cycle;
        private Label label1;
        private TabPage tabPage5;
        private MasterAdvancedOptionsTabControl masterAdvancedOptionsTabControl1;
        private TabPage tabPage6;
        private MasterDCTabControl masterDCTabControl1;

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MasterTabControl));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.textBox_cycle = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBox_cycle = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.topFigureControl1 = new Evmenex.DMCMotion.EtherCAT.Controls.TopFigureControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.masterPropertiesTabControlcs1 = new Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterPropertiesTabControl();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.masterProcessDataImageTabControl1 = new Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.masterConfigTabControl1 = new Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterConfigTabControl();
            this.tabPage5 = new System.Windows.Forms.TabPage();
            this.masterAdvancedOptionsTabControl1 = new Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterAdvancedOptionsTabControl();
            this.tabPage6 = new System.Windows.Forms.TabPage();
            this.masterDCTabControl1 = new Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterDCTabControl();
            this.tabControl1.SuspendLayout();
            this.tabPage4.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.tabPage5.SuspendLayout();
            this.tabPage6.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage4);
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Controls.Add(this.tabPage3);
            this.tabControl1.Controls.Add(this.tabPage5);
            this.tabControl1.Controls.Add(this.tabPage6);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // 
            // tabPage4
            // 
            this.tabPage4.Controls.Add(this.textBox_cycle);
            this.tabPage4.Controls.Add(this.label2);
            this.tabPage4.Controls.Add(this.comboBox_cycle);
            this.tabPage4.Controls.Add(this.label1);
            this.tabPage4.Controls.Add(this.topFigureControl1);
            resources.ApplyResources(this.tabPage4, "tabPage4");
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.UseVisualStyleBackColor = true;
            // 
            // textBox_cycle
            // 
            resources.ApplyResources(this.textBox_cycle, "textBox_cycle");
            this.textBox_cycle.Name = "textBox_cycle";
            this.textBox_cycle.ReadOnly = true;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // comboBox_cycle
            // 
            this.comboBox_cycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_cycle.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_cycle, "comboBox_cycle");
            this.comboBox_cycle.Name = "comboBox_cycle";
            this.comboBox_cycle.SelectedIndexChanged += new System.EventHandler(this.comboBox_cycle_SelectedIndexChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // topFigureControl1
            // 
            resources.ApplyResources(this.topFigureControl1, "topFigureControl1");
            this.topFigureControl1.Name = "topFigureControl1";
            this.topFigureControl1.Click += new System.EventHandler(this.topFigureControl1_Click);
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.masterPropertiesTabControlcs1);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // masterPropertiesTabControlcs1
            // 
            resources.ApplyResources(this.masterPropertiesTabControlcs1, "masterPropertiesTabControlcs1");
            this.masterPropertiesTabControlcs1.Name = "masterPropertiesTabControlcs1";
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.masterProcessDataImageTabControl1);
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // masterProcessDataImageTabControl1
            // 
            resources.ApplyResources(this.masterProcessDataImageTabControl1, "masterProcessDataImageTabControl1");
            this.masterProcessDataImageTabControl1.Name = "masterProcessDataImageTabControl1";
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.masterConfigTabControl1);
            resources.ApplyResources(this.tabPage3, "tabPage3");
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // masterConfigTabControl1
            // 
            resources.ApplyResources(this.masterConfigTabControl1, "masterConfigTabControl1");
            this.masterConfigTabControl1.Name = "masterConfigTabControl1";
            // 
            // tabPage5
            // 
            resources.ApplyResources(this.tabPage5, "tabPage5");
            this.tabPage5.Controls.Add(this.masterAdvancedOptionsTabControl1);
            this.tabPage5.Name = "tabPage5";
            this.tabPage5.UseVisualStyleBackColor = true;
            // 
            // masterAdvancedOptionsTabControl1
            // 
            resources.ApplyResources(this.masterAdvancedOptionsTabControl1, "masterAdvancedOptionsTabControl1");
            this.masterAdvancedOptionsTabControl1.Name = "masterAdvancedOptionsTabControl1";
            // 
            // tabPage6
            // 
            this.tabPage6.Controls.Add(this.masterDCTabControl1);
            resources.ApplyResources(this.tabPage6, "tabPage6");
            this.tabPage6.Name = "tabPage6";
            this.tabPage6.UseVisualStyleBackColor = true;
            // 
            // masterDCTabControl1
            // 
            resources.ApplyResources(this.masterDCTabControl1, "masterDCTabControl1");
            this.masterDCTabControl1.Name = "masterDCTabControl1";
            // 
            // MasterTabControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "MasterTabControl";
            this.Load += new System.EventHandler(this.MasterTabControl_Load);
            this.tabControl1.ResumeLayout(false);
            this.tabPage4.ResumeLayout(false);
            this.tabPage4.PerformLayout();
            this.tabPage1.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.tabPage3.ResumeLayout(false);
            this.tabPage5.ResumeLayout(false);
            this.tabPage6.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Set only by SetDevice. The cycle handler checks it for null, and the Properties page
        /// reloads from it.
        /// </summary>
        EcDevice _Device = null;
        /// <summary>
        /// 当前选择的设备
        /// </summary>
        public EcDevice Device
        {
            get { return _Device; }
        }
        /// <summary>
        /// Set while code, not the user, changes comboBox_cycle's selection, so
        /// comboBox_cycle_SelectedIndexChanged ignores those changes. It is separate from the flag
        /// of the same name in the DC page.
        /// </summary>
        bool _IsInit = false;

        /// <summary>
        /// 从站选中事件
        /// </summary>
        public event EventHandler DeviceSelected;
        /// <summary>
        /// 激发DeviceSelected
        /// </summary>
        /// <param name="obj"></param>
        protected void OnDeviceSelected(object obj)
        {
            // Subscribers receive the selected object as sender and null event arguments.
            if (DeviceSelected != null)
            {
                DeviceSelected(obj, null);
            }
        }

        /// <summary>
        /// 默认构造
        /// </summary>
        public MasterTabControl()
        {
            InitializeComponent();

            this.masterPropertiesTabControlcs1.SetParent(this);
            this.masterProcessDataImageTabControl1.SetParent(this);
            this.masterConfigTabControl1.SetParent(this);
            this.masterAdvancedOptionsTabControl1.SetParent(this);
            this.masterDCTabControl1.SetParent(this);

            // tabPage5 is present after InitializeComponent, so this removes tabPage2, tabPage3,
            // tabPage5 and tabPage6. Only tabPage4 and tabPage1 remain until
            // SetAdvOptVisible(true) is called.
            SetAdvOptVisible(false);
        }

        /// <summary>
        /// 加载完成
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void MasterTabControl_Load(object sender, EventArgs e)
        {
        }



        /// <summary>
        /// 关联Explorer
        /// </summary>
        /// <param name="exp"></param>
        internal override void SetExplorer(ProjectExplorerControl exp)
        {
            base.SetExplorer(exp);
            this.masterPropertiesTabControlcs1.SetExplorer(exp);
            this.masterProcessDataImageTabControl1.SetExplorer(exp);
            this.masterConfigTabControl1.SetExplorer(exp);
            this.masterAdvancedOptionsTabControl1.SetExplorer(exp);
            this.masterDCTabControl1.SetExplorer(exp);
        }

        /// <summary>
        /// 设置当前设备
        /// </summary>
        /// <param name="dev"></param>
        internal void SetDevice(EcDevice dev)
        {
            // Guards the list refill and the selection below, both of which raise
            // SelectedIndexChanged, from being saved as a user choice.
            _IsInit = true;
            _Device = dev;

            MotionControllerBase mc = EtherCATContext.Motion;
            EtherCATConfig cfg = EtherCATContext.Config;

            // The list is rebuilt on every call with the same six cycle times, stored as boxed
            // ints.
            comboBox_cycle.Items.Clear();
            comboBox_cycle.Items.Add((int)125);
            comboBox_cycle.Items.Add((int)250);
            comboBox_cycle.Items.Add((int)500);
            comboBox_cycle.Items.Add((int)1000);
            comboBox_cycle.Items.Add((int)2000);
            comboBox_cycle.Items.Add((int)4000);

            // The selection is matched by equality against those ints, so it picks the configured
            // cycle time when that time is one of the six values.
            comboBox_cycle.SelectedItem = cfg.Device.CycleTime;

            // The text box shows the cycle time read from the controller, which can differ from
            // the configured value chosen in the list.
            RefreshCycleTime();

            //当前设备的参数加载
            masterPropertiesTabControlcs1.SetDevice(dev);

            //当前设备
            masterProcessDataImageTabControl1.SetDevice(dev);

            //当前设备配置
            masterConfigTabControl1.SetDevice(dev);

            //当前设备高级选项
            masterAdvancedOptionsTabControl1.SetDevice(dev);

            //当前设备分布操作
            masterDCTabControl1.SetDevice(dev);

            //重新构建拓扑
            EcConfiguration ecCfg = EtherCATContext.AppInstance.Configuration;

            // The root entry stands for the master. It is tagged with the device only when a
            // motion controller exists, so in that case a root click reports the device.
            topFigureControl1.NodeRoot.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.cart;
            if (mc != null)
            {
                topFigureControl1.NodeRoot.Tag = dev;
                topFigureControl1.NodeRoot.Text = mc.Name;
                topFigureControl1.NodeRoot.ToolTips = mc.Name;
            }
            else
            {
                // Without a controller the root keeps whatever Tag it had before and shows a fixed
                // label.
                topFigureControl1.NodeRoot.Text = "主站";
                topFigureControl1.NodeRoot.ToolTips = "主站";
            }

            // Enabled slaves come first, then each disabled group as its head followed by its
            // children, and the entries are drawn in this order.
            List<EcSlave> slaves = new List<EcSlave>();
            slaves.AddRange(dev.Slaves);

            foreach (EcDevice.DisabledSlave ds in dev.DisabledSlaves)
            {
                slaves.Add(ds.Head);
                slaves.AddRange(ds.Children);
            }

            // Clearing first means a repeated SetDevice replaces the old tree instead of adding to
            // it.
            topFigureControl1.NodeRoot.Nodes.Clear();
            for (int i = 0; i < slaves.Count; i++)
            {
                EcSlave slave = slaves[i];

                TopFigureControl.TopNodeItem node = new TopFigureControl.TopNodeItem();
                node.Tag = slave;

                EtherCATSlaveInfo slaveInfo = EtherCATContext.SlaveConfig.SlaveInfos.GetItem(slave);

                // A slave with no entry in the slave configuration, or of an unlisted type, gets
                // the servo-drive image. Locate, IO and ADC modules share one image.
                if (slaveInfo != null)
                {
                    switch (slaveInfo.DeviceType)
                    {
                        case EtherCATDeviceTypes.ServoDriver:
                            node.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.timg;
                            break;
                        case EtherCATDeviceTypes.StepDriver:
                            node.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.step;
                            break;
                        case EtherCATDeviceTypes.LocateModule:
                            node.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.module;
                            break;
                        case EtherCATDeviceTypes.IOModule:
                            node.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.module;
                            break;
                        case EtherCATDeviceTypes.ADCModule:
                            node.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.module;
                            break;
                        default:
                            node.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.timg;
                            break;
                    }
                }
                else
                {
                    node.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.timg;
                }

                // For example, a slave with Type "X" and Address 1001 is labelled "X(1001)".
                node.Text = string.Format("{0}({1})", slave.Type, slave.Address);
                node.ToolTips = string.Format("{0}", slave.DisplayName);

                topFigureControl1.NodeRoot.Nodes.Add(node);
            }
            topFigureControl1.RefreshUI();

            _IsInit = false;
        }

        public void SetAdvOptVisible(bool visible)
        {
            // Pages are appended at the end, so after showing them the order becomes tabPage4,
            // tabPage1, tabPage2, tabPage5, tabPage6, tabPage3.
            if (visible)
            {
                // This check keeps the pages from being added twice; it relies on IsAdvOptVisible.
                if (!IsAdvOptVisible)
                {
                    this.tabControl1.TabPages.Add(tabPage2);
                    this.tabControl1.TabPages.Add(tabPage5);
                    this.tabControl1.TabPages.Add(tabPage6);
                    this.tabControl1.TabPages.Add(tabPage3);
                }
            }
            else
            {
                if (IsAdvOptVisible)
                {
                    this.tabControl1.TabPages.Remove(tabPage2);
                    this.tabControl1.TabPages.Remove(tabPage3);
                    this.tabControl1.TabPages.Remove(tabPage5);
                    this.tabControl1.TabPages.Remove(tabPage6);
                }
            }
        }

        public bool IsAdvOptVisible
        {
            get
            {
                // Only tabPage5 is tested. SetAdvOptVisible adds and removes the four pages
                // together, so this one page stands for all four.
                return this.tabControl1.TabPages.Contains(this.tabPage5);
            }
        }

        void topFigureControl1_Click(object sender, EventArgs e)
        {
            // Other EventArgs types, and clicks whose object is null, raise nothing.
            if (e is TopFigureControl.ClickEventArgs)
            {
                TopFigureControl.ClickEventArgs cea = e as TopFigureControl.ClickEventArgs;

                if (cea.Obj == null) return;

                if (cea.Obj is TopFigureControl.TopRoot)
                {
                    //click root
                    TopFigureControl.TopRoot root = cea.Obj as TopFigureControl.TopRoot;
                    // The root's Tag is the device assigned in SetDevice when a motion controller
                    // exists; a node's Tag is its slave.
                    OnDeviceSelected(root.Tag);
                }
                else if (cea.Obj is TopFigureControl.TopNodeItem)
                {
                    TopFigureControl.TopNodeItem node = cea.Obj as TopFigureControl.TopNodeItem;
                    OnDeviceSelected(node.Tag);
                }
            }
        }

        void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Opening the Properties page reloads it from the current device.
            if (tabControl1.SelectedTab == tabPage1)
            {
                //Properties
                this.masterPropertiesTabControlcs1.SetDevice(Device);
            }
            else if (tabControl1.SelectedTab == tabPage4)
            {
                //Topology
                _IsInit = true;
                // The list is empty until SetDevice fills it, so the selection is re-synced with
                // the configuration only after that. _IsInit stops this re-sync from being written
                // back.
                if (comboBox_cycle.Items.Count > 0)
                {
                    EtherCATConfig cfg = EtherCATContext.Config;
                    comboBox_cycle.SelectedItem = cfg.Device.CycleTime;
                }
                _IsInit = false;
            }
        }

        void comboBox_cycle_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With no device there is nowhere to write, and _IsInit filters out programmatic
            // changes.
            if (Device == null) return;
            if (_IsInit) return;

            EtherCATConfig cfg = EtherCATContext.Config;

            // The value goes to the shared configuration first. It is then copied, as unsigned,
            // into the device's CycleTimeUs setting, which is written back with the rest of the
            // settings object.
            cfg.Device.CycleTime = (int)comboBox_cycle.SelectedItem;
            Device.SettingsData.Settings.CycleTimeUs = (uint)cfg.Device.CycleTime;
            Device.SettingsData.Write(Device.SettingsData.Settings, false);
        }

        /// <summary>
        /// 刷新周期
        /// </summary>
        public void RefreshCycleTime()
        {
            MotionControllerBase mc = EtherCATContext.Motion;
            // A disconnected controller and a failed read both show "--" instead of a number.
            if (mc != null && mc.IsConnected)
            {
                int cycle = 0;
                MotionControllerResult ret = mc.EtherCATGetCycleTime(ref cycle);
                if (ret == MotionControllerResult.Success)
                {
                    this.textBox_cycle.Text = cycle.ToString();
                }
                else
                {
                    this.textBox_cycle.Text = "--";
                }
            }
            else
            {
                this.textBox_cycle.Text = "--";
            }
        }

    }

}
