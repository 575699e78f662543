/*
 * Mirrors a device's distributed-clock settings into two radio buttons and three check boxes, and
 * writes each user change back to that device. SetDevice copies the stored values into the
 * controls while _IsInit is set, so the change handlers that fire during that copy return early.
 * After that, each handler reads the current settings from Device, changes one field and writes
 * the whole settings object back. The handlers write nothing when Device is null.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// DC分布操作
    /// </summary>
    public class MasterDCTabControl : MasterTabPageControl
    {
        private Label label1;
        private Panel panel1;
        private RadioButton radioButton_BusShift;
        private RadioButton radioButton_MasterShift;
        private Label label2;
        private Panel panel2;
        private CheckBox checkBox_SystemTime64BitActive;
        private CheckBox checkBox_SyncWindowMonitoringActive;
        private CheckBox checkBox_ContinuousRunTimeMeasuring;

        /// <summary>
        /// True only while SetDevice copies settings into the controls. Each CheckedChanged handler
        /// returns at once while it is set, so loading a device never writes its own values back.
        /// </summary>
        bool _IsInit = false;

        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// 清理所有正在使用的资源。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        /// <summary> 
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.radioButton_MasterShift = new System.Windows.Forms.RadioButton();
            this.radioButton_BusShift = new System.Windows.Forms.RadioButton();
            this.label2 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.checkBox_ContinuousRunTimeMeasuring = new System.Windows.Forms.CheckBox();
            this.checkBox_SyncWindowMonitoringActive = new System.Windows.Forms.CheckBox();
            this.checkBox_SystemTime64BitActive = new System.Windows.Forms.CheckBox();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(3, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(101, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "Clock Adjustment";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.radioButton_BusShift);
            this.panel1.Controls.Add(this.radioButton_MasterShift);
            this.panel1.Location = new System.Drawing.Point(19, 15);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(443, 51);
            this.panel1.TabIndex = 1;
            // 
            // radioButton_MasterShift
            // 
            this.radioButton_MasterShift.AutoSize = true;
            this.radioButton_MasterShift.Location = new System.Drawing.Point(3, 3);
            this.radioButton_MasterShift.Name = "radioButton_MasterShift";
            this.radioButton_MasterShift.Size = new System.Drawing.Size(407, 16);
            this.radioButton_MasterShift.TabIndex = 0;
            this.radioButton_MasterShift.TabStop = true;
            this.radioButton_MasterShift.Text = "Master Shift(EtherCAT Master Time controlled by Reference Clock)";
            this.radioButton_MasterShift.UseVisualStyleBackColor = true;
            this.radioButton_MasterShift.CheckedChanged += new System.EventHandler(this.radioButton_MasterShift_CheckedChanged);
            // 
            // radioButton_BusShift
            // 
            this.radioButton_BusShift.AutoSize = true;
            this.radioButton_BusShift.Location = new System.Drawing.Point(3, 25);
            this.radioButton_BusShift.Name = "radioButton_BusShift";
            this.radioButton_BusShift.Size = new System.Drawing.Size(389, 16);
            this.radioButton_BusShift.TabIndex = 0;
            this.radioButton_BusShift.TabStop = true;
            this.radioButton_BusShift.Text = "Bus Shift(Reference Clock controlled by EtherCAT Master Time)";
            this.radioButton_BusShift.UseVisualStyleBackColor = true;
            this.radioButton_BusShift.CheckedChanged += new System.EventHandler(this.radioButton_BusShift_CheckedChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(3, 69);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(47, 12);
            this.label2.TabIndex = 0;
            this.label2.Text = "Options";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.checkBox_SystemTime64BitActive);
            this.panel2.Controls.Add(this.checkBox_SyncWindowMonitoringActive);
            this.panel2.Controls.Add(this.checkBox_ContinuousRunTimeMeasuring);
            this.panel2.Location = new System.Drawing.Point(19, 84);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(443, 70);
            this.panel2.TabIndex = 1;
            // 
            // checkBox_ContinuousRunTimeMeasuring
            // 
            this.checkBox_ContinuousRunTimeMeasuring.AutoSize = true;
            this.checkBox_ContinuousRunTimeMeasuring.Location = new System.Drawing.Point(3, 3);
            this.checkBox_ContinuousRunTimeMeasuring.Name = "checkBox_ContinuousRunTimeMeasuring";
            this.checkBox_ContinuousRunTimeMeasuring.Size = new System.Drawing.Size(234, 16);
            this.checkBox_ContinuousRunTimeMeasuring.TabIndex = 0;
            this.checkBox_ContinuousRunTimeMeasuring.Text = "Continuous Propagation Compensation";
            this.checkBox_ContinuousRunTimeMeasuring.UseVisualStyleBackColor = true;
            this.checkBox_ContinuousRunTimeMeasuring.CheckedChanged += new System.EventHandler(this.checkBox_ContinuousRunTimeMeasuring_CheckedChanged);
            // 
            // checkBox_SyncWindowMonitoringActive
            // 
            this.checkBox_SyncWindowMonitoringActive.AutoSize = true;
            this.checkBox_SyncWindowMonitoringActive.Location = new System.Drawing.Point(3, 25);
            this.checkBox_SyncWindowMonitoringActive.Name = "checkBox_SyncWindowMonitoringActive";
            this.checkBox_SyncWindowMonitoringActive.Size = new System.Drawing.Size(156, 16);
            this.checkBox_SyncWindowMonitoringActive.TabIndex = 0;
            this.checkBox_SyncWindowMonitoringActive.Text = "Sync Window Monitoring";
            this.checkBox_SyncWindowMonitoringActive.UseVisualStyleBackColor = true;
            this.checkBox_SyncWindowMonitoringActive.CheckedChanged += new System.EventHandler(this.checkBox_SyncWindowMonitoringActive_CheckedChanged);
            // 
            // checkBox_SystemTime64BitActive
            // 
            this.checkBox_SystemTime64BitActive.AutoSize = true;
            this.checkBox_SystemTime64BitActive.Location = new System.Drawing.Point(3, 47);
            this.checkBox_SystemTime64BitActive.Name = "checkBox_SystemTime64BitActive";
            this.checkBox_SystemTime64BitActive.Size = new System.Drawing.Size(156, 16);
            this.checkBox_SystemTime64BitActive.TabIndex = 0;
            this.checkBox_SystemTime64BitActive.Text = "Show 64Bit System Time";
            this.checkBox_SystemTime64BitActive.UseVisualStyleBackColor = true;
            this.checkBox_SystemTime64BitActive.CheckedChanged += new System.EventHandler(this.checkBox_SystemTime64BitActive_CheckedChanged);
            // 
            // MasterDCTabControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Name = "MasterDCTabControl";
            this.Size = new System.Drawing.Size(588, 433);
            this.Load += new System.EventHandler(this.MasterDCTabControl_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        /// <summary>
        /// 默认构造
        /// </summary>
        public MasterDCTabControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 加载完成
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void MasterDCTabControl_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// 设置当前设备
        /// </summary>
        /// <param name="dev"></param>
        internal override void SetDevice(EcDevice dev)
        {
            base.SetDevice(dev);
            _IsInit = true;
            if (dev != null)
            {
                EcDeviceCfgSettings.DeviceSettings devSettings = dev.SettingsData.Settings;
                // A DcMode other than Master or Reference leaves both radio buttons as they were,
                // so they may still show the previous device's choice.
                switch (devSettings.DcMode)
                {
                    case EcDeviceCfgSettings.SettingsDcMode.Master:
                        // The two radio buttons share panel1, so checking one unchecks the other.
                        // Both CheckedChanged events fire, but they are ignored here because
                        // _IsInit is true.
                        radioButton_MasterShift.Checked = true;
                        break;
                    case EcDeviceCfgSettings.SettingsDcMode.Reference:
                        radioButton_BusShift.Checked = true;
                        break;
                }
                this.checkBox_ContinuousRunTimeMeasuring.Checked = devSettings.ContinuousRunTimeMeasuring;
                this.checkBox_SyncWindowMonitoringActive.Checked = devSettings.SyncWindowMonitoring;
                this.checkBox_SystemTime64BitActive.Checked = devSettings.SystemTime64Bit;

                // Clock adjustment can be edited only when the device's DC group entry
                // "ClockAdjustment" is not marked Fixed. The option check boxes in panel2 stay
                // enabled either way.
                panel1.Enabled = !dev.Emi.DcGrp["ClockAdjustment"].Fixed;
            }
            // Cleared after the copy so that later user clicks reach the handlers again.
            _IsInit = false;
        }

        void radioButton_MasterShift_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (Device == null) return;

            // CheckedChanged also fires on the button being unchecked. This test keeps that second
            // event from writing, so one click gives one write.
            if (radioButton_MasterShift.Checked)
            {
                EcDeviceCfgSettings.DeviceSettings devSettings = Device.SettingsData.Settings;
                devSettings.DcMode = EcCore.EcDeviceCfgSettings.SettingsDcMode.Master;
                Device.SettingsData.Write(devSettings, false);
            }
        }

        void radioButton_BusShift_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (Device == null) return;

            // Same rule as the Master Shift handler: only the button that became checked stores
            // its mode.
            if (radioButton_BusShift.Checked)
            {
                EcDeviceCfgSettings.DeviceSettings devSettings = Device.SettingsData.Settings;
                devSettings.DcMode = EcCore.EcDeviceCfgSettings.SettingsDcMode.Reference;
                Device.SettingsData.Write(devSettings, false);
            }
        }

        void checkBox_ContinuousRunTimeMeasuring_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (Device == null) return;

            // Takes the current settings, changes only this flag and writes the whole object, so
            // the other fields keep their stored values.
            EcDeviceCfgSettings.DeviceSettings devSettings = Device.SettingsData.Settings;
            devSettings.ContinuousRunTimeMeasuring = checkBox_ContinuousRunTimeMeasuring.Checked;
            Device.SettingsData.Write(devSettings, false);

        }

        void checkBox_SyncWindowMonitoringActive_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (Device == null) return;

            EcDeviceCfgSettings.DeviceSettings devSettings = Device.SettingsData.Settings;
            devSettings.SyncWindowMonitoring = checkBox_SyncWindowMonitoringActive.Checked;
            Device.SettingsData.Write(devSettings, false);
        }
        void checkBox_SystemTime64BitActive_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (Device == null) return;

            EcDeviceCfgSettings.DeviceSettings devSettings = Device.SettingsData.Settings;
            devSettings.SystemTime64Bit = checkBox_SystemTime64BitActive.Checked;
            Device.SettingsData.Write(devSettings, false);
        }
    }
}
