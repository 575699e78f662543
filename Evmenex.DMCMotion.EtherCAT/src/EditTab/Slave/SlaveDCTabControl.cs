/*
 * Edits the distributed-clock settings of one EtherCAT slave's current operation mode inside a
 * WinForms tab page. SetSlave fills the cycle-factor lists, then RefreshOpMode lists the
 * selectable modes and RefreshValue copies the current mode's sync-unit settings into the
 * controls, ending with RefreshCycle for the computed cycle labels. Each event handler writes one
 * user change straight into Slave.DcData.Settings.OpMode and saves it at once with DcData.Write.
 * The shared _IsInit flag is raised whenever code sets controls, so handlers fired by those
 * programmatic changes return without writing back. Handlers dereference Slave and its current
 * OpMode directly, so they rely on SetSlave having run with a slave.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// DC设置
    /// </summary>
    public partial class SlaveDCTabControl : SlaveTabPageControl
    {
        /// <summary>
        /// Re-entrancy guard: true while code is setting controls, so every event handler below
        /// returns immediately instead of writing the programmatic value back into the slave
        /// settings.
        /// </summary>
        private bool _IsInit = false;

        public SlaveDCTabControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 初始化
        /// </summary>
        private void SlaveDCTabControl_Load(object sender, EventArgs e)
        {
           
        }

        /// <summary>
        /// 设置从站并刷新界面
        /// </summary>
        /// <param name="slave"></param>
        internal override void SetSlave(EcSlave slave)
        {
            // The three cycle-factor lists are rebuilt under _IsInit, so selecting their default
            // items here does not trigger a write through their SelectedIndexChanged handlers.
            base.SetSlave(slave);
            _IsInit = true;

            //同步周期
            comboBox_Overwrite_Sync0_Cycle.Items.Clear();
            // Sync0 factors range from 1/100 to 100 times the master cycle; values below 1 are
            // displayed by ComboBoxMulti as divisors, for example 0.25 shows as "/ 4".
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.01));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.02));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.025));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(1d / 30));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.04));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.05));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(1d / 16));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.1));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.125));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.2));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.25));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(1d / 3));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(0.5));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(1));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(2));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(3));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(4));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(5));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(8));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(10));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(16));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(20));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(25));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(30));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(40));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(50));
            comboBox_Overwrite_Sync0_Cycle.Items.Add(new ComboBoxMulti(100));
            // Index 13 is the factor 1 entry (0.01 is index 0), so the default is a Sync0 cycle
            // equal to the master cycle.
            comboBox_Overwrite_Sync0_Cycle.SelectedIndex = 13;
            comboBox_Overwrite_Sync1_Cycle.Items.Clear();
            // Both Sync1 lists offer only whole multiples from 1 to 1024; index 0 therefore
            // selects factor 1.
            for (int i = 1; i <= 1024; i++)
            {
                comboBox_Overwrite_Sync1_Cycle.Items.Add(new ComboBoxMulti(i));
            }
            comboBox_Overwrite_Sync1_Cycle.SelectedIndex = 0;
            comboBox_Overwrite_Sync1_Cycle0.Items.Clear();
            for (int i = 1; i <= 1024; i++)
            {
                comboBox_Overwrite_Sync1_Cycle0.Items.Add(new ComboBoxMulti(i));
            }
            comboBox_Overwrite_Sync1_Cycle0.SelectedIndex = 0;

            _IsInit = false;
            // Checks the Slave property after base.SetSlave; with no slave the factor lists stay
            // filled and only the operation-mode list is emptied, leaving the other controls as
            // they were.
            if (Slave == null)
            {
                _IsInit = true;
                comboBox_OPMode.Items.Clear();
                _IsInit = false;
                return;
            }

            // From here the passed slave is used for the mode and the master cycle time in
            // microseconds, while RefreshOpMode and RefreshValue read the Slave property.
            EcSlaveCfgDc.OpModeEntry _opentry = slave.DcData.Settings.OpMode; //当前操作模式


            uint _CycleTimeUs = slave.Device.SettingsData.Settings.CycleTimeUs; //主站周期时间

            RefreshOpMode();

            // The overwrite checkbox is set under _IsInit so checkBox_OverwriteMode_CheckedChanged
            // does not swap the slave to another mode; when the slave has no mode, the checkbox
            // keeps its previous state.
            _IsInit = true;

            this.textBox_SyncCycle.Text = _CycleTimeUs.ToString();
            if (_opentry != null)
            {
                this.checkBox_OverwriteMode.Checked = _opentry.IsUserDefined;
            }
            _IsInit = false;
            // RefreshValue manages _IsInit itself, so the flag is cleared before the call.
            RefreshValue();
        }

        /// <summary>
        /// 刷新操作模式设置
        /// </summary>
        private void RefreshOpMode()
        {
            // Precondition: Slave is not null. With no current OpMode, user-defined entries are
            // hidden and nothing is selected.
            _IsInit = true;
            EcSlave slave = Slave;
            EcSlaveCfgDc.OpModeEntry _opentry = slave.DcData.Settings.OpMode;
            uint _CycleTimeUs = slave.Device.SettingsData.Settings.CycleTimeUs;

            comboBox_OPMode.Items.Clear();
            foreach (EcSlaveCfgDc.OpModeEntry entry in slave.DcData.OpModes)
            {
                // A user-defined entry is skipped unless the current mode is itself user-defined,
                // so the list offers user-defined modes only while overwrite mode is active;
                // non-user-defined entries are always added.
                if ((_opentry == null || !_opentry.IsUserDefined) && entry.IsUserDefined)
                { }
                else
                    comboBox_OPMode.Items.Add(new ComboBoxOpMode(entry));
            }

            for (int i = 0; i < comboBox_OPMode.Items.Count; i++)
            {
                ComboBoxOpMode cb = comboBox_OPMode.Items[i] as ComboBoxOpMode;
                // Matching is by Name and stops at the first hit; if no entry matches, nothing is
                // selected because Items.Clear reset the selection.
                if (_opentry != null && cb.Entry.Name == _opentry.Name)
                {
                    this.comboBox_OPMode.SelectedItem = cb;
                    break;
                }
            }
            _IsInit = false;
        }

        /// <summary>
        /// 刷新值
        /// </summary>
        private void RefreshValue()
        {
            // Pushes the current mode's sync-unit settings into the checkboxes, radio buttons,
            // factor lists and numeric fields, then sets which controls are enabled; everything
            // runs under _IsInit so none of the changes is written back.
            _IsInit = true;
            EcSlave slave = Slave;
            EcSlaveCfgDc.OpModeEntry _opentry = slave.DcData.Settings.OpMode;
            // With no current mode, no control is touched and RefreshCycle is not called.
            if (_opentry == null)
            {
                _IsInit = false;
                return;
            }
            uint _CycleTimeUs = slave.Device.SettingsData.Settings.CycleTimeUs;

            // Each Sync checkbox is checked for any mode other than Disabled; the radio buttons
            // below reflect the exact mode, and for Disabled none of them is checked.
            this.checkBox_Overwrite_Sync.Checked = _opentry.UseSyncUnits;
            this.checkBox_Overwrite_Sync0.Checked =  _opentry.SyncUnit0.Mode != EcSlaveCfgDc.ECylceTime.Disabled;
            this.radioButton_Overwrite_Sync0_Cycle.Checked = _opentry.SyncUnit0.Mode == EcSlaveCfgDc.ECylceTime.multiple_of_cycle;
            if (radioButton_Overwrite_Sync0_Cycle.Checked)
            {
                // Recovers the list factor from the stored time, for example 500 us over a 1000 us
                // master cycle gives 0.5, which selects "/ 2"; if no item equals the factor
                // exactly, the previous selection stays.
                double factor = _opentry.SyncUnit0.CycleTime / _CycleTimeUs;
                foreach (object o in this.comboBox_Overwrite_Sync0_Cycle.Items)
                {
                    ComboBoxMulti cbm = (ComboBoxMulti)o;
                    if (factor == cbm.Factor)
                    {
                        this.comboBox_Overwrite_Sync0_Cycle.SelectedItem = cbm;
                        break;
                    }
                }
            }
            this.radioButton_Overwrite_Sync0_User.Checked = _opentry.SyncUnit0.Mode == EcSlaveCfgDc.ECylceTime.own_cycle_time;
            // Both numeric fields are filled regardless of mode; NumericUpDown.Value throws if the
            // value is outside Minimum..Maximum, and Minimum is left at its default of 0, so
            // stored times must not be negative.
            this.numericUpDown_Overwrite_Sync0_User.Value = (decimal)(_opentry.SyncUnit0.CycleTime);
            this.numericUpDown_Overwrite_Sync0_Shift.Value = (decimal)_opentry.SyncUnit0.ShiftTime;

            this.checkBox_Overwrite_Sync1.Checked = _opentry.SyncUnit1.Mode != EcSlaveCfgDc.ECylceTime.Disabled;
            this.radioButton_Overwrite_Sync1_Cycle.Checked = _opentry.SyncUnit1.Mode == EcSlaveCfgDc.ECylceTime.multiple_of_cycle;
            if (radioButton_Overwrite_Sync1_Cycle.Checked)
            {
                double factor = _opentry.SyncUnit1.CycleTime / _CycleTimeUs;
                foreach (object o in this.comboBox_Overwrite_Sync1_Cycle.Items)
                {
                    ComboBoxMulti cbm = (ComboBoxMulti)o;
                    if (factor == cbm.Factor)
                    {
                        this.comboBox_Overwrite_Sync1_Cycle.SelectedItem = cbm;
                        break;
                    }
                }
            }
            this.radioButton_Overwrite_Sync1_Cycle0.Checked = _opentry.SyncUnit1.Mode == EcSlaveCfgDc.ECylceTime.multiple_of_cycle_0;
            if (radioButton_Overwrite_Sync1_Cycle0.Checked)
            {
                // In this mode Sync1 is related to Sync0, not to the master cycle: 4000 us over a
                // Sync0 time of 1000 us gives 4, which selects "X 4".
                double factor = _opentry.SyncUnit1.CycleTime / _opentry.SyncUnit0.CycleTime;
                foreach (object o in this.comboBox_Overwrite_Sync1_Cycle0.Items)
                {
                    ComboBoxMulti cbm = (ComboBoxMulti)o;
                    if (factor == cbm.Factor)
                    {
                        this.comboBox_Overwrite_Sync1_Cycle0.SelectedItem = cbm;
                        break;
                    }
                }
            }
            this.radioButton_Overwrite_Sync1_User.Checked = _opentry.SyncUnit1.Mode == EcSlaveCfgDc.ECylceTime.own_cycle_time;
            this.numericUpDown_Overwrite_Sync1_User.Value = (decimal)(_opentry.SyncUnit1.CycleTime);
            this.numericUpDown_Overwrite_Sync1_Shift.Value = (decimal)_opentry.SyncUnit1.ShiftTime;

            // Enable states are derived from the checkboxes just set, so each input is usable only
            // when its section is checked and its radio button selected; the operation-mode list
            // is locked while overwrite mode is on.
            this.comboBox_OPMode.Enabled = !checkBox_OverwriteMode.Checked;
            this.panel_OverwriteMode.Enabled = checkBox_OverwriteMode.Checked;
            this.panel_Overwrite_Sync.Enabled = checkBox_Overwrite_Sync.Checked;
            this.panel_Overwrite_Sync0.Enabled = this.checkBox_Overwrite_Sync0.Checked;
            this.panel_Overwrite_Sync1.Enabled = this.checkBox_Overwrite_Sync1.Checked;
            this.comboBox_Overwrite_Sync0_Cycle.Enabled = this.radioButton_Overwrite_Sync0_Cycle.Checked;
            this.numericUpDown_Overwrite_Sync0_User.Enabled = this.radioButton_Overwrite_Sync0_User.Checked;
            this.comboBox_Overwrite_Sync1_Cycle.Enabled = this.radioButton_Overwrite_Sync1_Cycle.Checked;
            this.comboBox_Overwrite_Sync1_Cycle0.Enabled = this.radioButton_Overwrite_Sync1_Cycle0.Checked;
            this.numericUpDown_Overwrite_Sync1_User.Enabled = this.radioButton_Overwrite_Sync1_User.Checked;
            _IsInit = false;

            // Called after _IsInit is cleared because RefreshCycle raises and clears the flag
            // itself.
            RefreshCycle();
        }

        /// <summary>
        /// 刷新周期
        /// </summary>
        private void RefreshCycle()
        {
            // Shows the stored Sync0 and Sync1 cycle times as text such as "500us" and mirrors
            // them into the user-defined numeric fields; it reads OpMode without a null check, so
            // a current mode must exist.
            _IsInit = true;
            EcSlave slave = Slave;
            EcSlaveCfgDc.OpModeEntry _opentry = slave.DcData.Settings.OpMode;
            this.label_Overwrite_Sync0_Cycle.Text = string.Format("{0}us", _opentry.SyncUnit0.CycleTime);
            this.label_Overwrite_Sync1_Cycle.Text = string.Format("{0}us", _opentry.SyncUnit1.CycleTime);
            // Both Sync1 labels display the same Sync1 cycle time, whichever radio button is
            // selected.
            this.label_Overwrite_Sync1_Cycle0.Text = string.Format("{0}us", _opentry.SyncUnit1.CycleTime);
            // Set under _IsInit, so the numeric ValueChanged handlers that call this method are
            // not re-entered.
            this.numericUpDown_Overwrite_Sync0_User.Value = (decimal)(_opentry.SyncUnit0.CycleTime);
            this.numericUpDown_Overwrite_Sync1_User.Value = (decimal)(_opentry.SyncUnit1.CycleTime);
            _IsInit = false;
        }

        #region 重写模式

        /// <summary>
        /// 重写模式
        /// </summary>
        private void checkBox_OverwriteMode_CheckedChanged(object sender, EventArgs e)
        {
            // Toggling overwrite mode enables either the mode list or the overwrite panel, never
            // both.
            if (_IsInit) return;
            this.comboBox_OPMode.Enabled = !checkBox_OverwriteMode.Checked;
            this.panel_OverwriteMode.Enabled = checkBox_OverwriteMode.Checked;
            bool oa = checkBox_OverwriteMode.Checked;
            EcSlave slave = Slave;
            // Picks the first mode whose IsUserDefined flag equals the checkbox state: checking it
            // selects the first user-defined mode, unchecking selects the first standard one.
            var o = slave.DcData.OpModes.FirstOrDefault(delegate(EcSlaveCfgDc.OpModeEntry e1)
                {
                    return oa ? e1.IsUserDefined : !e1.IsUserDefined;

                });
            // When no entry matches, nothing is written, though the enable states above have
            // already changed.
            if (o != null)
            {
                // EcSlaveCfgDc.UpdateUserDefinedOpMode receives the old and the new entry before
                // the new one becomes current, then the settings are saved.
                EcSlaveCfgDc.UpdateUserDefinedOpMode(slave.DcData.Settings.OpMode, o);
                slave.DcData.Settings.OpMode = o;
                slave.DcData.Write(slave.DcData.Settings, false);
                // RefreshOpMode must run before RefreshValue so the list filter sees the new
                // mode's IsUserDefined flag and can select it.
                RefreshOpMode();
                RefreshValue();
            }
        }

        private void checkBox_Overwrite_Sync_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            this.panel_Overwrite_Sync.Enabled = this.checkBox_Overwrite_Sync.Checked;
            bool u = this.checkBox_Overwrite_Sync.Checked;
            EcSlave slave = Slave;
            // Only the UseSyncUnits flag of the current mode changes; the Sync0 and Sync1 sections
            // keep their settings.
            slave.DcData.Settings.OpMode.UseSyncUnits = u;
            slave.DcData.Write(slave.DcData.Settings, false);
        }

        private void checkBox_Overwrite_Sync0_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            this.panel_Overwrite_Sync0.Enabled = this.checkBox_Overwrite_Sync0.Checked;
            // Checking Sync0 always starts from factor 1 of the master cycle, unchecking stores
            // Disabled.
            EcSlaveCfgDc.ECylceTime mode = this.checkBox_Overwrite_Sync0.Checked ? EcSlaveCfgDc.ECylceTime.multiple_of_cycle
                : EcSlaveCfgDc.ECylceTime.Disabled;
            EcSlave slave = Slave;
            // Returns without writing when the mode is already the target, so a stored Sync0
            // setting in another enabled mode is not overwritten by multiple_of_cycle.
            if (slave.DcData.Settings.OpMode.SyncUnit0.Mode == mode) return;
            slave.DcData.Settings.OpMode.SyncUnit0.Mode = mode;
            // The cycle time is reset to the master cycle in both directions, also when disabling;
            // the radio buttons and lists are not refreshed here.
            slave.DcData.Settings.OpMode.SyncUnit0.CycleTime = slave.Device.SettingsData.Settings.CycleTimeUs;
            slave.DcData.Write(slave.DcData.Settings, false);
        }

        private void checkBox_Overwrite_Sync1_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            this.panel_Overwrite_Sync1.Enabled = this.checkBox_Overwrite_Sync1.Checked;
            // Same rule as Sync0: checking starts at factor 1 of the master cycle, unchecking
            // stores Disabled.
            EcSlaveCfgDc.ECylceTime mode = this.checkBox_Overwrite_Sync1.Checked ? EcSlaveCfgDc.ECylceTime.multiple_of_cycle
                : EcSlaveCfgDc.ECylceTime.Disabled;
            EcSlave slave = Slave;
            // Skips the write when the mode already matches.
            if (slave.DcData.Settings.OpMode.SyncUnit1.Mode == mode) return;
            slave.DcData.Settings.OpMode.SyncUnit1.Mode = mode;
            slave.DcData.Settings.OpMode.SyncUnit1.CycleTime = slave.Device.SettingsData.Settings.CycleTimeUs;
            slave.DcData.Write(slave.DcData.Settings, false);
        }

        #endregion 重写模式

        /// <summary>
        /// 选择操作模式
        /// </summary>
        private void comboBox_OPMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            ComboBoxOpMode entry = this.comboBox_OPMode.SelectedItem as ComboBoxOpMode;
            // A null selection, such as after the list is cleared, is ignored.
            if (entry == null) return;
            EcSlave slave = Slave;
            // The chosen entry becomes the current mode and is saved before RefreshValue reloads
            // the controls from it.
            slave.DcData.Settings.OpMode = entry.Entry;
            slave.DcData.Write(slave.DcData.Settings, false);
            RefreshValue();
        }

        private void radioButton_Overwrite_Sync0_Cycle_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // CheckedChanged fires both for the button being cleared and the one being set, so the
            // enable state always follows, but only the newly checked button writes.
            this.comboBox_Overwrite_Sync0_Cycle.Enabled = radioButton_Overwrite_Sync0_Cycle.Checked;
            if (this.radioButton_Overwrite_Sync0_Cycle.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit0.Mode = EcSlaveCfgDc.ECylceTime.multiple_of_cycle;
                // Without a list selection the factor falls back to 1, giving Sync0 the master
                // cycle.
                double f = 1d;
                ComboBoxMulti cbm = this.comboBox_Overwrite_Sync0_Cycle.SelectedItem as ComboBoxMulti;
                if (cbm != null)
                {
                    f = cbm.Factor;
                }
                // For example factor 0.5 and a 1000 us master cycle store 500 us; the labels are
                // not refreshed here.
                slave.DcData.Settings.OpMode.SyncUnit0.CycleTime = f*slave.Device.SettingsData.Settings.CycleTimeUs;
                slave.DcData.Write(slave.DcData.Settings, false);
            }
        }

        private void radioButton_Overwrite_Sync0_User_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Enables the numeric field only while this button is checked.
            this.numericUpDown_Overwrite_Sync0_User.Enabled = this.radioButton_Overwrite_Sync0_User.Checked;
            if (this.radioButton_Overwrite_Sync0_User.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit0.Mode = EcSlaveCfgDc.ECylceTime.own_cycle_time;
                double f = Decimal.ToDouble(this.numericUpDown_Overwrite_Sync0_User.Value);
                // A value of zero or less is not stored; the master cycle time is used instead.
                if (f <= 0)
                {
                    f = slave.Device.SettingsData.Settings.CycleTimeUs;
                }
                slave.DcData.Settings.OpMode.SyncUnit0.CycleTime = f;
                slave.DcData.Write(slave.DcData.Settings, false);
            }
        }

        private void radioButton_Overwrite_Sync1_Cycle_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Same pattern for Sync1 relative to the master cycle: only the checked button writes,
            // with factor 1 when nothing is selected.
            this.comboBox_Overwrite_Sync1_Cycle.Enabled = radioButton_Overwrite_Sync1_Cycle.Checked;
            if (this.radioButton_Overwrite_Sync1_Cycle.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit1.Mode = EcSlaveCfgDc.ECylceTime.multiple_of_cycle;
                double f = 1d;
                ComboBoxMulti cbm = this.comboBox_Overwrite_Sync1_Cycle.SelectedItem as ComboBoxMulti;
                if (cbm != null)
                {
                    f = cbm.Factor;
                }
                // For example factor 4 and a 1000 us master cycle store 4000 us.
                slave.DcData.Settings.OpMode.SyncUnit1.CycleTime = f * (double)slave.Device.SettingsData.Settings.CycleTimeUs;
                slave.DcData.Write(slave.DcData.Settings, false);
            }
        }

        private void radioButton_Overwrite_Sync1_Cycle0_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Only the checked button writes, with factor 1 when nothing is selected.
            this.comboBox_Overwrite_Sync1_Cycle0.Enabled = radioButton_Overwrite_Sync1_Cycle0.Checked;
            if (this.radioButton_Overwrite_Sync1_Cycle0.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit1.Mode = EcSlaveCfgDc.ECylceTime.multiple_of_cycle_0;
                double f =1d;
                ComboBoxMulti cbm = this.comboBox_Overwrite_Sync1_Cycle0.SelectedItem as ComboBoxMulti;
                if (cbm != null)
                {
                    f = cbm.Factor;
                }
                // The product is stored, so it reflects the Sync0 cycle time at the moment of
                // selection: factor 2 with Sync0 at 500 us stores 1000 us.
                slave.DcData.Settings.OpMode.SyncUnit1.CycleTime = f * (double)slave.DcData.Settings.OpMode.SyncUnit0.CycleTime;
                slave.DcData.Write(slave.DcData.Settings, false);
            }
        }

        private void radioButton_Overwrite_Sync1_User_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Enables the Sync1 numeric field only while this button is checked.
            this.numericUpDown_Overwrite_Sync1_User.Enabled = radioButton_Overwrite_Sync1_User.Checked;
            if (this.radioButton_Overwrite_Sync1_User.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit1.Mode = EcSlaveCfgDc.ECylceTime.own_cycle_time;
                // As for Sync0, a non-positive value falls back to the master cycle time.
                double f = Decimal.ToDouble(this.numericUpDown_Overwrite_Sync1_User.Value);
                if (f <= 0)
                {
                    f = slave.Device.SettingsData.Settings.CycleTimeUs;
                }
                slave.DcData.Settings.OpMode.SyncUnit1.CycleTime = f;
                slave.DcData.Write(slave.DcData.Settings, false);
            }
        }

        private void comboBox_Overwrite_Sync0_Cycle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // The list change is stored only while its radio button is selected; otherwise the
            // selection waits until the radio handler reads it.
            if (this.radioButton_Overwrite_Sync0_Cycle.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit0.Mode = EcSlaveCfgDc.ECylceTime.multiple_of_cycle;
                double f = 1d;
                ComboBoxMulti cbm = this.comboBox_Overwrite_Sync0_Cycle.SelectedItem as ComboBoxMulti;
                if (cbm != null)
                {
                    f = cbm.Factor;
                }
                slave.DcData.Settings.OpMode.SyncUnit0.CycleTime = f*slave.Device.SettingsData.Settings.CycleTimeUs;
                slave.DcData.Write(slave.DcData.Settings, false);
                // RefreshCycle updates the labels and numeric fields to the newly stored time.
                RefreshCycle();
            }
        }

        private void numericUpDown_Overwrite_Sync0_User_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Typed values are stored only in own-cycle-time mode; zero or less falls back to the
            // master cycle time.
            if (this.radioButton_Overwrite_Sync0_User.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit0.Mode = EcSlaveCfgDc.ECylceTime.own_cycle_time;
                double f = Decimal.ToDouble(this.numericUpDown_Overwrite_Sync0_User.Value);
                if (f <= 0)
                {
                    f = slave.Device.SettingsData.Settings.CycleTimeUs;
                }
                slave.DcData.Settings.OpMode.SyncUnit0.CycleTime = f;
                slave.DcData.Write(slave.DcData.Settings, false);
                // RefreshCycle rewrites this field under _IsInit, so a fallback to the master
                // cycle shows up without this handler running again.
                RefreshCycle();
            }
        }

        /// <summary>
        /// Shift times are stored whatever the Sync0 mode, and no labels depend on them, so no
        /// refresh follows.
        /// </summary>
        private void numericUpDown_Overwrite_Sync0_Shift_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            EcSlave slave = Slave;
            double f = Decimal.ToDouble(this.numericUpDown_Overwrite_Sync0_Shift.Value);
            // The decimal value is converted to double before being stored as ShiftTime.
            slave.DcData.Settings.OpMode.SyncUnit0.ShiftTime = f;
            slave.DcData.Write(slave.DcData.Settings, false);
        }

        private void comboBox_Overwrite_Sync1_Cycle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Stored only while multiple_of_cycle is selected for Sync1.
            if (this.radioButton_Overwrite_Sync1_Cycle.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit1.Mode = EcSlaveCfgDc.ECylceTime.multiple_of_cycle;
                double f = 1d;
                ComboBoxMulti cbm = this.comboBox_Overwrite_Sync1_Cycle.SelectedItem as ComboBoxMulti;
                if (cbm != null)
                {
                    f = cbm.Factor;
                }
                // For example factor 3 with a 1000 us master cycle stores 3000 us.
                slave.DcData.Settings.OpMode.SyncUnit1.CycleTime = f * (double)slave.Device.SettingsData.Settings.CycleTimeUs;
                slave.DcData.Write(slave.DcData.Settings, false);
                RefreshCycle();
            }
        }

        private void comboBox_Overwrite_Sync1_Cycle0_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Stored only while multiple_of_cycle_0 is selected for Sync1.
            if (this.radioButton_Overwrite_Sync1_Cycle0.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit1.Mode = EcSlaveCfgDc.ECylceTime.multiple_of_cycle_0;
                double f = 1d;
                ComboBoxMulti cbm = this.comboBox_Overwrite_Sync1_Cycle0.SelectedItem as ComboBoxMulti;
                if (cbm != null)
                {
                    f = cbm.Factor;
                }
                // Multiplies by the current Sync0 cycle time, not by the master cycle: factor 3
                // with Sync0 at 250 us stores 750 us.
                slave.DcData.Settings.OpMode.SyncUnit1.CycleTime =f * (double)slave.DcData.Settings.OpMode.SyncUnit0.CycleTime;
                slave.DcData.Write(slave.DcData.Settings, false);
                RefreshCycle();
            }
        }

        private void numericUpDown_Overwrite_Sync1_User_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Stored only in own-cycle-time mode; zero or less falls back to the master cycle time
            // before the labels refresh.
            if (this.radioButton_Overwrite_Sync1_User.Checked)
            {
                EcSlave slave = Slave;
                slave.DcData.Settings.OpMode.SyncUnit1.Mode = EcSlaveCfgDc.ECylceTime.own_cycle_time;
                double f = Decimal.ToDouble(this.numericUpDown_Overwrite_Sync1_User.Value);
                if (f <= 0)
                {
                    f = slave.Device.SettingsData.Settings.CycleTimeUs;
                }
                slave.DcData.Settings.OpMode.SyncUnit1.CycleTime = f;
                slave.DcData.Write(slave.DcData.Settings, false);
                RefreshCycle();
            }
        }

        private void numericUpDown_Overwrite_Sync1_Shift_ValueChanged(object sender, EventArgs e)
        {
            // Sync1 shift is stored regardless of the Sync1 mode, without refreshing other
            // controls.
            if (_IsInit) return;
            EcSlave slave = Slave;
            double f = Decimal.ToDouble(this.numericUpDown_Overwrite_Sync1_Shift.Value);
            slave.DcData.Settings.OpMode.SyncUnit1.ShiftTime = f;
            slave.DcData.Write(slave.DcData.Settings, false);
        }

        /// <summary>
        /// 操作模式下拉项
        /// </summary>
        private class ComboBoxOpMode
        {
            /// <summary>
            /// The wrapped mode entry that comboBox_OPMode_SelectedIndexChanged makes current and
            /// RefreshOpMode compares by Name.
            /// </summary>
            public EcSlaveCfgDc.OpModeEntry Entry
            {
                get { return _Entry; }
            }
            private EcSlaveCfgDc.OpModeEntry _Entry = null;

            public ComboBoxOpMode(EcSlaveCfgDc.OpModeEntry entry)
            {
                _Entry = entry;
            }

            public override string ToString()
            {
                // The combo box shows the text of ToString, so the entry's Description is what the
                // user sees; a null entry shows as an empty line.
                if (_Entry == null) return "";
                return _Entry.Description;
            }
        }

        /// <summary>
        /// 周期倍数下拉项
        /// </summary>
        private class ComboBoxMulti
        {
            /// <summary>
            /// Multiplier applied to the master cycle or to the Sync0 cycle, depending on which
            /// list holds the item; RefreshValue selects items by exact equality with this value.
            /// </summary>
            public double Factor
            {
                get { return _Factor; }
            }
            private double _Factor = 0d;

            public ComboBoxMulti(double factor)
            {
                _Factor = factor;
            }

            public override string ToString()
            {
                // Factors of 1 or more display as multiples, for example 8 shows as "X 8".
                if (_Factor >= 1d)
                {
                    return string.Format("X {0}", _Factor);
                }
                // Factors below 1 display as the reciprocal divisor, for example 0.125 shows as "/
                // 8".
                return string.Format("/ {0}", 1d / _Factor);
            }
        }
    }
}
