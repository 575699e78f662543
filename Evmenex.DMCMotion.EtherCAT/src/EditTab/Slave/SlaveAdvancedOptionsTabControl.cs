/*
 * Edits a slave's advanced configuration: startup identity checks, process data access mode,
 * watchdog overrides, state transition timeouts, mailbox size overrides and mailbox polling mode.
 * SetSlave copies the slave's settings into the controls while _IsInit holds the change handlers
 * back. After that, each handler copies one control into the shared _Settings object and calls
 * UpdateSlaveSettings, which writes the whole settings object back through the slave. Nullable
 * settings are edited through a checkbox and spinner pair: the checkbox chooses between a value
 * and null, and the spinner supplies the value. Every handler dereferences _Settings, which stays
 * null until SetSlave receives a non-null slave.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// _Settings is the object read from slave.SettingsData. Every handler changes its Settings in
    /// place and then passes it back through UpdateSlaveSettings.
    /// </summary>
    public class SlaveAdvancedOptionsTabControl : SlaveTabPageControl
    {
        /// <summary>
        /// Used in two places: as the value a freshly ticked multiplier override starts from, and
        /// as the multiplier the ms conversions assume when none is stored.
        /// </summary>
        private const uint DefaultMultiplier    = 2498;
        /// <summary>
        /// Because this is a double, the ms conversions divide in floating point. A count of 1 with
        /// the default multiplier therefore yields 0.100 ms rather than 0.
        /// </summary>
        private const double DblMhzMSecDivider  = 25000.0;
        /// <summary>
        /// Dispose disposes this only when it is non-null.
        /// </summary>
        private IContainer components           = null;
        /// <summary>
        /// Null until SetSlave receives a non-null slave. A later call with null leaves the
        /// previous object in place.
        /// </summary>
        private EcSlaveCfgSettings _Settings    = null;
        private bool _IsInit                    = false;

        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.CheckBox checkBox_UseOutputMailBoxSize;
        private System.Windows.Forms.CheckBox checkBox_UseInputMailBoxSize;
        private System.Windows.Forms.NumericUpDown numericUpDown_OutputMailBoxSize;
        private System.Windows.Forms.NumericUpDown numericUpDown_InputMailBoxSize;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown numericUpDown_SDOAccess;
        private System.Windows.Forms.NumericUpDown numericUpDown_I2P;
        private System.Windows.Forms.NumericUpDown numericUpDown_P2SorS2O;
        private System.Windows.Forms.NumericUpDown numericUpDown_Back2PorI;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.NumericUpDown numericUpDown_O2S;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.CheckBox checkBox_UseMultiplier;
        private System.Windows.Forms.CheckBox checkBox_UsePdiWatchdog;
        private System.Windows.Forms.CheckBox checkBox_UseSmWatchdog;
        private System.Windows.Forms.NumericUpDown numericUpDown_Multiplier;
        private System.Windows.Forms.NumericUpDown numericUpDown_SmWatchdog;
        private System.Windows.Forms.NumericUpDown numericUpDown_PdiWatchdog;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.CheckBox checkBox_UseLrdLwr;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.CheckBox checkBox_CheckVendorId;
        private System.Windows.Forms.CheckBox checkBox_CheckProductCode;
        private System.Windows.Forms.CheckBox checkBox_CheckRevNo;
        private System.Windows.Forms.CheckBox checkBox_CheckSerialNo;
        private System.Windows.Forms.ComboBox comboBox_VersionCheckTypes;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.RadioButton radioButton_StateChange;
        private System.Windows.Forms.RadioButton radioButton_Cyclic;
        private System.Windows.Forms.NumericUpDown numericUpDown_Cyclic;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label label19;

        /// <summary>
        /// InitializeComponent sets each control's designer values before attaching its handler, so
        /// those settings run no handler while _Settings is still null. The State Change button,
        /// for example, is checked first and wired afterwards.
        /// </summary>
        public SlaveAdvancedOptionsTabControl()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Calls the base first, then loads every control from slave.SettingsData. With a null
        /// slave, the controls and _Settings keep whatever was loaded before, and only the flag is
        /// toggled.
        /// </summary>
        internal override void SetSlave(EcSlave slave)
        {
            base.SetSlave(slave);

            // Setting the controls below raises their Changed events. The flag makes every handler
            // return early, so loading a slave writes nothing back to the device. It must be
            // cleared only after the last control is set.
            _IsInit = true;
            if (slave != null)
            {
                // get setting
                this._Settings = slave.SettingsData;

                // Plain bool settings map straight onto the checkboxes.
                this.checkBox_CheckVendorId.Checked = this._Settings.Settings.CheckVendorId;
                this.checkBox_CheckProductCode.Checked = this._Settings.Settings.CheckProductCode;
                // Any CheckType other than None counts as the revision check being on; the exact
                // comparison is shown by the combo box selection below.
                this.checkBox_CheckRevNo.Checked = this._Settings.Settings.CheckRevisionNo != EcSlaveCfgSettings.CheckType.None ? true : false;

                // Selects the combo entry whose Type matches the stored comparison. If no entry
                // matches, including when the list is empty, the loop leaves the selection
                // unchanged.
                foreach (ComboBoxCheckRevNoItem item in this.comboBox_VersionCheckTypes.Items)
                {
                    if (item.Type == this._Settings.Settings.CheckRevisionNo)
                    {
                        this.comboBox_VersionCheckTypes.SelectedItem = item;
                        break;
                    }
                }
                // Falls back to the first entry so a later tick of the revision checkbox has a
                // comparison to store. An empty list leaves nothing selected, and that tick then
                // stores None.
                if (null == this.comboBox_VersionCheckTypes.SelectedItem && this.comboBox_VersionCheckTypes.Items.Count > 0)
                {
                    this.comboBox_VersionCheckTypes.SelectedIndex = 0;
                }

                this.checkBox_CheckSerialNo.Checked = this._Settings.Settings.CheckSerialNo;
                this.checkBox_UseLrdLwr.Checked = this._Settings.Settings.UseLrdLwr;

                // A null watchdog value means the device default applies. That shows as an
                // unticked box with the spinner at 0, and the 0 is never stored. Spinner values
                // above the control's Maximum throw when assigned.
                if (!this._Settings.Settings.WatchdogMultiplier.HasValue)
                {
                    this.checkBox_UseMultiplier.Checked = false;
                    this.numericUpDown_Multiplier.Value = 0;
                }
                else
                {
                    this.checkBox_UseMultiplier.Checked = true;
                    // When the stored value already equals the spinner value, the assignment
                    // raises no ValueChanged. Otherwise the event fires but returns at once
                    // because _IsInit is set.
                    this.numericUpDown_Multiplier.Value = this._Settings.Settings.WatchdogMultiplier.Value;
                }
                if (!this._Settings.Settings.PdiWatchdog.HasValue)
                {
                    this.checkBox_UsePdiWatchdog.Checked = false;
                    this.numericUpDown_PdiWatchdog.Value = 0;
                }
                else
                {
                    this.checkBox_UsePdiWatchdog.Checked = true;
                    this.numericUpDown_PdiWatchdog.Value = this._Settings.Settings.PdiWatchdog.Value;
                }
                if (!this._Settings.Settings.SmWatchdog.HasValue)
                {
                    this.checkBox_UseSmWatchdog.Checked = false;
                    this.numericUpDown_SmWatchdog.Value = 0;
                }
                else
                {
                    this.checkBox_UseSmWatchdog.Checked = true;
                    this.numericUpDown_SmWatchdog.Value = this._Settings.Settings.SmWatchdog.Value;
                }

                // Assigning a stored value larger than the spinner's Maximum throws
                // ArgumentOutOfRangeException, which leaves _IsInit still true.
                this.numericUpDown_SDOAccess.Value = this._Settings.Settings.MailboxAccessTimout;
                // The five timeouts are plain values with no override flag, so each one always has
                // a stored number and its spinner shows it directly.
                this.numericUpDown_I2P.Value = this._Settings.Settings.PreopTimeout;
                this.numericUpDown_P2SorS2O.Value = this._Settings.Settings.SafeopOpTimeout;
                this.numericUpDown_Back2PorI.Value = this._Settings.Settings.BackToInitTimeout;
                this.numericUpDown_O2S.Value = this._Settings.Settings.BackToSafeopTimeout;

                // The checkbox mirrors whether an override exists. The spinner shows 0 when there
                // is none.
                this.checkBox_UseOutputMailBoxSize.Checked = this._Settings.Settings.MailBoxOutputSize.HasValue;
                this.numericUpDown_OutputMailBoxSize.Value = !this._Settings.Settings.MailBoxOutputSize.HasValue ? 0 : this._Settings.Settings.MailBoxOutputSize.Value;
                this.checkBox_UseInputMailBoxSize.Checked = this._Settings.Settings.MailBoxInputSize.HasValue;
                this.numericUpDown_InputMailBoxSize.Value = !this._Settings.Settings.MailBoxInputSize.HasValue ? 0 : this._Settings.Settings.MailBoxInputSize.Value;

                // Both radio buttons are set explicitly so that the pair always matches the stored
                // mode, whatever the designer default is.
                this.radioButton_Cyclic.Checked = this._Settings.Settings.MailboxPollingMode;
                // The period is loaded whatever the mode, so switching to Cyclic later shows the
                // stored period.
                this.numericUpDown_Cyclic.Value = this._Settings.Settings.MailboxPollingPeriod;
                this.radioButton_StateChange.Checked = !this._Settings.Settings.MailboxPollingMode;
            }
            _IsInit = false;
        }

        /// <summary>
        /// Converts the PDI watchdog count into a display string, or null when there is no
        /// override. An unset multiplier uses DefaultMultiplier.
        /// </summary>
        private string PdiWatchdogMs
        {
            get
            {
                if (!this._Settings.Settings.PdiWatchdog.HasValue)
                {
                    return null;
                }
                else
                {
                    // With the default multiplier, the product stays exact for counts up to
                    // 1,717,986, since 1,717,986 * 2500 = 4,294,965,000 is still below
                    // uint.MaxValue.
                    uint multiplier         = !this._Settings.Settings.WatchdogMultiplier.HasValue ? DefaultMultiplier : this._Settings.Settings.WatchdogMultiplier.Value;
                    // Time in ms is count * (multiplier + 2) / 25000. With the default multiplier
                    // 2498 and a count of 1000, that is 1000 * 2500 / 25000 = 100.000 ms. The
                    // multiplication is done in uint before the cast, so it wraps for large
                    // products; for example, 2,000,000 * 2500 exceeds uint.MaxValue.
                    double ms               = (double)(this._Settings.Settings.PdiWatchdog.Value * (multiplier + 2)) / SlaveAdvancedOptionsTabControl.DblMhzMSecDivider;
                    // The decimal separator follows the current culture, so 100 ms shows as
                    // "100.000 ms" under an English culture.
                    return string.Format("{0} ms", ms.ToString("0.000"));
                }
            }
        }

        /// <summary>
        /// Same conversion as PdiWatchdogMs, applied to the SM watchdog.
        /// </summary>
        private string SmWatchdogMs
        {
            get
            {
                // With no SM override, the property yields null rather than a string such as
                // "0.000 ms".
                if (!this._Settings.Settings.SmWatchdog.HasValue)
                {
                    return null;
                }
                else
                {
                    // For example, a stored multiplier of 998 with a count of 500 gives 500 * 1000
                    // / 25000 = 20.000 ms.
                    uint multiplier         = !this._Settings.Settings.WatchdogMultiplier.HasValue ? DefaultMultiplier : this._Settings.Settings.WatchdogMultiplier.Value;
                    // Same uint product as above: count * (multiplier + 2) wraps before the double
                    // division when it exceeds uint.MaxValue.
                    double ms               = (double)(this._Settings.Settings.SmWatchdog.Value * (multiplier + 2)) / SlaveAdvancedOptionsTabControl.DblMhzMSecDivider;
                    return string.Format("{0} ms", ms.ToString("0.000"));
                }
            }
        }

        /// <summary>
        /// Every handler calls this after changing one field, so each edit is written to the
        /// slave's stored settings straight away. The second argument is passed as false.
        /// </summary>
        private void UpdateSlaveSettings()
        {
            // Passes the whole settings object rather than the one changed field, so each edit
            // hands over every value the tab holds, including ones changed earlier.
            this.Slave.SettingsData.Write(this._Settings.Settings, false);
        }

        #region events

        /// <summary>
        /// Each bool handler copies the checkbox state into one field and writes at once. There is
        /// no batching, so every click reaches the slave's settings.
        /// </summary>
        private void checkBox_CheckVendorId_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            this._Settings.Settings.CheckVendorId = this.checkBox_CheckVendorId.Checked;
            this.UpdateSlaveSettings();
        }

        private void checkBox_CheckProductCode_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            this._Settings.Settings.CheckProductCode = this.checkBox_CheckProductCode.Checked;
            this.UpdateSlaveSettings();
        }

        /// <summary>
        /// Combines two controls into one enum field: the checkbox decides whether a check happens,
        /// and the combo box decides which comparison. The combo box has no change handler of its
        /// own, so picking another comparison while the box stays ticked stores nothing.
        /// </summary>
        private void checkBox_CheckRevNo_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            // The comparison is taken from the combo box only at the moment the checkbox is
            // ticked. A ticked box with no selection stores None, which shows as unticked the next
            // time the slave is loaded.
            if (this.checkBox_CheckRevNo.Checked
                && null != this.comboBox_VersionCheckTypes.SelectedItem)
            {
                this._Settings.Settings.CheckRevisionNo = (this.comboBox_VersionCheckTypes.SelectedItem as ComboBoxCheckRevNoItem).Type;
            }
            else
            {
                this._Settings.Settings.CheckRevisionNo = EcSlaveCfgSettings.CheckType.None;
            }
            this.UpdateSlaveSettings();
        }

        private void checkBox_CheckSerialNo_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            this._Settings.Settings.CheckSerialNo = this.checkBox_CheckSerialNo.Checked;
            this.UpdateSlaveSettings();
        }

        private void checkBox_UseLrdLwr_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            this._Settings.Settings.UseLrdLwr = this.checkBox_UseLrdLwr.Checked;
            this.UpdateSlaveSettings();
        }

        private void checkBox_UseMultiplier_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            // Ticking always resets the spinner to DefaultMultiplier and discards any earlier
            // value. Setting Value first raises numericUpDown_Multiplier_ValueChanged, which
            // already stores and writes it. The assignment that follows therefore repeats that
            // store, and a second write happens below.
            if (this.checkBox_UseMultiplier.Checked)
            {
                // If the spinner already shows 2498 when the box is ticked, no ValueChanged fires.
                // This assignment is then the only store, and the write below is the only write.
                this.numericUpDown_Multiplier.Value = SlaveAdvancedOptionsTabControl.DefaultMultiplier;
                this._Settings.Settings.WatchdogMultiplier = decimal.ToUInt32(this.numericUpDown_Multiplier.Value);
            }
            else
            {
                // Resetting the spinner to 0 raises ValueChanged, which briefly stores 0 and
                // writes it. Setting the value to null afterwards replaces that, so this order
                // matters. Reversing it would leave 0 stored instead of null.
                this.numericUpDown_Multiplier.Value = 0;
                this._Settings.Settings.WatchdogMultiplier = null;
            }
            this.UpdateSlaveSettings();
        }

        /// <summary>
        /// Ticking gives the PDI watchdog an override with a starting count, and unticking removes
        /// it. The spinner shows 1000 or 0 to match.
        /// </summary>
        private void checkBox_UsePdiWatchdog_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            if (this.checkBox_UsePdiWatchdog.Checked)
            {
                // Ticking starts from a count of 1000. With the default multiplier, that is
                // 100.000 ms.
                this.numericUpDown_PdiWatchdog.Value = 1000;
                // If the spinner already shows 1000, no ValueChanged fires, and this assignment is
                // what stores the count.
                this._Settings.Settings.PdiWatchdog = decimal.ToUInt32(this.numericUpDown_PdiWatchdog.Value);
            }
            else
            {
                // Same order rule as the multiplier: 0 is stored by ValueChanged first, then
                // overwritten with null.
                this.numericUpDown_PdiWatchdog.Value = 0;
                this._Settings.Settings.PdiWatchdog = null;
            }
            this.UpdateSlaveSettings();
        }

        private void checkBox_UseSmWatchdog_CheckedChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            if (this.checkBox_UseSmWatchdog.Checked)
            {
                // As with the PDI watchdog, a count stored before unticking is not restored when
                // the box is ticked again; the count restarts at 1000.
                this.numericUpDown_SmWatchdog.Value = 1000;
                // A count of 1000 with the default multiplier gives 100.000 ms.
                this._Settings.Settings.SmWatchdog = decimal.ToUInt32(this.numericUpDown_SmWatchdog.Value);
            }
            else
            {
                this.numericUpDown_SmWatchdog.Value = 0;
                // The ValueChanged handler stores 0 first, and null then replaces it.
                this._Settings.Settings.SmWatchdog = null;
            }
            this.UpdateSlaveSettings();
        }

        /// <summary>
        /// Any spinner change stores a value, even when the checkbox is unticked, so editing the
        /// spinner alone creates an override.
        /// </summary>
        private void numericUpDown_Multiplier_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            // Negative values cannot reach decimal.ToUInt32, since no spinner here sets Minimum
            // and the default is 0. With DecimalPlaces left at 0, the values are whole numbers.
            this._Settings.Settings.WatchdogMultiplier = decimal.ToUInt32(this.numericUpDown_Multiplier.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_PdiWatchdog_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            // Changes to this spinner store a count even while the checkbox is unticked. The next
            // SetSlave then shows the box ticked, because it follows HasValue.
            this._Settings.Settings.PdiWatchdog = decimal.ToUInt32(this.numericUpDown_PdiWatchdog.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_SmWatchdog_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            // Same as the PDI spinner: any change stores a count, and a reload then shows the SM
            // checkbox ticked.
            this._Settings.Settings.SmWatchdog = decimal.ToUInt32(this.numericUpDown_SmWatchdog.Value);
            this.UpdateSlaveSettings();
        }

        /// <summary>
        /// Timeouts have no checkbox, so each change simply replaces the stored number, and 0 is
        /// stored like any other value. This one is the spinner beside "SDO Access:".
        /// </summary>
        private void numericUpDown_SDOAccess_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }

            this._Settings.Settings.MailboxAccessTimout = decimal.ToUInt32(this.numericUpDown_SDOAccess.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_I2P_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }
            // Stores PreopTimeout from the spinner beside the "Init->Pre-Op:" label.
            this._Settings.Settings.PreopTimeout = decimal.ToUInt32(this.numericUpDown_I2P.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_P2SorS2O_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }
            
            // Stores SafeopOpTimeout from the spinner beside the "Pre-Op->Safe-Op/Safe-Op->Op:"
            // label, one value for both transitions.
            this._Settings.Settings.SafeopOpTimeout = decimal.ToUInt32(this.numericUpDown_P2SorS2O.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_Back2PorI_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }
            
            // Stores BackToInitTimeout from the spinner beside "Back to Pre-Op,Init:".
            this._Settings.Settings.BackToInitTimeout = decimal.ToUInt32(this.numericUpDown_Back2PorI.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_O2S_ValueChanged(object sender, System.EventArgs e)
        {
            if (_IsInit)
            {
                return;
            }
            
            // Stores BackToSafeopTimeout from the bottom spinner, beside "Op->Safe-Op:".
            this._Settings.Settings.BackToSafeopTimeout = decimal.ToUInt32(this.numericUpDown_O2S.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_OutputMailBoxSize_ValueChanged(object sender, System.EventArgs e)
        {
            if (this._IsInit)
            {
                return;
            }

            // Stores the value whether or not the checkbox is ticked, so changing the spinner
            // turns the override on in the stored settings.
            this._Settings.Settings.MailBoxOutputSize = decimal.ToUInt32(this.numericUpDown_OutputMailBoxSize.Value);
            this.UpdateSlaveSettings();
        }

        private void numericUpDown_InputMailBoxSize_ValueChanged(object sender, System.EventArgs e)
        {
            if (this._IsInit)
            {
                return;
            }

            // Mirrors the output spinner: a change stores an input size override even with the
            // checkbox unticked.
            this._Settings.Settings.MailBoxInputSize = decimal.ToUInt32(this.numericUpDown_InputMailBoxSize.Value);
            this.UpdateSlaveSettings();
        }

        private void checkBox_UseOutputMailBoxSize_CheckedChanged(object sender, System.EventArgs e)
        {
            if (this._IsInit)
            {
                return;
            }

            // Ticking stores an override of 0 bytes. If the spinner was not already 0, the next
            // line raises ValueChanged, which stores 0 again and writes it.
            if (this.checkBox_UseOutputMailBoxSize.Checked)
            {
                // The field is set before the spinner so that 0 is stored even when the spinner
                // already shows 0 and raises no ValueChanged.
                this._Settings.Settings.MailBoxOutputSize = 0;
                this.numericUpDown_OutputMailBoxSize.Value = 0;
            }
            else
            {
                // When unticking, the spinner is reset first. Its ValueChanged stores 0, which the
                // null after it replaces, so no override is left.
                this.numericUpDown_OutputMailBoxSize.Value = 0;
                this._Settings.Settings.MailBoxOutputSize = null;
            }
            this.UpdateSlaveSettings();
        }

        private void checkBox_UseInputMailBoxSize_CheckedChanged(object sender, System.EventArgs e)
        {
            if (this._IsInit)
            {
                return;
            }

            // Same sequence as the output size: ticking stores 0 bytes.
            if (this.checkBox_UseInputMailBoxSize.Checked)
            {
                this._Settings.Settings.MailBoxInputSize = 0;
                this.numericUpDown_InputMailBoxSize.Value = 0;
            }
            else
            {
                // Same order as the output size: the null comes after the spinner reset.
                this.numericUpDown_InputMailBoxSize.Value = 0;
                this._Settings.Settings.MailBoxInputSize = null;
            }
            this.UpdateSlaveSettings();
        }

        /// <summary>
        /// Switching modes fires this handler and radioButton_StateChange_CheckedChanged once each.
        /// Both derive the same mode from their own button, so each switch writes the settings
        /// twice with the same value.
        /// </summary>
        private void radioButton_Cyclic_CheckedChanged(object sender, System.EventArgs e)
        {
            if (this._IsInit)
            {
                return;
            }

            // Derives the mode from this button's own state, so the stored mode is correct
            // whichever of the two events arrives first.
            if (this.radioButton_Cyclic.Checked)
            {
                this._Settings.Settings.MailboxPollingMode = true;
            }
            else
            {
                this._Settings.Settings.MailboxPollingMode = false;
            }
            this.UpdateSlaveSettings();
        }

        private void radioButton_StateChange_CheckedChanged(object sender, System.EventArgs e)
        {
            if (this._IsInit)
            {
                return;
            }

            // State Change checked maps to false, the inverse of the Cyclic handler's mapping.
            if (this.radioButton_StateChange.Checked)
            {
                this._Settings.Settings.MailboxPollingMode = false;
            }
            else
            {
                this._Settings.Settings.MailboxPollingMode = true;
            }
            this.UpdateSlaveSettings();
        }

        /// <summary>
        /// The period is stored whatever polling mode is selected.
        /// </summary>
        private void numericUpDown_Cyclic_ValueChanged(object sender, System.EventArgs e)
        {
            if (this._IsInit)
            {
                return;
            }

            this._Settings.Settings.MailboxPollingPeriod = decimal.ToUInt32(this.numericUpDown_Cyclic.Value);
            this.UpdateSlaveSettings();
        }

        #endregion

        /// <summary>
        /// Disposes components when present. base.Dispose then releases the child controls created
        /// in InitializeComponent.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Builds and lays out the controls and wires every change handler except for the combo
        /// box, which gets none. Each spinner's Maximum bounds what SetSlave may assign. The
        /// designer checks State Change, and SetSlave then overwrites that from the stored mode.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel6 = new System.Windows.Forms.Panel();
            this.checkBox_UseOutputMailBoxSize = new System.Windows.Forms.CheckBox();
            this.checkBox_UseInputMailBoxSize = new System.Windows.Forms.CheckBox();
            this.numericUpDown_OutputMailBoxSize = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_InputMailBoxSize = new System.Windows.Forms.NumericUpDown();
            this.label14 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.panel5 = new System.Windows.Forms.Panel();
            this.label3 = new System.Windows.Forms.Label();
            this.numericUpDown_SDOAccess = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_I2P = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_P2SorS2O = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_Back2PorI = new System.Windows.Forms.NumericUpDown();
            this.label12 = new System.Windows.Forms.Label();
            this.numericUpDown_O2S = new System.Windows.Forms.NumericUpDown();
            this.label10 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.panel4 = new System.Windows.Forms.Panel();
            this.checkBox_UseMultiplier = new System.Windows.Forms.CheckBox();
            this.checkBox_UsePdiWatchdog = new System.Windows.Forms.CheckBox();
            this.checkBox_UseSmWatchdog = new System.Windows.Forms.CheckBox();
            this.numericUpDown_Multiplier = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_SmWatchdog = new System.Windows.Forms.NumericUpDown();
            this.numericUpDown_PdiWatchdog = new System.Windows.Forms.NumericUpDown();
            this.panel3 = new System.Windows.Forms.Panel();
            this.checkBox_UseLrdLwr = new System.Windows.Forms.CheckBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.checkBox_CheckVendorId = new System.Windows.Forms.CheckBox();
            this.checkBox_CheckProductCode = new System.Windows.Forms.CheckBox();
            this.checkBox_CheckRevNo = new System.Windows.Forms.CheckBox();
            this.checkBox_CheckSerialNo = new System.Windows.Forms.CheckBox();
            this.comboBox_VersionCheckTypes = new System.Windows.Forms.ComboBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.radioButton_StateChange = new System.Windows.Forms.RadioButton();
            this.radioButton_Cyclic = new System.Windows.Forms.RadioButton();
            this.numericUpDown_Cyclic = new System.Windows.Forms.NumericUpDown();
            this.label15 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.panel6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_OutputMailBoxSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_InputMailBoxSize)).BeginInit();
            this.panel5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_SDOAccess)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_I2P)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_P2SorS2O)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Back2PorI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_O2S)).BeginInit();
            this.panel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Multiplier)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_SmWatchdog)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_PdiWatchdog)).BeginInit();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Cyclic)).BeginInit();
            this.SuspendLayout();
            // 
            // panel6
            // 
            this.panel6.Controls.Add(this.checkBox_UseOutputMailBoxSize);
            this.panel6.Controls.Add(this.checkBox_UseInputMailBoxSize);
            this.panel6.Controls.Add(this.numericUpDown_OutputMailBoxSize);
            this.panel6.Controls.Add(this.numericUpDown_InputMailBoxSize);
            this.panel6.Controls.Add(this.label14);
            this.panel6.Controls.Add(this.label13);
            this.panel6.Location = new System.Drawing.Point(470, 183);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(341, 50);
            this.panel6.TabIndex = 20;
            // 
            // checkBox_UseOutputMailBoxSize
            // 
            this.checkBox_UseOutputMailBoxSize.AutoSize = true;
            this.checkBox_UseOutputMailBoxSize.Location = new System.Drawing.Point(3, 3);
            this.checkBox_UseOutputMailBoxSize.Name = "checkBox_UseOutputMailBoxSize";
            this.checkBox_UseOutputMailBoxSize.Size = new System.Drawing.Size(96, 16);
            this.checkBox_UseOutputMailBoxSize.TabIndex = 0;
            this.checkBox_UseOutputMailBoxSize.Text = "Output Size:";
            this.checkBox_UseOutputMailBoxSize.UseVisualStyleBackColor = true;
            this.checkBox_UseOutputMailBoxSize.CheckedChanged += new System.EventHandler(this.checkBox_UseOutputMailBoxSize_CheckedChanged);
            // 
            // checkBox_UseInputMailBoxSize
            // 
            this.checkBox_UseInputMailBoxSize.AutoSize = true;
            this.checkBox_UseInputMailBoxSize.Location = new System.Drawing.Point(3, 26);
            this.checkBox_UseInputMailBoxSize.Name = "checkBox_UseInputMailBoxSize";
            this.checkBox_UseInputMailBoxSize.Size = new System.Drawing.Size(90, 16);
            this.checkBox_UseInputMailBoxSize.TabIndex = 0;
            this.checkBox_UseInputMailBoxSize.Text = "Input Size:";
            this.checkBox_UseInputMailBoxSize.UseVisualStyleBackColor = true;
            this.checkBox_UseInputMailBoxSize.CheckedChanged += new System.EventHandler(this.checkBox_UseInputMailBoxSize_CheckedChanged);
            // 
            // numericUpDown_OutputMailBoxSize
            // 
            this.numericUpDown_OutputMailBoxSize.Location = new System.Drawing.Point(190, 1);
            this.numericUpDown_OutputMailBoxSize.Maximum = new decimal(new int[] {
            -727379968,
            232,
            0,
            0});
            this.numericUpDown_OutputMailBoxSize.Name = "numericUpDown_OutputMailBoxSize";
            this.numericUpDown_OutputMailBoxSize.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_OutputMailBoxSize.TabIndex = 2;
            this.numericUpDown_OutputMailBoxSize.ValueChanged += new System.EventHandler(this.numericUpDown_OutputMailBoxSize_ValueChanged);
            // 
            // numericUpDown_InputMailBoxSize
            // 
            this.numericUpDown_InputMailBoxSize.Location = new System.Drawing.Point(190, 24);
            this.numericUpDown_InputMailBoxSize.Maximum = new decimal(new int[] {
            -727379968,
            232,
            0,
            0});
            this.numericUpDown_InputMailBoxSize.Name = "numericUpDown_InputMailBoxSize";
            this.numericUpDown_InputMailBoxSize.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_InputMailBoxSize.TabIndex = 2;
            this.numericUpDown_InputMailBoxSize.ValueChanged += new System.EventHandler(this.numericUpDown_InputMailBoxSize_ValueChanged);
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new System.Drawing.Point(283, 5);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(35, 12);
            this.label14.TabIndex = 0;
            this.label14.Text = "bytes";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(283, 28);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(35, 12);
            this.label13.TabIndex = 0;
            this.label13.Text = "bytes";
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.label3);
            this.panel5.Controls.Add(this.numericUpDown_SDOAccess);
            this.panel5.Controls.Add(this.numericUpDown_I2P);
            this.panel5.Controls.Add(this.numericUpDown_P2SorS2O);
            this.panel5.Controls.Add(this.numericUpDown_Back2PorI);
            this.panel5.Controls.Add(this.label12);
            this.panel5.Controls.Add(this.numericUpDown_O2S);
            this.panel5.Controls.Add(this.label10);
            this.panel5.Controls.Add(this.label5);
            this.panel5.Controls.Add(this.label8);
            this.panel5.Controls.Add(this.label7);
            this.panel5.Controls.Add(this.label6);
            this.panel5.Controls.Add(this.label9);
            this.panel5.Controls.Add(this.label11);
            this.panel5.Controls.Add(this.label4);
            this.panel5.Location = new System.Drawing.Point(470, 27);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(338, 133);
            this.panel5.TabIndex = 19;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(3, 5);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(71, 12);
            this.label3.TabIndex = 0;
            this.label3.Text = "SDO Access:";
            // 
            // numericUpDown_SDOAccess
            // 
            this.numericUpDown_SDOAccess.Location = new System.Drawing.Point(192, 0);
            this.numericUpDown_SDOAccess.Maximum = new decimal(new int[] {
            -727379968,
            232,
            0,
            0});
            this.numericUpDown_SDOAccess.Name = "numericUpDown_SDOAccess";
            this.numericUpDown_SDOAccess.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_SDOAccess.TabIndex = 2;
            this.numericUpDown_SDOAccess.ValueChanged += new System.EventHandler(this.numericUpDown_SDOAccess_ValueChanged);
            // 
            // numericUpDown_I2P
            // 
            this.numericUpDown_I2P.Location = new System.Drawing.Point(192, 27);
            this.numericUpDown_I2P.Maximum = new decimal(new int[] {
            -727379968,
            232,
            0,
            0});
            this.numericUpDown_I2P.Name = "numericUpDown_I2P";
            this.numericUpDown_I2P.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_I2P.TabIndex = 2;
            this.numericUpDown_I2P.ValueChanged += new System.EventHandler(this.numericUpDown_I2P_ValueChanged);
            // 
            // numericUpDown_P2SorS2O
            // 
            this.numericUpDown_P2SorS2O.Location = new System.Drawing.Point(192, 54);
            this.numericUpDown_P2SorS2O.Maximum = new decimal(new int[] {
            -727379968,
            232,
            0,
            0});
            this.numericUpDown_P2SorS2O.Name = "numericUpDown_P2SorS2O";
            this.numericUpDown_P2SorS2O.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_P2SorS2O.TabIndex = 2;
            this.numericUpDown_P2SorS2O.ValueChanged += new System.EventHandler(this.numericUpDown_P2SorS2O_ValueChanged);
            // 
            // numericUpDown_Back2PorI
            // 
            this.numericUpDown_Back2PorI.Location = new System.Drawing.Point(192, 81);
            this.numericUpDown_Back2PorI.Maximum = new decimal(new int[] {
            -727379968,
            232,
            0,
            0});
            this.numericUpDown_Back2PorI.Name = "numericUpDown_Back2PorI";
            this.numericUpDown_Back2PorI.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_Back2PorI.TabIndex = 2;
            this.numericUpDown_Back2PorI.ValueChanged += new System.EventHandler(this.numericUpDown_Back2PorI_ValueChanged);
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(285, 115);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(17, 12);
            this.label12.TabIndex = 0;
            this.label12.Text = "ms";
            // 
            // numericUpDown_O2S
            // 
            this.numericUpDown_O2S.Location = new System.Drawing.Point(192, 110);
            this.numericUpDown_O2S.Maximum = new decimal(new int[] {
            -727379968,
            232,
            0,
            0});
            this.numericUpDown_O2S.Name = "numericUpDown_O2S";
            this.numericUpDown_O2S.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_O2S.TabIndex = 2;
            this.numericUpDown_O2S.ValueChanged += new System.EventHandler(this.numericUpDown_O2S_ValueChanged);
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(285, 86);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(17, 12);
            this.label10.TabIndex = 0;
            this.label10.Text = "ms";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(3, 32);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(83, 12);
            this.label5.TabIndex = 0;
            this.label5.Text = "Init->Pre-Op:";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(285, 59);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(17, 12);
            this.label8.TabIndex = 0;
            this.label8.Text = "ms";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(3, 59);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(173, 12);
            this.label7.TabIndex = 0;
            this.label7.Text = "Pre-Op->Safe-Op/Safe-Op->Op:";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(285, 32);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(17, 12);
            this.label6.TabIndex = 0;
            this.label6.Text = "ms";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(3, 86);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(125, 12);
            this.label9.TabIndex = 0;
            this.label9.Text = "Back to Pre-Op,Init:";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(3, 115);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(77, 12);
            this.label11.TabIndex = 0;
            this.label11.Text = "Op->Safe-Op:";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(285, 5);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(17, 12);
            this.label4.TabIndex = 0;
            this.label4.Text = "ms";
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.checkBox_UseMultiplier);
            this.panel4.Controls.Add(this.checkBox_UsePdiWatchdog);
            this.panel4.Controls.Add(this.checkBox_UseSmWatchdog);
            this.panel4.Controls.Add(this.numericUpDown_Multiplier);
            this.panel4.Controls.Add(this.numericUpDown_SmWatchdog);
            this.panel4.Controls.Add(this.numericUpDown_PdiWatchdog);
            this.panel4.Location = new System.Drawing.Point(23, 210);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(371, 68);
            this.panel4.TabIndex = 18;
            // 
            // checkBox_UseMultiplier
            // 
            this.checkBox_UseMultiplier.AutoSize = true;
            this.checkBox_UseMultiplier.Location = new System.Drawing.Point(0, 4);
            this.checkBox_UseMultiplier.Name = "checkBox_UseMultiplier";
            this.checkBox_UseMultiplier.Size = new System.Drawing.Size(192, 16);
            this.checkBox_UseMultiplier.TabIndex = 0;
            this.checkBox_UseMultiplier.Text = "Set Multiplier (Reg.:0x400):";
            this.checkBox_UseMultiplier.UseVisualStyleBackColor = true;
            this.checkBox_UseMultiplier.CheckedChanged += new System.EventHandler(this.checkBox_UseMultiplier_CheckedChanged);
            // 
            // checkBox_UsePdiWatchdog
            // 
            this.checkBox_UsePdiWatchdog.AutoSize = true;
            this.checkBox_UsePdiWatchdog.Location = new System.Drawing.Point(0, 26);
            this.checkBox_UsePdiWatchdog.Name = "checkBox_UsePdiWatchdog";
            this.checkBox_UsePdiWatchdog.Size = new System.Drawing.Size(204, 16);
            this.checkBox_UsePdiWatchdog.TabIndex = 0;
            this.checkBox_UsePdiWatchdog.Text = "Set PDI Watchdog (Reg.:0x410):";
            this.checkBox_UsePdiWatchdog.UseVisualStyleBackColor = true;
            this.checkBox_UsePdiWatchdog.CheckedChanged += new System.EventHandler(this.checkBox_UsePdiWatchdog_CheckedChanged);
            // 
            // checkBox_UseSmWatchdog
            // 
            this.checkBox_UseSmWatchdog.AutoSize = true;
            this.checkBox_UseSmWatchdog.Location = new System.Drawing.Point(0, 48);
            this.checkBox_UseSmWatchdog.Name = "checkBox_UseSmWatchdog";
            this.checkBox_UseSmWatchdog.Size = new System.Drawing.Size(198, 16);
            this.checkBox_UseSmWatchdog.TabIndex = 0;
            this.checkBox_UseSmWatchdog.Text = "Set SM Watchdog (Reg.:0x420):";
            this.checkBox_UseSmWatchdog.UseVisualStyleBackColor = true;
            this.checkBox_UseSmWatchdog.CheckedChanged += new System.EventHandler(this.checkBox_UseSmWatchdog_CheckedChanged);
            // 
            // numericUpDown_Multiplier
            // 
            this.numericUpDown_Multiplier.Location = new System.Drawing.Point(213, 2);
            this.numericUpDown_Multiplier.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
            this.numericUpDown_Multiplier.Name = "numericUpDown_Multiplier";
            this.numericUpDown_Multiplier.Size = new System.Drawing.Size(120, 21);
            this.numericUpDown_Multiplier.TabIndex = 2;
            this.numericUpDown_Multiplier.ValueChanged += new System.EventHandler(this.numericUpDown_Multiplier_ValueChanged);
            // 
            // numericUpDown_SmWatchdog
            // 
            this.numericUpDown_SmWatchdog.Location = new System.Drawing.Point(213, 46);
            this.numericUpDown_SmWatchdog.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
            this.numericUpDown_SmWatchdog.Name = "numericUpDown_SmWatchdog";
            this.numericUpDown_SmWatchdog.Size = new System.Drawing.Size(120, 21);
            this.numericUpDown_SmWatchdog.TabIndex = 2;
            this.numericUpDown_SmWatchdog.ValueChanged += new System.EventHandler(this.numericUpDown_SmWatchdog_ValueChanged);
            // 
            // numericUpDown_PdiWatchdog
            // 
            this.numericUpDown_PdiWatchdog.Location = new System.Drawing.Point(213, 24);
            this.numericUpDown_PdiWatchdog.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
            this.numericUpDown_PdiWatchdog.Name = "numericUpDown_PdiWatchdog";
            this.numericUpDown_PdiWatchdog.Size = new System.Drawing.Size(120, 21);
            this.numericUpDown_PdiWatchdog.TabIndex = 2;
            this.numericUpDown_PdiWatchdog.ValueChanged += new System.EventHandler(this.numericUpDown_PdiWatchdog_ValueChanged);
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.checkBox_UseLrdLwr);
            this.panel3.Location = new System.Drawing.Point(23, 159);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(245, 23);
            this.panel3.TabIndex = 17;
            // 
            // checkBox_UseLrdLwr
            // 
            this.checkBox_UseLrdLwr.AutoSize = true;
            this.checkBox_UseLrdLwr.Location = new System.Drawing.Point(3, 3);
            this.checkBox_UseLrdLwr.Name = "checkBox_UseLrdLwr";
            this.checkBox_UseLrdLwr.Size = new System.Drawing.Size(180, 16);
            this.checkBox_UseLrdLwr.TabIndex = 0;
            this.checkBox_UseLrdLwr.Text = "Use LRD/LWR instead of LRW";
            this.checkBox_UseLrdLwr.UseVisualStyleBackColor = true;
            this.checkBox_UseLrdLwr.CheckedChanged += new System.EventHandler(this.checkBox_UseLrdLwr_CheckedChanged);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.checkBox_CheckVendorId);
            this.panel2.Controls.Add(this.checkBox_CheckProductCode);
            this.panel2.Controls.Add(this.checkBox_CheckRevNo);
            this.panel2.Controls.Add(this.checkBox_CheckSerialNo);
            this.panel2.Controls.Add(this.comboBox_VersionCheckTypes);
            this.panel2.Location = new System.Drawing.Point(23, 27);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(245, 111);
            this.panel2.TabIndex = 16;
            // 
            // checkBox_CheckVendorId
            // 
            this.checkBox_CheckVendorId.AutoSize = true;
            this.checkBox_CheckVendorId.Location = new System.Drawing.Point(3, 4);
            this.checkBox_CheckVendorId.Name = "checkBox_CheckVendorId";
            this.checkBox_CheckVendorId.Size = new System.Drawing.Size(114, 16);
            this.checkBox_CheckVendorId.TabIndex = 0;
            this.checkBox_CheckVendorId.Text = "Check Vendor ID";
            this.checkBox_CheckVendorId.UseVisualStyleBackColor = true;
            this.checkBox_CheckVendorId.CheckedChanged += new System.EventHandler(this.checkBox_CheckVendorId_CheckedChanged);
            // 
            // checkBox_CheckProductCode
            // 
            this.checkBox_CheckProductCode.AutoSize = true;
            this.checkBox_CheckProductCode.Location = new System.Drawing.Point(3, 26);
            this.checkBox_CheckProductCode.Name = "checkBox_CheckProductCode";
            this.checkBox_CheckProductCode.Size = new System.Drawing.Size(132, 16);
            this.checkBox_CheckProductCode.TabIndex = 0;
            this.checkBox_CheckProductCode.Text = "Check Product Code";
            this.checkBox_CheckProductCode.UseVisualStyleBackColor = true;
            this.checkBox_CheckProductCode.CheckedChanged += new System.EventHandler(this.checkBox_CheckProductCode_CheckedChanged);
            // 
            // checkBox_CheckRevNo
            // 
            this.checkBox_CheckRevNo.AutoSize = true;
            this.checkBox_CheckRevNo.Location = new System.Drawing.Point(3, 48);
            this.checkBox_CheckRevNo.Name = "checkBox_CheckRevNo";
            this.checkBox_CheckRevNo.Size = new System.Drawing.Size(150, 16);
            this.checkBox_CheckRevNo.TabIndex = 0;
            this.checkBox_CheckRevNo.Text = "Check Revision Number";
            this.checkBox_CheckRevNo.UseVisualStyleBackColor = true;
            this.checkBox_CheckRevNo.CheckedChanged += new System.EventHandler(this.checkBox_CheckRevNo_CheckedChanged);
            // 
            // checkBox_CheckSerialNo
            // 
            this.checkBox_CheckSerialNo.AutoSize = true;
            this.checkBox_CheckSerialNo.Location = new System.Drawing.Point(3, 96);
            this.checkBox_CheckSerialNo.Name = "checkBox_CheckSerialNo";
            this.checkBox_CheckSerialNo.Size = new System.Drawing.Size(138, 16);
            this.checkBox_CheckSerialNo.TabIndex = 0;
            this.checkBox_CheckSerialNo.Text = "Check Serial Number";
            this.checkBox_CheckSerialNo.UseVisualStyleBackColor = true;
            this.checkBox_CheckSerialNo.CheckedChanged += new System.EventHandler(this.checkBox_CheckSerialNo_CheckedChanged);
            // 
            // comboBox_VersionCheckTypes
            // 
            this.comboBox_VersionCheckTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_VersionCheckTypes.FormattingEnabled = true;
            this.comboBox_VersionCheckTypes.Location = new System.Drawing.Point(19, 70);
            this.comboBox_VersionCheckTypes.Name = "comboBox_VersionCheckTypes";
            this.comboBox_VersionCheckTypes.Size = new System.Drawing.Size(121, 20);
            this.comboBox_VersionCheckTypes.TabIndex = 1;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.radioButton_StateChange);
            this.panel1.Controls.Add(this.radioButton_Cyclic);
            this.panel1.Controls.Add(this.numericUpDown_Cyclic);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Location = new System.Drawing.Point(470, 254);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(331, 49);
            this.panel1.TabIndex = 15;
            // 
            // radioButton_StateChange
            // 
            this.radioButton_StateChange.AutoSize = true;
            this.radioButton_StateChange.Checked = true;
            this.radioButton_StateChange.Location = new System.Drawing.Point(5, 24);
            this.radioButton_StateChange.Name = "radioButton_StateChange";
            this.radioButton_StateChange.Size = new System.Drawing.Size(95, 16);
            this.radioButton_StateChange.TabIndex = 0;
            this.radioButton_StateChange.TabStop = true;
            this.radioButton_StateChange.Text = "State Change";
            this.radioButton_StateChange.UseVisualStyleBackColor = true;
            this.radioButton_StateChange.CheckedChanged += new System.EventHandler(this.radioButton_StateChange_CheckedChanged);
            // 
            // radioButton_Cyclic
            // 
            this.radioButton_Cyclic.AutoSize = true;
            this.radioButton_Cyclic.Location = new System.Drawing.Point(5, 2);
            this.radioButton_Cyclic.Name = "radioButton_Cyclic";
            this.radioButton_Cyclic.Size = new System.Drawing.Size(59, 16);
            this.radioButton_Cyclic.TabIndex = 0;
            this.radioButton_Cyclic.Text = "Cyclic";
            this.radioButton_Cyclic.UseVisualStyleBackColor = true;
            this.radioButton_Cyclic.CheckedChanged += new System.EventHandler(this.radioButton_Cyclic_CheckedChanged);
            // 
            // numericUpDown_Cyclic
            // 
            this.numericUpDown_Cyclic.Location = new System.Drawing.Point(192, 2);
            this.numericUpDown_Cyclic.Maximum = new decimal(new int[] {
            276447232,
            23283,
            0,
            0});
            this.numericUpDown_Cyclic.Name = "numericUpDown_Cyclic";
            this.numericUpDown_Cyclic.Size = new System.Drawing.Size(87, 21);
            this.numericUpDown_Cyclic.TabIndex = 2;
            this.numericUpDown_Cyclic.ValueChanged += new System.EventHandler(this.numericUpDown_Cyclic_ValueChanged);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(285, 7);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(17, 12);
            this.label15.TabIndex = 0;
            this.label15.Text = "ms";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(15, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(101, 12);
            this.label1.TabIndex = 21;
            this.label1.Text = "Startup Checking";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(461, 9);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(53, 12);
            this.label2.TabIndex = 21;
            this.label2.Text = "Timeouts";
            // 
            // label16
            // 
            this.label16.AutoSize = true;
            this.label16.Location = new System.Drawing.Point(15, 144);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(107, 12);
            this.label16.TabIndex = 21;
            this.label16.Text = "Process Data Mode";
            // 
            // label17
            // 
            this.label17.AutoSize = true;
            this.label17.Location = new System.Drawing.Point(15, 190);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(113, 12);
            this.label17.TabIndex = 21;
            this.label17.Text = "Overwrite Watchdog";
            // 
            // label18
            // 
            this.label18.AutoSize = true;
            this.label18.Location = new System.Drawing.Point(461, 166);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(137, 12);
            this.label18.TabIndex = 21;
            this.label18.Text = "Overwrite Mailbox Size";
            // 
            // label19
            // 
            this.label19.AutoSize = true;
            this.label19.Location = new System.Drawing.Point(461, 239);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(77, 12);
            this.label19.TabIndex = 21;
            this.label19.Text = "Mailbox Mode";
            // 
            // SlaveAdvancedOptionsTabControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label19);
            this.Controls.Add(this.label18);
            this.Controls.Add(this.label17);
            this.Controls.Add(this.label16);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.panel6);
            this.Controls.Add(this.panel5);
            this.Controls.Add(this.panel4);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "SlaveAdvancedOptionsTabControl";
            this.Size = new System.Drawing.Size(875, 389);
            this.panel6.ResumeLayout(false);
            this.panel6.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_OutputMailBoxSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_InputMailBoxSize)).EndInit();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_SDOAccess)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_I2P)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_P2SorS2O)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Back2PorI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_O2S)).EndInit();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Multiplier)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_SmWatchdog)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_PdiWatchdog)).EndInit();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_Cyclic)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        /// <summary>
        /// Combo box entry for the revision comparison. ToString supplies the text shown in the
        /// list. None and unknown types show as an empty string.
        /// </summary>
        private class ComboBoxCheckRevNoItem
        {
            /// <summary>
            /// Read by SetSlave to match the stored comparison, and by the revision handler to
            /// store the chosen one.
            /// </summary>
            public EcSlaveCfgSettings.CheckType Type
            {
                get
                {
                    return this._Type;
                }
            }
            /// <summary>
            /// The initializer is always replaced, since the only constructor assigns the field.
            /// </summary>
            private EcSlaveCfgSettings.CheckType _Type = EcSlaveCfgSettings.CheckType.None;

            public ComboBoxCheckRevNoItem(EcSlaveCfgSettings.CheckType type)
            {
                this._Type = type;
            }

            public override string ToString()
            {
                // The combo box shows each item through ToString, so these strings are the visible
                // choices.
                switch (this._Type)
                {
                    case EcSlaveCfgSettings.CheckType.None:
                        return "";

                    case EcSlaveCfgSettings.CheckType.Equal:
                        return "==";

                    case EcSlaveCfgSettings.CheckType.GreaterOrEqual:
                        return ">=";

                    case EcSlaveCfgSettings.CheckType.LessOrEqual:
                        return "<=";

                    // Covers values outside the four named members, for instance an integer cast
                    // to the enum.
                    default:
                        return "";

                }
            }
        }
    }
}
