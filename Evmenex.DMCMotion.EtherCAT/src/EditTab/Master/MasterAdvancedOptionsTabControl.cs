/*
 * Implements a settings tab that shows and edits the master's retry count and property list, along
 * with one root device's configuration settings. SetDevice loads the master values and the root
 * device's values into the controls while _IsInit is set, so nothing is written back during the
 * load. After that, each edit handler changes _Settings.Settings in place and calls
 * UpdateSlaveSettings to write it at once. The master retry count is written through the base
 * Device's own settings instead. The apply button copies each ticked group of _Settings to every
 * device in Device.Slaves. The edit handlers use _Slave and _Settings, which only SetDevice fills,
 * so a device must be set before edits reach any settings.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using EcCore;
using EcEniEngine;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// Device and SetDevice come from MasterTabPageControl. This control reads Device for the
    /// master's settings, its property list and its device list.
    /// </summary>
    public class MasterAdvancedOptionsTabControl : MasterTabPageControl
    {
        /// <summary>
        /// Multiplier used when none is stored, and the value a newly ticked multiplier starts at.
        /// </summary>
        private const uint DefaultMultiplier = 2498;
        /// <summary>
        /// Divisor turning watchdog ticks times (multiplier + 2) into milliseconds.
        /// </summary>
        private const double DblMhzMSecDivider = 25e3;

        #region Component Designer generated code

        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            // The container is only disposed on an explicit Dispose, not from a finalizer. The
            // base call then releases the child controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds two group boxes. The master box holds the retry spinner and the property grid.
        /// The slave box holds six panels, each paired with a tick box, plus the apply button
        /// below. Every edit control is wired to a handler in this class. The
        /// SuspendLayout/BeginInit calls are matched by ResumeLayout/EndInit at the end, so layout
        /// and value checks run once after all properties are set.
        /// </summary>
        private void InitializeComponent()
        {
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.dataGridView_MasterProperties = new System.Windows.Forms.DataGridView();
            this.Column1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.numericUpDown_InitCmdsRetries = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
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
            this.checkBox_ChangeWatchdog = new System.Windows.Forms.CheckBox();
            this.checkBox_ChangeProcessData = new System.Windows.Forms.CheckBox();
            this.checkBox_ChangeMailbox = new System.Windows.Forms.CheckBox();
            this.checkBox_ChangeMailBoxSize = new System.Windows.Forms.CheckBox();
            this.checkBox_ChangeTimeouts = new System.Windows.Forms.CheckBox();
            this.checkBox_StartupChecking = new System.Windows.Forms.CheckBox();
            this.button_applyall = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_MasterProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_InitCmdsRetries)).BeginInit();
            this.groupBox2.SuspendLayout();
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
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.dataGridView_MasterProperties);
            this.groupBox1.Controls.Add(this.numericUpDown_InitCmdsRetries);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Location = new System.Drawing.Point(3, 3);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(869, 171);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Master Settings";
            // 
            // dataGridView_MasterProperties
            // 
            this.dataGridView_MasterProperties.AllowUserToAddRows = false;
            this.dataGridView_MasterProperties.AllowUserToDeleteRows = false;
            this.dataGridView_MasterProperties.AllowUserToResizeColumns = false;
            this.dataGridView_MasterProperties.AllowUserToResizeRows = false;
            this.dataGridView_MasterProperties.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView_MasterProperties.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dataGridView_MasterProperties.ColumnHeadersHeight = 25;
            this.dataGridView_MasterProperties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView_MasterProperties.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column1,
            this.Column2});
            this.dataGridView_MasterProperties.Location = new System.Drawing.Point(185, 48);
            this.dataGridView_MasterProperties.Name = "dataGridView_MasterProperties";
            this.dataGridView_MasterProperties.RowHeadersVisible = false;
            this.dataGridView_MasterProperties.RowTemplate.Height = 23;
            this.dataGridView_MasterProperties.Size = new System.Drawing.Size(432, 117);
            this.dataGridView_MasterProperties.TabIndex = 2;
            // 
            // Column1
            // 
            this.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Column1.DataPropertyName = "Description";
            this.Column1.HeaderText = "Description";
            this.Column1.Name = "Column1";
            this.Column1.ReadOnly = true;
            // 
            // Column2
            // 
            this.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Column2.DataPropertyName = "Value";
            this.Column2.HeaderText = "Value";
            this.Column2.Name = "Column2";
            // 
            // numericUpDown_InitCmdsRetries
            // 
            this.numericUpDown_InitCmdsRetries.Location = new System.Drawing.Point(185, 19);
            this.numericUpDown_InitCmdsRetries.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
            this.numericUpDown_InitCmdsRetries.Name = "numericUpDown_InitCmdsRetries";
            this.numericUpDown_InitCmdsRetries.Size = new System.Drawing.Size(120, 21);
            this.numericUpDown_InitCmdsRetries.TabIndex = 1;
            this.numericUpDown_InitCmdsRetries.ValueChanged += new System.EventHandler(this.numericUpDown_InitCmdsRetries_ValueChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(26, 48);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(71, 12);
            this.label2.TabIndex = 0;
            this.label2.Text = "Properties:";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(26, 23);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(131, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "Init Command Retries:";
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox2.Controls.Add(this.panel6);
            this.groupBox2.Controls.Add(this.panel5);
            this.groupBox2.Controls.Add(this.panel4);
            this.groupBox2.Controls.Add(this.panel3);
            this.groupBox2.Controls.Add(this.panel2);
            this.groupBox2.Controls.Add(this.panel1);
            this.groupBox2.Controls.Add(this.checkBox_ChangeWatchdog);
            this.groupBox2.Controls.Add(this.checkBox_ChangeProcessData);
            this.groupBox2.Controls.Add(this.checkBox_ChangeMailbox);
            this.groupBox2.Controls.Add(this.checkBox_ChangeMailBoxSize);
            this.groupBox2.Controls.Add(this.checkBox_ChangeTimeouts);
            this.groupBox2.Controls.Add(this.checkBox_StartupChecking);
            this.groupBox2.Location = new System.Drawing.Point(3, 180);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(869, 354);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Slave Settings";
            // 
            // panel6
            // 
            this.panel6.Controls.Add(this.checkBox_UseOutputMailBoxSize);
            this.panel6.Controls.Add(this.checkBox_UseInputMailBoxSize);
            this.panel6.Controls.Add(this.numericUpDown_OutputMailBoxSize);
            this.panel6.Controls.Add(this.numericUpDown_InputMailBoxSize);
            this.panel6.Controls.Add(this.label14);
            this.panel6.Controls.Add(this.label13);
            this.panel6.Location = new System.Drawing.Point(510, 195);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(341, 50);
            this.panel6.TabIndex = 8;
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
            this.panel5.Location = new System.Drawing.Point(510, 39);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(338, 133);
            this.panel5.TabIndex = 7;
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
            this.panel4.Location = new System.Drawing.Point(63, 222);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(371, 68);
            this.panel4.TabIndex = 6;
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
            this.panel3.Location = new System.Drawing.Point(63, 171);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(245, 23);
            this.panel3.TabIndex = 5;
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
            this.panel2.Location = new System.Drawing.Point(63, 39);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(245, 111);
            this.panel2.TabIndex = 4;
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
            this.comboBox_VersionCheckTypes.SelectedIndexChanged += new System.EventHandler(this.comboBox_VersionCheckTypes_SelectedIndexChanged);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.radioButton_StateChange);
            this.panel1.Controls.Add(this.radioButton_Cyclic);
            this.panel1.Controls.Add(this.numericUpDown_Cyclic);
            this.panel1.Controls.Add(this.label15);
            this.panel1.Location = new System.Drawing.Point(510, 266);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(331, 49);
            this.panel1.TabIndex = 3;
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
            // checkBox_ChangeWatchdog
            // 
            this.checkBox_ChangeWatchdog.AutoSize = true;
            this.checkBox_ChangeWatchdog.Location = new System.Drawing.Point(40, 200);
            this.checkBox_ChangeWatchdog.Name = "checkBox_ChangeWatchdog";
            this.checkBox_ChangeWatchdog.Size = new System.Drawing.Size(132, 16);
            this.checkBox_ChangeWatchdog.TabIndex = 0;
            this.checkBox_ChangeWatchdog.Text = "Overwrite Watchdog";
            this.checkBox_ChangeWatchdog.UseVisualStyleBackColor = true;
            this.checkBox_ChangeWatchdog.CheckedChanged += new System.EventHandler(this.checkBox_ChangeWatchdog_CheckedChanged);
            // 
            // checkBox_ChangeProcessData
            // 
            this.checkBox_ChangeProcessData.AutoSize = true;
            this.checkBox_ChangeProcessData.Location = new System.Drawing.Point(39, 156);
            this.checkBox_ChangeProcessData.Name = "checkBox_ChangeProcessData";
            this.checkBox_ChangeProcessData.Size = new System.Drawing.Size(126, 16);
            this.checkBox_ChangeProcessData.TabIndex = 0;
            this.checkBox_ChangeProcessData.Text = "Process Data Mode";
            this.checkBox_ChangeProcessData.UseVisualStyleBackColor = true;
            this.checkBox_ChangeProcessData.CheckedChanged += new System.EventHandler(this.checkBox_ChangeProcessData_CheckedChanged);
            // 
            // checkBox_ChangeMailbox
            // 
            this.checkBox_ChangeMailbox.AutoSize = true;
            this.checkBox_ChangeMailbox.Location = new System.Drawing.Point(496, 247);
            this.checkBox_ChangeMailbox.Name = "checkBox_ChangeMailbox";
            this.checkBox_ChangeMailbox.Size = new System.Drawing.Size(96, 16);
            this.checkBox_ChangeMailbox.TabIndex = 0;
            this.checkBox_ChangeMailbox.Text = "Mailbox Mode";
            this.checkBox_ChangeMailbox.UseVisualStyleBackColor = true;
            this.checkBox_ChangeMailbox.CheckedChanged += new System.EventHandler(this.checkBox_ChangeMailbox_CheckedChanged);
            // 
            // checkBox_ChangeMailBoxSize
            // 
            this.checkBox_ChangeMailBoxSize.AutoSize = true;
            this.checkBox_ChangeMailBoxSize.Location = new System.Drawing.Point(496, 178);
            this.checkBox_ChangeMailBoxSize.Name = "checkBox_ChangeMailBoxSize";
            this.checkBox_ChangeMailBoxSize.Size = new System.Drawing.Size(156, 16);
            this.checkBox_ChangeMailBoxSize.TabIndex = 0;
            this.checkBox_ChangeMailBoxSize.Text = "Overwrite Mailbox Size";
            this.checkBox_ChangeMailBoxSize.UseVisualStyleBackColor = true;
            this.checkBox_ChangeMailBoxSize.CheckedChanged += new System.EventHandler(this.checkBox_ChangeMailBoxSize_CheckedChanged);
            // 
            // checkBox_ChangeTimeouts
            // 
            this.checkBox_ChangeTimeouts.AutoSize = true;
            this.checkBox_ChangeTimeouts.Location = new System.Drawing.Point(496, 20);
            this.checkBox_ChangeTimeouts.Name = "checkBox_ChangeTimeouts";
            this.checkBox_ChangeTimeouts.Size = new System.Drawing.Size(72, 16);
            this.checkBox_ChangeTimeouts.TabIndex = 0;
            this.checkBox_ChangeTimeouts.Text = "Timeouts";
            this.checkBox_ChangeTimeouts.UseVisualStyleBackColor = true;
            this.checkBox_ChangeTimeouts.CheckedChanged += new System.EventHandler(this.checkBox_ChangeTimeouts_CheckedChanged);
            // 
            // checkBox_StartupChecking
            // 
            this.checkBox_StartupChecking.AutoSize = true;
            this.checkBox_StartupChecking.Location = new System.Drawing.Point(37, 20);
            this.checkBox_StartupChecking.Name = "checkBox_StartupChecking";
            this.checkBox_StartupChecking.Size = new System.Drawing.Size(120, 16);
            this.checkBox_StartupChecking.TabIndex = 0;
            this.checkBox_StartupChecking.Text = "Startup Checking";
            this.checkBox_StartupChecking.UseVisualStyleBackColor = true;
            this.checkBox_StartupChecking.CheckedChanged += new System.EventHandler(this.checkBox_StartupChecking_CheckedChanged);
            // 
            // button_applyall
            // 
            this.button_applyall.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.button_applyall.Location = new System.Drawing.Point(558, 540);
            this.button_applyall.Name = "button_applyall";
            this.button_applyall.Size = new System.Drawing.Size(277, 23);
            this.button_applyall.TabIndex = 2;
            this.button_applyall.Text = "Apply changes to all slaves...";
            this.button_applyall.UseVisualStyleBackColor = true;
            this.button_applyall.Click += new System.EventHandler(this.button_applyall_Click);
            // 
            // MasterAdvancedOptionsTabControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.Controls.Add(this.button_applyall);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "MasterAdvancedOptionsTabControl";
            this.Size = new System.Drawing.Size(875, 581);
            this.Load += new System.EventHandler(this.MasterAdvancedOptionsTabControl_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_MasterProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_InitCmdsRetries)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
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
        }

        private System.Windows.Forms.GroupBox groupBox1;
        /// <summary>
        /// Filled by RefreshTable through _Table; Column1 and Column2 bind to its Description and
        /// Value columns by name.
        /// </summary>
        private System.Windows.Forms.DataGridView dataGridView_MasterProperties;
        private System.Windows.Forms.NumericUpDown numericUpDown_InitCmdsRetries;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox groupBox2;
        /// <summary>
        /// This box and the Change tick boxes are never stored in the settings. They only enable
        /// their panel and choose which groups the apply button copies.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBox_StartupChecking;
        private System.Windows.Forms.ComboBox comboBox_VersionCheckTypes;
        private System.Windows.Forms.CheckBox checkBox_CheckRevNo;
        private System.Windows.Forms.CheckBox checkBox_CheckProductCode;
        private System.Windows.Forms.CheckBox checkBox_CheckVendorId;
        private System.Windows.Forms.CheckBox checkBox_CheckSerialNo;
        private System.Windows.Forms.CheckBox checkBox_ChangeProcessData;
        private System.Windows.Forms.CheckBox checkBox_UseLrdLwr;
        private System.Windows.Forms.CheckBox checkBox_ChangeWatchdog;
        private System.Windows.Forms.CheckBox checkBox_UseSmWatchdog;
        private System.Windows.Forms.CheckBox checkBox_UsePdiWatchdog;
        private System.Windows.Forms.CheckBox checkBox_UseMultiplier;
        private System.Windows.Forms.NumericUpDown numericUpDown_SmWatchdog;
        private System.Windows.Forms.NumericUpDown numericUpDown_PdiWatchdog;
        private System.Windows.Forms.NumericUpDown numericUpDown_Multiplier;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown numericUpDown_SDOAccess;
        private System.Windows.Forms.CheckBox checkBox_ChangeTimeouts;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.NumericUpDown numericUpDown_P2SorS2O;
        private System.Windows.Forms.NumericUpDown numericUpDown_I2P;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.NumericUpDown numericUpDown_O2S;
        private System.Windows.Forms.NumericUpDown numericUpDown_Back2PorI;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.NumericUpDown numericUpDown_InputMailBoxSize;
        private System.Windows.Forms.NumericUpDown numericUpDown_OutputMailBoxSize;
        private System.Windows.Forms.CheckBox checkBox_UseInputMailBoxSize;
        private System.Windows.Forms.CheckBox checkBox_UseOutputMailBoxSize;
        private System.Windows.Forms.CheckBox checkBox_ChangeMailBoxSize;
        /// <summary>
        /// Unticking a group's tick box only disables its panel. Values already written to the
        /// settings stay as they are.
        /// </summary>
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.RadioButton radioButton_StateChange;
        private System.Windows.Forms.RadioButton radioButton_Cyclic;
        private System.Windows.Forms.NumericUpDown numericUpDown_Cyclic;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.CheckBox checkBox_ChangeMailbox;
        private System.Windows.Forms.Button button_applyall;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column1;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column2;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel6;

        #endregion

        #region Nested Item

        /// <summary>
        /// Combo item for the revision comparison: Type holds the stored check type and ToString
        /// gives the shown symbol. The symbols for EqualOrNewer and Newer are "==" and "&gt;=".
        /// </summary>
        private class ComboBoxCheckRevNoItem
        {
            /// <summary>
            /// Read by SetDevice to match the stored comparison, and by the revision handlers to
            /// store the chosen one.
            /// </summary>
            public EcCore.EcSlaveCfgSettings.CheckType Type
            {
                get { return _Type; }
            }
            /// <summary>
            /// Stays Undefined only if the constructor is never given a value; the constructor
            /// overwrites it.
            /// </summary>
            private EcCore.EcSlaveCfgSettings.CheckType _Type = EcCore.EcSlaveCfgSettings.CheckType.Undefined;

            public ComboBoxCheckRevNoItem(EcCore.EcSlaveCfgSettings.CheckType type)
            {
                _Type = type;
            }

            /// <summary>
            /// The combo has no DisplayMember, so it shows each item through this method.
            /// </summary>
            public override string ToString()
            {
                switch (_Type)
                {
                    // Undefined shows as an empty string; the constructor never adds it to the
                    // combo.
                    case EcSlaveCfgSettings.CheckType.Undefined: return "";
                    case EcSlaveCfgSettings.CheckType.EqualOrNewer: return "==";
                    case EcSlaveCfgSettings.CheckType.Newer: return ">=";
                    case EcSlaveCfgSettings.CheckType.Older: return "<=";
                    // Values outside the listed cases also show as empty text.
                    default: return "";
                }
            }
        }

        #endregion


        /// <summary>
        /// InitTable runs before anything that could call RefreshTable, which needs _Table to
        /// exist.
        /// </summary>
        public MasterAdvancedOptionsTabControl()
        {
            InitializeComponent();

            InitTable();
            // The item order fixes which comparison index 0 picks: it is the fallback in
            // SetDevice.
            comboBox_VersionCheckTypes.Items.Add(new ComboBoxCheckRevNoItem( EcSlaveCfgSettings.CheckType.EqualOrNewer));
            comboBox_VersionCheckTypes.Items.Add(new ComboBoxCheckRevNoItem( EcSlaveCfgSettings.CheckType.Newer));
            comboBox_VersionCheckTypes.Items.Add(new ComboBoxCheckRevNoItem( EcSlaveCfgSettings.CheckType.Older));
            // This selection fires SelectedIndexChanged with _IsInit false. The handler still
            // returns at its revision tick box test, since that box starts unticked, so _Settings,
            // still null here, is not touched.
            comboBox_VersionCheckTypes.SelectedIndex = 0;
        }

        /// <summary>
        /// Does nothing; all loading happens in SetDevice.
        /// </summary>
        private void MasterAdvancedOptionsTabControl_Load(object sender, EventArgs e)
        {

        }


        #region Update UI

        /// <summary>
        /// While true, every value handler returns at once. Only the panel-enabling handlers ignore
        /// it, since they change no settings.
        /// </summary>
        private bool _IsInit = false;
        /// <summary>
        /// Root device whose SettingsData UpdateSlaveSettings writes; SetDevice(null) leaves the
        /// earlier device in place.
        /// </summary>
        private EcCore.EcSlave _Slave = null;
        /// <summary>
        /// Same object as _Slave.SettingsData. The handlers change its Settings in place before
        /// writing, and the apply button uses it as the source for every copy.
        /// </summary>
        private EcCore.EcSlaveCfgSettings _Settings = null;

        /// <summary>
        /// Loads the master and root-device values into the controls. _IsInit stays true while the
        /// controls are filled, so the change handlers return early and do not write the values
        /// straight back. _Slave and _Settings are read from dev inside the null check below.
        /// </summary>
        internal override void SetDevice(EcCore.EcDevice dev)
        {
            // The base call comes first because RefreshTable, called below, reads the base Device
            // property.
            base.SetDevice(dev);

            _IsInit = true;
            // Every group panel starts disabled; only the matching tick box under the slave
            // settings enables it.
            panel1.Enabled = false;//MailBox
            panel2.Enabled = false;//StartupChecking
            panel3.Enabled = false;//ProcessData
            panel4.Enabled = false;//Watchdog
            panel5.Enabled = false;//Timeouts
            panel6.Enabled = false;//MaildBox Size
            // With no device, the controls keep the last values shown and all six panels stay
            // disabled.
            if (dev != null)
            {
                _Slave = dev.RootSlave;
                _Settings = _Slave.SettingsData;

                //master
                numericUpDown_InitCmdsRetries.Value = dev.SettingsData.Settings.InitCmdsRetries;
                RefreshTable();
                //slaves
                checkBox_CheckVendorId.Checked = _Settings.Settings.CheckVendorId;
                checkBox_CheckProductCode.Checked = _Settings.Settings.CheckProductCode;
                // Any stored comparison other than Undefined shows as ticked; the comparison
                // itself is shown by the combo below.
                checkBox_CheckRevNo.Checked = (_Settings.Settings.CheckRevisionNo != EcSlaveCfgSettings.CheckType.Undefined);
                // Selects the combo entry matching the stored comparison. Undefined has no entry,
                // so the lookup falls through and the first entry is selected, while the revision
                // check box is left unticked.
                foreach (ComboBoxCheckRevNoItem it in comboBox_VersionCheckTypes.Items)
                {
                    if (it.Type == _Settings.Settings.CheckRevisionNo)
                    {
                        // Setting SelectedItem fires the combo handler, which returns because
                        // _IsInit is still true.
                        comboBox_VersionCheckTypes.SelectedItem = it;
                        break;
                    }
                }
                // SelectedItem is only null here if nothing matched and no index was set; index 0
                // keeps the combo from ever being empty before the revision check reads it.
                if (comboBox_VersionCheckTypes.SelectedItem == null)
                {
                    comboBox_VersionCheckTypes.SelectedIndex = 0;
                }
                checkBox_CheckSerialNo.Checked = _Settings.Settings.CheckSerialNo;

                checkBox_UseLrdLwr.Checked = _Settings.Settings.UseLrdLwr;
                // A null multiplier or watchdog means "not set": the box is unticked and the field
                // is set to 0 rather than left at a stale value.
                if ( null == _Settings.Settings.WatchdogMultiplier)
                {
                    checkBox_UseMultiplier.Checked = false;
                    // The spinner shows 0 for an unset multiplier, and the handler that would
                    // store that 0 is blocked by _IsInit.
                    numericUpDown_Multiplier.Value = 0;
                }
                else
                {
                    checkBox_UseMultiplier.Checked = true;
                    numericUpDown_Multiplier.Value = _Settings.Settings.WatchdogMultiplier.Value;
                }
                if (null == _Settings.Settings.PdiWatchdog)
                {
                    checkBox_UsePdiWatchdog.Checked = false;
                    numericUpDown_PdiWatchdog.Value = 0;
                }
                else
                {
                    checkBox_UsePdiWatchdog.Checked = true;
                    numericUpDown_PdiWatchdog.Value = _Settings.Settings.PdiWatchdog.Value;
                }
                if (null == _Settings.Settings.SmWatchdog)
                {
                    checkBox_UseSmWatchdog.Checked = false;
                    numericUpDown_SmWatchdog.Value = 0;
                }
                else
                {
                    checkBox_UseSmWatchdog.Checked = true;
                    numericUpDown_SmWatchdog.Value = _Settings.Settings.SmWatchdog.Value;
                }
                // The five timeouts have no "unset" state, so each loads straight into its
                // spinner.
                numericUpDown_SDOAccess.Value = _Settings.Settings.MailboxAccessTimout;
                numericUpDown_I2P.Value = _Settings.Settings.PreopTimeout;
                numericUpDown_P2SorS2O.Value = _Settings.Settings.SafeopOpTimeout;
                numericUpDown_Back2PorI.Value = _Settings.Settings.BackToInitTimeout;
                numericUpDown_O2S.Value = _Settings.Settings.BackToSafeopTimeout;
                // A null size means "not overridden": the box is unticked and the field shows 0.
                checkBox_UseOutputMailBoxSize.Checked = _Settings.Settings.MailBoxOutputSize != null;
                numericUpDown_OutputMailBoxSize.Value = _Settings.Settings.MailBoxOutputSize == null ? 0 : _Settings.Settings.MailBoxOutputSize.Value;
                checkBox_UseInputMailBoxSize.Checked = _Settings.Settings.MailBoxInputSize != null;
                numericUpDown_InputMailBoxSize.Value = _Settings.Settings.MailBoxInputSize == null ? 0 : _Settings.Settings.MailBoxInputSize.Value;
                // Cyclic is set first and StateChange second so the pair ends in the stored mode.
                // Both handlers return early while _IsInit is set, so neither writes during the
                // load.
                radioButton_Cyclic.Checked = _Settings.Settings.MailboxPollingMode;
                // The polling period loads whatever the mode is; it only matters to devices in
                // cyclic mode.
                numericUpDown_Cyclic.Value = _Settings.Settings.MailboxPollingPeriod;
                radioButton_StateChange.Checked = !_Settings.Settings.MailboxPollingMode;
            }
            // From here, every control change writes to _Settings straight away.
            _IsInit = false;
        }

        #endregion

        #region Refresh Table, Apply All

        /// <summary>
        /// Created once in the constructor and kept bound to the grid; RefreshTable resizes and
        /// refills it instead of replacing it.
        /// </summary>
        private System.Data.DataTable _Table = null;

        /// <summary>
        /// The grid shows only the Description and Value columns. Obj holds the property object for
        /// each row and is never shown.
        /// </summary>
        private void InitTable()
        {
            _Table = new DataTable();
            _Table.Columns.Add("Description", typeof(string));
            _Table.Columns.Add("Value", typeof(string));
            // Holds the property object behind each row, so a row can be traced back to its source
            // property.
            _Table.Columns.Add("Obj", typeof(EcCore.EcEmiProperty));

            // Must be false before DataSource is set. Otherwise the grid would add its own
            // columns, including one for Obj, next to the two designer columns.
            dataGridView_MasterProperties.AutoGenerateColumns = false;
            dataGridView_MasterProperties.DataSource = _Table;
        }

        private void RefreshTable()
        {
            // Without a device the table keeps its previous rows.
            if (null == Device) return;
            List<EcCore.EcEmiProperty> props = new List<EcEmiProperty>();
            // Only properties marked Visible are listed; the order follows the enumeration order
            // of the property collection.
            foreach (KeyValuePair<String, EcCore.EcEmiProperty> pair in Device.Emi.ParamsGrp.Properties)
            {
                if (pair.Value.Visible)
                {
                    props.Add(pair.Value);
                }
            }

            // Adds or removes rows at the end so the table holds exactly as many rows as there are
            // visible properties, then refills them in place. This keeps the grid bound to the
            // same DataTable instead of rebuilding it.
            int n = _Table.Rows.Count - props.Count;
            // Example: 5 rows and 3 visible properties give n = 2, so the last two rows are
            // removed. 2 rows and 4 properties give n = -2, so two blank rows are added.
            int i;
            if (n > 0)
            {
                for (i = 0; i < n; i++)
                {
                    // Removes from the end so the rows kept are the ones at the lowest indexes,
                    // which the fill loop overwrites next.
                    _Table.Rows.RemoveAt(_Table.Rows.Count - 1);
                }
            }
            else if (n < 0)
            {
                n = -n;
                for (i = 0; i < n; i++)
                {
                    _Table.Rows.Add(_Table.NewRow());
                }
            }

            // After resizing, the row count equals props.Count, so every index here exists.
            for (i = 0; i < props.Count; i++)
            {
                DataRow row = _Table.Rows[i];
                EcCore.EcEmiProperty prop = props[i];
                row["Description"] = prop.Description;
                row["Value"] = prop.Value;
                row["Obj"] = prop;
            }
        }
        #endregion

        /// <summary>
        /// Copies each ticked group of the root device's settings to every device in the device
        /// list. Timeouts have a tick box but are never copied here, so that box only enables the
        /// timeout panel.
        /// </summary>
        private void button_applyall_Click(object sender, EventArgs e)
        {
            // Without a device there is no device list to update.
            if (null == Device) return;
            EcSlaveCfgSettings settings;
            foreach (EcSlave slave in Device.Slaves)
            {
                // A reference to the device's own settings object; the assignments below change it
                // in place before the write.
                settings = slave.SettingsData;

                if (checkBox_StartupChecking.Checked)
                {
                    // The revision comparison is copied as stored, so an Undefined root setting
                    // turns that check off on every device.
                    settings.Settings.CheckVendorId = _Settings.Settings.CheckVendorId;
                    settings.Settings.CheckProductCode = _Settings.Settings.CheckProductCode;
                    settings.Settings.CheckRevisionNo = _Settings.Settings.CheckRevisionNo;
                    settings.Settings.CheckSerialNo = _Settings.Settings.CheckSerialNo;
                }
                if (checkBox_ChangeProcessData.Checked)
                {
                    // Devices without LRD/LWR support keep their own data access mode; the copy is
                    // skipped for them, not treated as an error.
                    if (slave.IsSupportedByEniSlave(EcEniSlave.EFeature.HasLrdLwr))
                    {
                        settings.Settings.UseLrdLwr = _Settings.Settings.UseLrdLwr;
                    }
                }
                if (checkBox_ChangeWatchdog.Checked)
                {
                    // The nullable values are copied as they are, so an unset root watchdog or
                    // multiplier also clears that value on each target device.
                    settings.Settings.WatchdogMultiplier = _Settings.Settings.WatchdogMultiplier;
                    settings.Settings.PdiWatchdog = _Settings.Settings.PdiWatchdog;
                    settings.Settings.SmWatchdog = _Settings.Settings.SmWatchdog;
                }
                if (checkBox_ChangeMailbox.Checked)
                {
                    // The mailbox copy is skipped on devices without mailbox support, so their
                    // period and mode stay as they were.
                    if (slave.IsSupportedByEniSlave(EcEniSlave.EFeature.IsMailboxSupported))
                    {
                        settings.Settings.MailboxPollingPeriod = _Settings.Settings.MailboxPollingPeriod;
                        // Devices that lack the polling feature are always forced to cyclic mode
                        // (true), whatever the root device uses; only devices that support polling
                        // take the root's mode.
                        settings.Settings.MailboxPollingMode = slave.IsSupportedByEniSlave(EcEniSlave.EFeature.SupportsMailboxPolling) ? _Settings.Settings.MailboxPollingMode : true;
                    }
                }
                if (checkBox_ChangeMailBoxSize.Checked)
                {
                    if (slave.IsSupportedByEniSlave(EcEniSlave.EFeature.IsMailboxSupported))
                    {
                        // Null sizes are copied too, which removes any size override on a device
                        // that has mailbox support.
                        settings.Settings.MailBoxInputSize = _Settings.Settings.MailBoxInputSize;
                        settings.Settings.MailBoxOutputSize = _Settings.Settings.MailBoxOutputSize;
                    }
                }
                // Every device is written, even when no group is ticked; the second argument
                // differs from the single-device writes, which pass false.
                slave.SettingsData.Write(settings.Settings, true);
            }
        }

        /// <summary>
        /// Writes to the master's settings on Device, not to the root device's settings used by
        /// every other handler.
        /// </summary>
        private void numericUpDown_InitCmdsRetries_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;

            if (null == Device) return;
            // The spinner's Maximum of 1000000 fits in UInt32, and its default Minimum of 0 keeps
            // the value from going negative.
            UInt32 ui32 = Decimal.ToUInt32(numericUpDown_InitCmdsRetries.Value);
            // Skips the write when the value has not changed.
            if (Device.SettingsData.Settings.InitCmdsRetries == ui32) return;

            Device.SettingsData.Settings.InitCmdsRetries = ui32;
            Device.SettingsData.Write(Device.SettingsData.Settings, false);
        }

        /// <summary>
        /// These panel handlers have no _IsInit check; enabling a panel writes nothing, so they
        /// also run during SetDevice.
        /// </summary>
        private void checkBox_StartupChecking_CheckedChanged(object sender, EventArgs e)
        {
            panel2.Enabled = checkBox_StartupChecking.Checked;
        }

        private void checkBox_ChangeTimeouts_CheckedChanged(object sender, EventArgs e)
        {
            panel5.Enabled = checkBox_ChangeTimeouts.Checked;
        }

        private void checkBox_ChangeProcessData_CheckedChanged(object sender, EventArgs e)
        {
            panel3.Enabled = checkBox_ChangeProcessData.Checked;
        }

        private void checkBox_ChangeWatchdog_CheckedChanged(object sender, EventArgs e)
        {
            panel4.Enabled = checkBox_ChangeWatchdog.Checked;
        }

        private void checkBox_ChangeMailBoxSize_CheckedChanged(object sender, EventArgs e)
        {
            panel6.Enabled = checkBox_ChangeMailBoxSize.Checked;
        }

        private void checkBox_ChangeMailbox_CheckedChanged(object sender, EventArgs e)
        {
            panel1.Enabled = checkBox_ChangeMailbox.Checked;
        }

        /// <summary>
        /// Each tick box and spinner handler below follows the same pattern: skip during load, copy
        /// the control into _Settings.Settings, then write through UpdateSlaveSettings.
        /// </summary>
        private void checkBox_CheckVendorId_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.CheckVendorId = checkBox_CheckVendorId.Checked;
            UpdateSlaveSettings();
        }

        private void checkBox_CheckProductCode_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.CheckProductCode = checkBox_CheckProductCode.Checked;
            UpdateSlaveSettings();
        }

        private void checkBox_CheckRevNo_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (checkBox_CheckRevNo.Checked)
            {
                // Takes the comparison from the combo, which the constructor and SetDevice leave
                // with an item selected. Changing the combo while this box is ticked also
                // updates the setting.
                _Settings.Settings.CheckRevisionNo = (comboBox_VersionCheckTypes.SelectedItem as ComboBoxCheckRevNoItem).Type;
            }
            else
            {
                // Undefined is the value SetDevice reads back as an unticked revision box.
                _Settings.Settings.CheckRevisionNo = EcSlaveCfgSettings.CheckType.Undefined;
            }
            UpdateSlaveSettings();

        }

        /// <summary>
        /// While the revision box is unticked, a new selection is kept only in the combo. Ticking
        /// the box later stores it through the revision handler.
        /// </summary>
        private void comboBox_VersionCheckTypes_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (!checkBox_CheckRevNo.Checked) return;
            ComboBoxCheckRevNoItem item = comboBox_VersionCheckTypes.SelectedItem as ComboBoxCheckRevNoItem;
            // SelectedItem can be null when nothing is selected; this check stops a null item from
            // being stored.
            if (item == null) return;
            _Settings.Settings.CheckRevisionNo = item.Type;
            UpdateSlaveSettings();
        }

        private void checkBox_CheckSerialNo_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.CheckSerialNo = checkBox_CheckSerialNo.Checked;
            UpdateSlaveSettings();
        }

        private void checkBox_UseLrdLwr_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.UseLrdLwr = checkBox_UseLrdLwr.Checked;
            UpdateSlaveSettings();
        }

        private void checkBox_UseMultiplier_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (checkBox_UseMultiplier.Checked)
            {
                // Ticking the box always resets the field to the default multiplier of 2498. That
                // assignment can fire the value handler, which writes once before this branch
                // writes again.
                numericUpDown_Multiplier.Value = MasterAdvancedOptionsTabControl.DefaultMultiplier;
                _Settings.Settings.WatchdogMultiplier = Decimal.ToUInt32(numericUpDown_Multiplier.Value);
            }
            else
            {
                // Resetting the spinner to 0 fires its handler, which stores 0 and writes. The
                // next line then stores null, and the call below writes again, so the last write
                // holds no multiplier.
                numericUpDown_Multiplier.Value = 0;
                _Settings.Settings.WatchdogMultiplier = null;
            }
            UpdateSlaveSettings();
        }

        private void checkBox_UsePdiWatchdog_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (checkBox_UsePdiWatchdog.Checked)
            {
                // Ticking the box always starts the watchdog at 1000 ticks, replacing any earlier
                // value.
                numericUpDown_PdiWatchdog.Value = 1000;
                _Settings.Settings.PdiWatchdog = Decimal.ToUInt32(numericUpDown_PdiWatchdog.Value);
            }
            else
            {
                // Same order as the multiplier: the spinner's own write of 0 comes first and is
                // then replaced by null.
                numericUpDown_PdiWatchdog.Value = 0;
                _Settings.Settings.PdiWatchdog = null;
            }
            UpdateSlaveSettings();
        }

        private void checkBox_UseSmWatchdog_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (checkBox_UseSmWatchdog.Checked)
            {
                // Ticking the box always starts the watchdog at 1000 ticks, replacing any earlier
                // value.
                numericUpDown_SmWatchdog.Value = 1000;
                _Settings.Settings.SmWatchdog = Decimal.ToUInt32(numericUpDown_SmWatchdog.Value);
            }
            else
            {
                // As with the PDI watchdog, the 0 stored by the spinner's handler is overwritten
                // with null before the final write.
                numericUpDown_SmWatchdog.Value = 0;
                _Settings.Settings.SmWatchdog = null;
            }
            UpdateSlaveSettings();
        }

        private void numericUpDown_Multiplier_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // The spinner's Minimum is 0 and the value is a whole number, so the conversion keeps
            // the number shown. Any change here stores a value, whatever the tick box shows.
            _Settings.Settings.WatchdogMultiplier = Decimal.ToUInt32(numericUpDown_Multiplier.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_PdiWatchdog_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.PdiWatchdog = Decimal.ToUInt32(numericUpDown_PdiWatchdog.Value);
            UpdateSlaveSettings();

        }

        private void numericUpDown_SmWatchdog_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.SmWatchdog = Decimal.ToUInt32(numericUpDown_SmWatchdog.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_SDOAccess_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // The five timeout handlers store the spinner value as is; the labels beside these
            // spinners give milliseconds as the unit.
            _Settings.Settings.MailboxAccessTimout = Decimal.ToUInt32(numericUpDown_SDOAccess.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_I2P_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.PreopTimeout = Decimal.ToUInt32(numericUpDown_I2P.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_P2SorS2O_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.SafeopOpTimeout = Decimal.ToUInt32(numericUpDown_P2SorS2O.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_Back2PorI_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.BackToInitTimeout = Decimal.ToUInt32(numericUpDown_Back2PorI.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_O2S_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.BackToSafeopTimeout = Decimal.ToUInt32(numericUpDown_O2S.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_OutputMailBoxSize_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Stores the size shown, in bytes as labelled. After this the override counts as set,
            // even if it is 0.
            _Settings.Settings.MailBoxOutputSize = Decimal.ToUInt32(numericUpDown_OutputMailBoxSize.Value);
            UpdateSlaveSettings();
        }

        private void numericUpDown_InputMailBoxSize_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            _Settings.Settings.MailBoxInputSize = Decimal.ToUInt32(numericUpDown_InputMailBoxSize.Value);
            UpdateSlaveSettings();
        }

        private void checkBox_UseOutputMailBoxSize_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (checkBox_UseOutputMailBoxSize.Checked)
            {
                // Ticking the box stores 0 rather than null, so the size counts as set from then
                // on.
                _Settings.Settings.MailBoxOutputSize = 0;
                numericUpDown_OutputMailBoxSize.Value = 0;
            }
            else
            {
                // The spinner is reset first, so the 0 its ValueChanged stores is replaced by none.
                numericUpDown_OutputMailBoxSize.Value = 0;
                _Settings.Settings.MailBoxOutputSize = null;
            }
            UpdateSlaveSettings();
        }

        private void checkBox_UseInputMailBoxSize_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            if (checkBox_UseInputMailBoxSize.Checked)
            {
                // Same order as the output size: store 0 first, then reset the spinner to match.
                _Settings.Settings.MailBoxInputSize = 0;
                numericUpDown_InputMailBoxSize.Value = 0;
            }
            else
            {
                // Spinner first, then null, so the input size ends unset, just like the output
                // size.
                numericUpDown_InputMailBoxSize.Value = 0;
                _Settings.Settings.MailBoxInputSize = null;
            }
            UpdateSlaveSettings();
        }


        private void radioButton_Cyclic_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Both radio buttons handle every switch, and the pair sets the same value, so one
            // click writes the settings twice.
            if (radioButton_Cyclic.Checked)
            {
                // True stands for cyclic polling and false for state-change mode. SetDevice and
                // the apply button read the value the same way.
                _Settings.Settings.MailboxPollingMode = true;
            }
            else
            {
                _Settings.Settings.MailboxPollingMode = false;
            }
            UpdateSlaveSettings();
        }

        private void radioButton_StateChange_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // The mirror of the cyclic handler: either button's handler maps its own state onto
            // the same setting.
            if (radioButton_StateChange.Checked)
            {
                _Settings.Settings.MailboxPollingMode = false;
            }
            else
            {
                _Settings.Settings.MailboxPollingMode = true;
            }
            UpdateSlaveSettings();
        }

        private void numericUpDown_Cyclic_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            // Stored even in state-change mode, so the period is kept for a later switch back to
            // cyclic.
            _Settings.Settings.MailboxPollingPeriod = Decimal.ToUInt32(numericUpDown_Cyclic.Value);
            UpdateSlaveSettings();
        }

        private string PdiWatchdogMs
        {
            get
            {
                // Holds the stored multiplier, or 2498 when none is stored.
                UInt32 ui32Multiplier;
                if (_Settings.Settings.PdiWatchdog == null)
                {
                    return null;
                }
                ui32Multiplier = _Settings.Settings.WatchdogMultiplier == null ? MasterAdvancedOptionsTabControl.DefaultMultiplier : _Settings.Settings.WatchdogMultiplier.Value;
                // Ticks times (multiplier + 2) over 25000 gives milliseconds; with the default
                // multiplier 2498 that is ticks * 2500 / 25000, so 1000 ticks shows as "100.000
                // ms". A null multiplier falls back to the default, so the text still shows a time
                // when only the watchdog value is set. Returns null when the PDI watchdog itself
                // is unset.
                double dPdiMs = _Settings.Settings.PdiWatchdog.Value * (ui32Multiplier + 2) / MasterAdvancedOptionsTabControl.DblMhzMSecDivider;
                // The number is formatted with the current culture, so the decimal sign follows
                // the user's settings.
                return string.Format("{0} ms", dPdiMs.ToString("0.000"));
            }
        }

        private string SmWatchdogMs
        {
            get
            {
                UInt32 ui32Multiplier;
                if (_Settings.Settings.SmWatchdog == null)
                {
                    return null;
                }
                // The SM and PDI texts share one multiplier, so changing it rescales both. For
                // example, multiplier 98 and 500 ticks give 500 * 100 / 25000 = "2.000 ms".
                ui32Multiplier = _Settings.Settings.WatchdogMultiplier == null ? MasterAdvancedOptionsTabControl.DefaultMultiplier : _Settings.Settings.WatchdogMultiplier.Value;
                // Same formula as the PDI text: ticks * (multiplier + 2) / 25000, so 1000 ticks
                // with multiplier 2498 gives "100.000 ms". Returns null when the SM watchdog is
                // unset.
                double dSmMs = _Settings.Settings.SmWatchdog.Value * (ui32Multiplier + 2) / MasterAdvancedOptionsTabControl.DblMhzMSecDivider;
                return string.Format("{0} ms", dSmMs.ToString("0.000"));
            }
        }

        /// <summary>
        /// Writes the root device's settings after each single edit. It does nothing until a device
        /// is set.
        /// </summary>
        private void UpdateSlaveSettings()
        {
            // The test is on the base Device, but the write goes through _Slave, which only
            // SetDevice assigns.
            if (null == Device) return;
            // Writes only the root device. Pushing the same values to every other device takes the
            // apply button.
            _Slave.SettingsData.Write(_Settings.Settings, false);
        }
    }
}
