/*
 * Provides a tab page for building a list of continuous-interpolation segments and buffer actions,
 * editing the motion profile of a coordinate system, and sending the list to the motion controller
 * while showing its buffer status. The constructor loads the saved list into _Config. OnTabLoad
 * fills the coordinate combo box and the profile controls, binds the grid to a DataTable that
 * mirrors the list, and starts a background polling thread. Add, modify and delete change
 * _Config.Items and then rebuild the table with RefreshTable. Run writes the profile from the
 * controls to the controller, then a pool thread converts each item and passes it to LinerAdd
 * between LinerBegin and LinerEnd. The polling thread writes buffer state, remaining count and
 * current mark into text boxes through Invoke, and OnTabClose stops it before saving the list.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;
using DY.Core;
using DY.Core.Forms;
using DY.Core.Configs;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// The class is not partial, so Motion, IsCurrentTab, the tab hooks and the Show/Close curve
    /// helpers called below are all inherited from MotionTestTabFormBase.
    /// </summary>
    public class MotionTestContinuousForm : MotionTestTabFormBase
    {

        public override string TabText
        {
            // The tab caption is looked up by key through AppGlobal, the same lookup every
            // user-visible string in this file goes through.
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_1", "连续插补"); }
        }

        /// <summary>
        /// Owns the context menu strip created in InitializeComponent; Dispose releases it through
        /// this container.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// The persisted list. It is loaded once in the constructor, edited from the UI thread,
        /// read by the Run worker thread and written back in OnTabClose.
        /// </summary>
        ContinuousConfig _Config = null;

        /// <summary>
        /// One shared profile instance. RefreshUI fills it from the controller, Run overwrites it
        /// from the controls, and the PWM and DA dialogs receive this same object.
        /// </summary>
        MotionControllerBase.LinerProfile _Profile = null;

        /// <summary>
        /// True only while InitUI fills the combo box, so comboBox_crd_SelectedIndexChanged does
        /// not call RefreshUI for each intermediate selection.
        /// </summary>
        bool _IsInit = false;

        /// <summary>
        /// Backing store for the grid. RefreshTable keeps its rows aligned one to one with
        /// _Config.Items by index.
        /// </summary>
        DataTable _Table = null;


        /// <summary>
        /// The polling thread created by RunAutoRefresh. The field is kept only as the thread's
        /// handle; the flags below control it.
        /// </summary>
        Thread _AutoRefreshThread = null;
        /// <summary>
        /// Set when polling is requested and cleared to ask the loop to exit. RunAutoRefresh also
        /// uses it to refuse a second thread.
        /// </summary>
        bool _IsAutoRefresh = false;
        /// <summary>
        /// Starts true so StopAutoRefresh returns at once when polling was never started. It is
        /// false only while a polling thread is between start and exit.
        /// </summary>
        bool _IsAutoRefreshEnd = true;
        /// <summary>
        /// Set while the tab is hidden. The loop keeps running but skips the controller reads.
        /// </summary>
        bool _IsAutoRefreshPause = false;
       
        /// <summary>
        /// The list is loaded here, before OnTabLoad, so RefreshTable has items to show.
        /// ContinuousConfig.Load falls back to a new object, so _Config is not null afterward.
        /// </summary>
        public MotionTestContinuousForm(MotionControllerBase motion):base(motion)
        {
            InitializeComponent();
            _Config = ContinuousConfig.Load();
            _Profile = new MotionControllerBase.LinerProfile();
            
        }

		/// <summary>
		/// Only designer components are released here. The polling thread is stopped in OnTabClose,
		/// and the loop also exits on its own once IsDisposed is true.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

        #region Window Generated Code

        private System.Windows.Forms.DataGridView dataGridView1;
        private Forms.Controls.MotionAxisStatePanel motionAxisStatePanel1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox textBox_currentmark;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox_remainnum;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox textBox_state;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.ComboBox comboBox_crd;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.NumericUpDown numericUpDown_startspeed;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.NumericUpDown numericUpDown_speed;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Panel panel7;
        private System.Windows.Forms.NumericUpDown numericUpDown_endspeed;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Panel panel8;
        private System.Windows.Forms.NumericUpDown numericUpDown_acc;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Panel panel9;
        private System.Windows.Forms.NumericUpDown numericUpDown_dec;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Panel panel10;
        private System.Windows.Forms.NumericUpDown numericUpDown_scurve;
        private System.Windows.Forms.Label label10;
        /// <summary>
        /// The grid's right-click menu. Its three items call DataAdd, DataMod and DataDel.
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_data_add;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_data_mod;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_data_del;
        private System.Windows.Forms.Button button_stop;
        private System.Windows.Forms.Button button_pause;
        private System.Windows.Forms.Button button_run;
        private System.Windows.Forms.Button button_emg_stop;
        private System.Windows.Forms.Button button_zero;
        /// <summary>
        /// Holds the four checkboxes that open or close the speed, position, path and trace
        /// windows.
        /// </summary>
        private System.Windows.Forms.GroupBox picShow2;
        private System.Windows.Forms.CheckBox checkBox_tracefile;
        private System.Windows.Forms.CheckBox checkBox_curve_path;
        private System.Windows.Forms.CheckBox checkBox_curve_position;
        private System.Windows.Forms.CheckBox checkBox_curve_speed;
        private System.Windows.Forms.Panel panel11;
        private System.Windows.Forms.CheckBox checkBox_arclimit;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Panel panel12;
        private System.Windows.Forms.CheckBox checkBox_blend;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Panel panel13;
        private System.Windows.Forms.CheckBox checkBox_ahead_enabled;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Panel panel14;
        /// <summary>
        /// No DecimalPlaces is set for this control, unlike the other numeric inputs, so it accepts
        /// whole numbers only.
        /// </summary>
        private System.Windows.Forms.NumericUpDown numericUpDown_ahead_num;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Panel panel15;
        private System.Windows.Forms.NumericUpDown numericUpDown_ahead_tor;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Panel panel16;
        private System.Windows.Forms.NumericUpDown numericUpDown_ahead_acc;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Panel panel17;
        private System.Windows.Forms.CheckBox checkBox_pwm_enable;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Button button_pwm_set;
        /// <summary>
        /// The DA panel. RefreshUI hides it when the controller does not report DaBind support.
        /// </summary>
        private System.Windows.Forms.Panel panel18;
        private System.Windows.Forms.Button button_da_set;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Panel panel19;
        /// <summary>
        /// Designer range is 0 to 200 with a start value of 100. Each change is sent to the
        /// controller at once by numericUpDown_ChangeSpeed_ValueChanged.
        /// </summary>
        private System.Windows.Forms.NumericUpDown numericUpDown_ChangeSpeed;
        private System.Windows.Forms.Label label19;
        /// <summary>
        /// The gear panel. RefreshUI hides it when the controller's gear feature is off.
        /// </summary>
        private System.Windows.Forms.Panel panel20;
        private System.Windows.Forms.Button button_gear_set;
        private System.Windows.Forms.Label label20;

		/// <summary>
		/// Sizes, positions and text come from the resource file through ApplyResources. The event
		/// wiring here is what connects every handler below. Value is set on
		/// numericUpDown_ChangeSpeed before its ValueChanged handler is attached, so the designer
		/// default of 100 sends nothing to the controller.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Evmenex.DMCMotion.Forms.MotionTestContinuousForm));
			this.dataGridView1 = new System.Windows.Forms.DataGridView();
			this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.toolStripMenuItem_data_add = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem_data_mod = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem_data_del = new System.Windows.Forms.ToolStripMenuItem();
			this.motionAxisStatePanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionAxisStatePanel();
			this.panel1 = new System.Windows.Forms.Panel();
			this.textBox_currentmark = new System.Windows.Forms.TextBox();
			this.label3 = new System.Windows.Forms.Label();
			this.textBox_remainnum = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.textBox_state = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.panel3 = new System.Windows.Forms.Panel();
			this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
			this.panel4 = new System.Windows.Forms.Panel();
			this.comboBox_crd = new System.Windows.Forms.ComboBox();
			this.label4 = new System.Windows.Forms.Label();
			this.panel5 = new System.Windows.Forms.Panel();
			this.numericUpDown_startspeed = new System.Windows.Forms.NumericUpDown();
			this.label5 = new System.Windows.Forms.Label();
			this.panel6 = new System.Windows.Forms.Panel();
			this.numericUpDown_speed = new System.Windows.Forms.NumericUpDown();
			this.label6 = new System.Windows.Forms.Label();
			this.panel7 = new System.Windows.Forms.Panel();
			this.numericUpDown_endspeed = new System.Windows.Forms.NumericUpDown();
			this.label7 = new System.Windows.Forms.Label();
			this.panel8 = new System.Windows.Forms.Panel();
			this.numericUpDown_acc = new System.Windows.Forms.NumericUpDown();
			this.label8 = new System.Windows.Forms.Label();
			this.panel9 = new System.Windows.Forms.Panel();
			this.numericUpDown_dec = new System.Windows.Forms.NumericUpDown();
			this.label9 = new System.Windows.Forms.Label();
			this.panel10 = new System.Windows.Forms.Panel();
			this.numericUpDown_scurve = new System.Windows.Forms.NumericUpDown();
			this.label10 = new System.Windows.Forms.Label();
			this.panel19 = new System.Windows.Forms.Panel();
			this.numericUpDown_ChangeSpeed = new System.Windows.Forms.NumericUpDown();
			this.label19 = new System.Windows.Forms.Label();
			this.panel11 = new System.Windows.Forms.Panel();
			this.checkBox_arclimit = new System.Windows.Forms.CheckBox();
			this.label11 = new System.Windows.Forms.Label();
			this.panel12 = new System.Windows.Forms.Panel();
			this.checkBox_blend = new System.Windows.Forms.CheckBox();
			this.label12 = new System.Windows.Forms.Label();
			this.panel13 = new System.Windows.Forms.Panel();
			this.checkBox_ahead_enabled = new System.Windows.Forms.CheckBox();
			this.label13 = new System.Windows.Forms.Label();
			this.panel14 = new System.Windows.Forms.Panel();
			this.numericUpDown_ahead_num = new System.Windows.Forms.NumericUpDown();
			this.label14 = new System.Windows.Forms.Label();
			this.panel15 = new System.Windows.Forms.Panel();
			this.numericUpDown_ahead_tor = new System.Windows.Forms.NumericUpDown();
			this.label15 = new System.Windows.Forms.Label();
			this.panel16 = new System.Windows.Forms.Panel();
			this.numericUpDown_ahead_acc = new System.Windows.Forms.NumericUpDown();
			this.label16 = new System.Windows.Forms.Label();
			this.panel17 = new System.Windows.Forms.Panel();
			this.button_pwm_set = new System.Windows.Forms.Button();
			this.checkBox_pwm_enable = new System.Windows.Forms.CheckBox();
			this.label17 = new System.Windows.Forms.Label();
			this.panel18 = new System.Windows.Forms.Panel();
			this.button_da_set = new System.Windows.Forms.Button();
			this.label18 = new System.Windows.Forms.Label();
			this.panel20 = new System.Windows.Forms.Panel();
			this.button_gear_set = new System.Windows.Forms.Button();
			this.label20 = new System.Windows.Forms.Label();
			this.panel2 = new System.Windows.Forms.Panel();
			this.button_emg_stop = new System.Windows.Forms.Button();
			this.button_zero = new System.Windows.Forms.Button();
			this.button_stop = new System.Windows.Forms.Button();
			this.button_pause = new System.Windows.Forms.Button();
			this.button_run = new System.Windows.Forms.Button();
			this.picShow2 = new System.Windows.Forms.GroupBox();
			this.checkBox_tracefile = new System.Windows.Forms.CheckBox();
			this.checkBox_curve_path = new System.Windows.Forms.CheckBox();
			this.checkBox_curve_position = new System.Windows.Forms.CheckBox();
			this.checkBox_curve_speed = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
			this.contextMenuStrip1.SuspendLayout();
			this.panel1.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.flowLayoutPanel1.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel5.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_startspeed)).BeginInit();
			this.panel6.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speed)).BeginInit();
			this.panel7.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_endspeed)).BeginInit();
			this.panel8.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_acc)).BeginInit();
			this.panel9.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_dec)).BeginInit();
			this.panel10.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_scurve)).BeginInit();
			this.panel19.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ChangeSpeed)).BeginInit();
			this.panel11.SuspendLayout();
			this.panel12.SuspendLayout();
			this.panel13.SuspendLayout();
			this.panel14.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ahead_num)).BeginInit();
			this.panel15.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ahead_tor)).BeginInit();
			this.panel16.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ahead_acc)).BeginInit();
			this.panel17.SuspendLayout();
			this.panel18.SuspendLayout();
			this.panel20.SuspendLayout();
			this.panel2.SuspendLayout();
			this.picShow2.SuspendLayout();
			this.SuspendLayout();
			// 
			// dataGridView1
			// 
			resources.ApplyResources(this.dataGridView1, "dataGridView1");
			this.dataGridView1.AllowUserToAddRows = false;
			this.dataGridView1.AllowUserToDeleteRows = false;
			this.dataGridView1.AllowUserToResizeColumns = false;
			this.dataGridView1.AllowUserToResizeRows = false;
			this.dataGridView1.BackgroundColor = System.Drawing.Color.White;
			this.dataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
			this.dataGridView1.ContextMenuStrip = this.contextMenuStrip1;
			this.dataGridView1.MultiSelect = false;
			this.dataGridView1.Name = "dataGridView1";
			this.dataGridView1.ReadOnly = true;
			this.dataGridView1.RowHeadersVisible = false;
			this.dataGridView1.RowTemplate.Height = 23;
			this.dataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridView1.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.dataGridView1_MouseDoubleClick);
			// 
			// contextMenuStrip1
			// 
			resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
			this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_data_add,
            this.toolStripMenuItem_data_mod,
            this.toolStripMenuItem_data_del});
			this.contextMenuStrip1.Name = "contextMenuStrip1";
			// 
			// toolStripMenuItem_data_add
			// 
			resources.ApplyResources(this.toolStripMenuItem_data_add, "toolStripMenuItem_data_add");
			this.toolStripMenuItem_data_add.Name = "toolStripMenuItem_data_add";
			this.toolStripMenuItem_data_add.Click += new System.EventHandler(this.toolStripMenuItem_data_add_Click);
			// 
			// toolStripMenuItem_data_mod
			// 
			resources.ApplyResources(this.toolStripMenuItem_data_mod, "toolStripMenuItem_data_mod");
			this.toolStripMenuItem_data_mod.Name = "toolStripMenuItem_data_mod";
			this.toolStripMenuItem_data_mod.Click += new System.EventHandler(this.toolStripMenuItem_data_mod_Click);
			// 
			// toolStripMenuItem_data_del
			// 
			resources.ApplyResources(this.toolStripMenuItem_data_del, "toolStripMenuItem_data_del");
			this.toolStripMenuItem_data_del.Name = "toolStripMenuItem_data_del";
			this.toolStripMenuItem_data_del.Click += new System.EventHandler(this.toolStripMenuItem_data_del_Click);
			// 
			// motionAxisStatePanel1
			// 
			resources.ApplyResources(this.motionAxisStatePanel1, "motionAxisStatePanel1");
			this.motionAxisStatePanel1.AxisProperties = ((Evmenex.DMCMotion.Motions.MotionControllerAxisProperty)(Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.None));
			this.motionAxisStatePanel1.Name = "motionAxisStatePanel1";
			// 
			// panel1
			// 
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Controls.Add(this.textBox_currentmark);
			this.panel1.Controls.Add(this.label3);
			this.panel1.Controls.Add(this.textBox_remainnum);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.textBox_state);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Name = "panel1";
			// 
			// textBox_currentmark
			// 
			resources.ApplyResources(this.textBox_currentmark, "textBox_currentmark");
			this.textBox_currentmark.Name = "textBox_currentmark";
			this.textBox_currentmark.ReadOnly = true;
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// textBox_remainnum
			// 
			resources.ApplyResources(this.textBox_remainnum, "textBox_remainnum");
			this.textBox_remainnum.Name = "textBox_remainnum";
			this.textBox_remainnum.ReadOnly = true;
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// textBox_state
			// 
			resources.ApplyResources(this.textBox_state, "textBox_state");
			this.textBox_state.Name = "textBox_state";
			this.textBox_state.ReadOnly = true;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// groupBox1
			// 
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Controls.Add(this.panel3);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// panel3
			// 
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Controls.Add(this.flowLayoutPanel1);
			this.panel3.Name = "panel3";
			// 
			// flowLayoutPanel1
			// 
			resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
			this.flowLayoutPanel1.Controls.Add(this.panel4);
			this.flowLayoutPanel1.Controls.Add(this.panel5);
			this.flowLayoutPanel1.Controls.Add(this.panel6);
			this.flowLayoutPanel1.Controls.Add(this.panel7);
			this.flowLayoutPanel1.Controls.Add(this.panel8);
			this.flowLayoutPanel1.Controls.Add(this.panel9);
			this.flowLayoutPanel1.Controls.Add(this.panel10);
			this.flowLayoutPanel1.Controls.Add(this.panel19);
			this.flowLayoutPanel1.Controls.Add(this.panel11);
			this.flowLayoutPanel1.Controls.Add(this.panel12);
			this.flowLayoutPanel1.Controls.Add(this.panel13);
			this.flowLayoutPanel1.Controls.Add(this.panel14);
			this.flowLayoutPanel1.Controls.Add(this.panel15);
			this.flowLayoutPanel1.Controls.Add(this.panel16);
			this.flowLayoutPanel1.Controls.Add(this.panel17);
			this.flowLayoutPanel1.Controls.Add(this.panel18);
			this.flowLayoutPanel1.Controls.Add(this.panel20);
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			// 
			// panel4
			// 
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Controls.Add(this.comboBox_crd);
			this.panel4.Controls.Add(this.label4);
			this.panel4.Name = "panel4";
			// 
			// comboBox_crd
			// 
			resources.ApplyResources(this.comboBox_crd, "comboBox_crd");
			this.comboBox_crd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox_crd.FormattingEnabled = true;
			this.comboBox_crd.Name = "comboBox_crd";
			this.comboBox_crd.SelectedIndexChanged += new System.EventHandler(this.comboBox_crd_SelectedIndexChanged);
			// 
			// label4
			// 
			resources.ApplyResources(this.label4, "label4");
			this.label4.Name = "label4";
			// 
			// panel5
			// 
			resources.ApplyResources(this.panel5, "panel5");
			this.panel5.Controls.Add(this.numericUpDown_startspeed);
			this.panel5.Controls.Add(this.label5);
			this.panel5.Name = "panel5";
			// 
			// numericUpDown_startspeed
			// 
			resources.ApplyResources(this.numericUpDown_startspeed, "numericUpDown_startspeed");
			this.numericUpDown_startspeed.DecimalPlaces = 3;
			this.numericUpDown_startspeed.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_startspeed.Name = "numericUpDown_startspeed";
			// 
			// label5
			// 
			resources.ApplyResources(this.label5, "label5");
			this.label5.Name = "label5";
			// 
			// panel6
			// 
			resources.ApplyResources(this.panel6, "panel6");
			this.panel6.Controls.Add(this.numericUpDown_speed);
			this.panel6.Controls.Add(this.label6);
			this.panel6.Name = "panel6";
			// 
			// numericUpDown_speed
			// 
			resources.ApplyResources(this.numericUpDown_speed, "numericUpDown_speed");
			this.numericUpDown_speed.DecimalPlaces = 3;
			this.numericUpDown_speed.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_speed.Name = "numericUpDown_speed";
			// 
			// label6
			// 
			resources.ApplyResources(this.label6, "label6");
			this.label6.Name = "label6";
			// 
			// panel7
			// 
			resources.ApplyResources(this.panel7, "panel7");
			this.panel7.Controls.Add(this.numericUpDown_endspeed);
			this.panel7.Controls.Add(this.label7);
			this.panel7.Name = "panel7";
			// 
			// numericUpDown_endspeed
			// 
			resources.ApplyResources(this.numericUpDown_endspeed, "numericUpDown_endspeed");
			this.numericUpDown_endspeed.DecimalPlaces = 3;
			this.numericUpDown_endspeed.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_endspeed.Name = "numericUpDown_endspeed";
			// 
			// label7
			// 
			resources.ApplyResources(this.label7, "label7");
			this.label7.Name = "label7";
			// 
			// panel8
			// 
			resources.ApplyResources(this.panel8, "panel8");
			this.panel8.Controls.Add(this.numericUpDown_acc);
			this.panel8.Controls.Add(this.label8);
			this.panel8.Name = "panel8";
			// 
			// numericUpDown_acc
			// 
			resources.ApplyResources(this.numericUpDown_acc, "numericUpDown_acc");
			this.numericUpDown_acc.DecimalPlaces = 3;
			this.numericUpDown_acc.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_acc.Name = "numericUpDown_acc";
			// 
			// label8
			// 
			resources.ApplyResources(this.label8, "label8");
			this.label8.Name = "label8";
			// 
			// panel9
			// 
			resources.ApplyResources(this.panel9, "panel9");
			this.panel9.Controls.Add(this.numericUpDown_dec);
			this.panel9.Controls.Add(this.label9);
			this.panel9.Name = "panel9";
			// 
			// numericUpDown_dec
			// 
			resources.ApplyResources(this.numericUpDown_dec, "numericUpDown_dec");
			this.numericUpDown_dec.DecimalPlaces = 3;
			this.numericUpDown_dec.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_dec.Name = "numericUpDown_dec";
			// 
			// label9
			// 
			resources.ApplyResources(this.label9, "label9");
			this.label9.Name = "label9";
			// 
			// panel10
			// 
			resources.ApplyResources(this.panel10, "panel10");
			this.panel10.Controls.Add(this.numericUpDown_scurve);
			this.panel10.Controls.Add(this.label10);
			this.panel10.Name = "panel10";
			// 
			// numericUpDown_scurve
			// 
			resources.ApplyResources(this.numericUpDown_scurve, "numericUpDown_scurve");
			this.numericUpDown_scurve.DecimalPlaces = 3;
			this.numericUpDown_scurve.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_scurve.Name = "numericUpDown_scurve";
			// 
			// label10
			// 
			resources.ApplyResources(this.label10, "label10");
			this.label10.Name = "label10";
			// 
			// panel19
			// 
			resources.ApplyResources(this.panel19, "panel19");
			this.panel19.Controls.Add(this.numericUpDown_ChangeSpeed);
			this.panel19.Controls.Add(this.label19);
			this.panel19.Name = "panel19";
			// 
			// numericUpDown_ChangeSpeed
			// 
			resources.ApplyResources(this.numericUpDown_ChangeSpeed, "numericUpDown_ChangeSpeed");
			this.numericUpDown_ChangeSpeed.DecimalPlaces = 3;
			this.numericUpDown_ChangeSpeed.Maximum = new decimal(new int[] {
            200,
            0,
            0,
            0});
			this.numericUpDown_ChangeSpeed.Name = "numericUpDown_ChangeSpeed";
			this.numericUpDown_ChangeSpeed.Value = new decimal(new int[] {
            100,
            0,
            0,
            0});
			this.numericUpDown_ChangeSpeed.ValueChanged += new System.EventHandler(this.numericUpDown_ChangeSpeed_ValueChanged);
			// 
			// label19
			// 
			resources.ApplyResources(this.label19, "label19");
			this.label19.Name = "label19";
			// 
			// panel11
			// 
			resources.ApplyResources(this.panel11, "panel11");
			this.panel11.Controls.Add(this.checkBox_arclimit);
			this.panel11.Controls.Add(this.label11);
			this.panel11.Name = "panel11";
			// 
			// checkBox_arclimit
			// 
			resources.ApplyResources(this.checkBox_arclimit, "checkBox_arclimit");
			this.checkBox_arclimit.Name = "checkBox_arclimit";
			this.checkBox_arclimit.UseVisualStyleBackColor = true;
			// 
			// label11
			// 
			resources.ApplyResources(this.label11, "label11");
			this.label11.Name = "label11";
			// 
			// panel12
			// 
			resources.ApplyResources(this.panel12, "panel12");
			this.panel12.Controls.Add(this.checkBox_blend);
			this.panel12.Controls.Add(this.label12);
			this.panel12.Name = "panel12";
			// 
			// checkBox_blend
			// 
			resources.ApplyResources(this.checkBox_blend, "checkBox_blend");
			this.checkBox_blend.Name = "checkBox_blend";
			this.checkBox_blend.UseVisualStyleBackColor = true;
			// 
			// label12
			// 
			resources.ApplyResources(this.label12, "label12");
			this.label12.Name = "label12";
			// 
			// panel13
			// 
			resources.ApplyResources(this.panel13, "panel13");
			this.panel13.Controls.Add(this.checkBox_ahead_enabled);
			this.panel13.Controls.Add(this.label13);
			this.panel13.Name = "panel13";
			// 
			// checkBox_ahead_enabled
			// 
			resources.ApplyResources(this.checkBox_ahead_enabled, "checkBox_ahead_enabled");
			this.checkBox_ahead_enabled.Name = "checkBox_ahead_enabled";
			this.checkBox_ahead_enabled.UseVisualStyleBackColor = true;
			// 
			// label13
			// 
			resources.ApplyResources(this.label13, "label13");
			this.label13.Name = "label13";
			// 
			// panel14
			// 
			resources.ApplyResources(this.panel14, "panel14");
			this.panel14.Controls.Add(this.numericUpDown_ahead_num);
			this.panel14.Controls.Add(this.label14);
			this.panel14.Name = "panel14";
			// 
			// numericUpDown_ahead_num
			// 
			resources.ApplyResources(this.numericUpDown_ahead_num, "numericUpDown_ahead_num");
			this.numericUpDown_ahead_num.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_ahead_num.Name = "numericUpDown_ahead_num";
			// 
			// label14
			// 
			resources.ApplyResources(this.label14, "label14");
			this.label14.Name = "label14";
			// 
			// panel15
			// 
			resources.ApplyResources(this.panel15, "panel15");
			this.panel15.Controls.Add(this.numericUpDown_ahead_tor);
			this.panel15.Controls.Add(this.label15);
			this.panel15.Name = "panel15";
			// 
			// numericUpDown_ahead_tor
			// 
			resources.ApplyResources(this.numericUpDown_ahead_tor, "numericUpDown_ahead_tor");
			this.numericUpDown_ahead_tor.DecimalPlaces = 3;
			this.numericUpDown_ahead_tor.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_ahead_tor.Name = "numericUpDown_ahead_tor";
			// 
			// label15
			// 
			resources.ApplyResources(this.label15, "label15");
			this.label15.Name = "label15";
			// 
			// panel16
			// 
			resources.ApplyResources(this.panel16, "panel16");
			this.panel16.Controls.Add(this.numericUpDown_ahead_acc);
			this.panel16.Controls.Add(this.label16);
			this.panel16.Name = "panel16";
			// 
			// numericUpDown_ahead_acc
			// 
			resources.ApplyResources(this.numericUpDown_ahead_acc, "numericUpDown_ahead_acc");
			this.numericUpDown_ahead_acc.DecimalPlaces = 3;
			this.numericUpDown_ahead_acc.Maximum = new decimal(new int[] {
            -1530494976,
            232830,
            0,
            0});
			this.numericUpDown_ahead_acc.Name = "numericUpDown_ahead_acc";
			// 
			// label16
			// 
			resources.ApplyResources(this.label16, "label16");
			this.label16.Name = "label16";
			// 
			// panel17
			// 
			resources.ApplyResources(this.panel17, "panel17");
			this.panel17.Controls.Add(this.button_pwm_set);
			this.panel17.Controls.Add(this.checkBox_pwm_enable);
			this.panel17.Controls.Add(this.label17);
			this.panel17.Name = "panel17";
			// 
			// button_pwm_set
			// 
			resources.ApplyResources(this.button_pwm_set, "button_pwm_set");
			this.button_pwm_set.Name = "button_pwm_set";
			this.button_pwm_set.UseVisualStyleBackColor = true;
			this.button_pwm_set.Click += new System.EventHandler(this.button_pwm_set_Click);
			// 
			// checkBox_pwm_enable
			// 
			resources.ApplyResources(this.checkBox_pwm_enable, "checkBox_pwm_enable");
			this.checkBox_pwm_enable.Name = "checkBox_pwm_enable";
			this.checkBox_pwm_enable.UseVisualStyleBackColor = true;
			// 
			// label17
			// 
			resources.ApplyResources(this.label17, "label17");
			this.label17.Name = "label17";
			// 
			// panel18
			// 
			resources.ApplyResources(this.panel18, "panel18");
			this.panel18.Controls.Add(this.button_da_set);
			this.panel18.Controls.Add(this.label18);
			this.panel18.Name = "panel18";
			// 
			// button_da_set
			// 
			resources.ApplyResources(this.button_da_set, "button_da_set");
			this.button_da_set.Name = "button_da_set";
			this.button_da_set.UseVisualStyleBackColor = true;
			this.button_da_set.Click += new System.EventHandler(this.button_da_set_Click);
			// 
			// label18
			// 
			resources.ApplyResources(this.label18, "label18");
			this.label18.Name = "label18";
			// 
			// panel20
			// 
			resources.ApplyResources(this.panel20, "panel20");
			this.panel20.Controls.Add(this.button_gear_set);
			this.panel20.Controls.Add(this.label20);
			this.panel20.Name = "panel20";
			// 
			// button_gear_set
			// 
			resources.ApplyResources(this.button_gear_set, "button_gear_set");
			this.button_gear_set.Name = "button_gear_set";
			this.button_gear_set.UseVisualStyleBackColor = true;
            this.button_gear_set.Click += new System.EventHandler(this.button_gear_set_Click);
			// 
			// label20
			// 
			resources.ApplyResources(this.label20, "label20");
			this.label20.Name = "label20";
			// 
			// panel2
			// 
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Controls.Add(this.button_emg_stop);
			this.panel2.Controls.Add(this.button_zero);
			this.panel2.Controls.Add(this.button_stop);
			this.panel2.Controls.Add(this.button_pause);
			this.panel2.Controls.Add(this.button_run);
			this.panel2.Name = "panel2";
			// 
			// button_emg_stop
			// 
			resources.ApplyResources(this.button_emg_stop, "button_emg_stop");
			this.button_emg_stop.Name = "button_emg_stop";
			this.button_emg_stop.UseVisualStyleBackColor = true;
			this.button_emg_stop.Click += new System.EventHandler(this.button_emg_stop_Click);
			// 
			// button_zero
			// 
			resources.ApplyResources(this.button_zero, "button_zero");
			this.button_zero.Name = "button_zero";
			this.button_zero.UseVisualStyleBackColor = true;
			this.button_zero.Click += new System.EventHandler(this.button_zero_Click);
			// 
			// button_stop
			// 
			resources.ApplyResources(this.button_stop, "button_stop");
			this.button_stop.Name = "button_stop";
			this.button_stop.UseVisualStyleBackColor = true;
			this.button_stop.Click += new System.EventHandler(this.button_stop_Click);
			// 
			// button_pause
			// 
			resources.ApplyResources(this.button_pause, "button_pause");
			this.button_pause.Name = "button_pause";
			this.button_pause.UseVisualStyleBackColor = true;
			this.button_pause.Click += new System.EventHandler(this.button_pause_Click);
			// 
			// button_run
			// 
			resources.ApplyResources(this.button_run, "button_run");
			this.button_run.Name = "button_run";
			this.button_run.UseVisualStyleBackColor = true;
			this.button_run.Click += new System.EventHandler(this.button_run_Click);
			// 
			// picShow2
			// 
			resources.ApplyResources(this.picShow2, "picShow2");
			this.picShow2.BackColor = System.Drawing.SystemColors.Control;
			this.picShow2.Controls.Add(this.checkBox_tracefile);
			this.picShow2.Controls.Add(this.checkBox_curve_path);
			this.picShow2.Controls.Add(this.checkBox_curve_position);
			this.picShow2.Controls.Add(this.checkBox_curve_speed);
			this.picShow2.Name = "picShow2";
			this.picShow2.TabStop = false;
			// 
			// checkBox_tracefile
			// 
			resources.ApplyResources(this.checkBox_tracefile, "checkBox_tracefile");
			this.checkBox_tracefile.Name = "checkBox_tracefile";
			this.checkBox_tracefile.UseVisualStyleBackColor = true;
			this.checkBox_tracefile.CheckedChanged += new System.EventHandler(this.checkBox_tracefile_CheckedChanged);
			// 
			// checkBox_curve_path
			// 
			resources.ApplyResources(this.checkBox_curve_path, "checkBox_curve_path");
			this.checkBox_curve_path.Name = "checkBox_curve_path";
			this.checkBox_curve_path.UseVisualStyleBackColor = true;
			this.checkBox_curve_path.CheckedChanged += new System.EventHandler(this.checkBox_curve_path_CheckedChanged);
			// 
			// checkBox_curve_position
			// 
			resources.ApplyResources(this.checkBox_curve_position, "checkBox_curve_position");
			this.checkBox_curve_position.Name = "checkBox_curve_position";
			this.checkBox_curve_position.UseVisualStyleBackColor = true;
			this.checkBox_curve_position.CheckedChanged += new System.EventHandler(this.checkBox_curve_position_CheckedChanged);
			// 
			// checkBox_curve_speed
			// 
			resources.ApplyResources(this.checkBox_curve_speed, "checkBox_curve_speed");
			this.checkBox_curve_speed.Name = "checkBox_curve_speed";
			this.checkBox_curve_speed.UseVisualStyleBackColor = true;
			this.checkBox_curve_speed.CheckedChanged += new System.EventHandler(this.checkBox_curve_speed_CheckedChanged);
			// 
			// MotionTestContinuousForm
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.picShow2);
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.dataGridView1);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.motionAxisStatePanel1);
			this.Name = "MotionTestContinuousForm";
			this.Load += new System.EventHandler(this.MotionTestContinuousForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
			this.contextMenuStrip1.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.groupBox1.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.flowLayoutPanel1.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel4.PerformLayout();
			this.panel5.ResumeLayout(false);
			this.panel5.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_startspeed)).EndInit();
			this.panel6.ResumeLayout(false);
			this.panel6.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_speed)).EndInit();
			this.panel7.ResumeLayout(false);
			this.panel7.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_endspeed)).EndInit();
			this.panel8.ResumeLayout(false);
			this.panel8.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_acc)).EndInit();
			this.panel9.ResumeLayout(false);
			this.panel9.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_dec)).EndInit();
			this.panel10.ResumeLayout(false);
			this.panel10.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_scurve)).EndInit();
			this.panel19.ResumeLayout(false);
			this.panel19.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ChangeSpeed)).EndInit();
			this.panel11.ResumeLayout(false);
			this.panel11.PerformLayout();
			this.panel12.ResumeLayout(false);
			this.panel12.PerformLayout();
			this.panel13.ResumeLayout(false);
			this.panel13.PerformLayout();
			this.panel14.ResumeLayout(false);
			this.panel14.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ahead_num)).EndInit();
			this.panel15.ResumeLayout(false);
			this.panel15.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ahead_tor)).EndInit();
			this.panel16.ResumeLayout(false);
			this.panel16.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDown_ahead_acc)).EndInit();
			this.panel17.ResumeLayout(false);
			this.panel17.PerformLayout();
			this.panel18.ResumeLayout(false);
			this.panel18.PerformLayout();
			this.panel20.ResumeLayout(false);
			this.panel20.PerformLayout();
			this.panel2.ResumeLayout(false);
			this.picShow2.ResumeLayout(false);
			this.picShow2.PerformLayout();
			this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// Does nothing. Setup that needs the controller runs in OnTabLoad instead.
        /// </summary>
        private void MotionTestContinuousForm_Load(object sender, EventArgs e)
        {
        }


        /// <summary>
        /// The order of these calls matters. The UI must be populated before the table, and the
        /// table must exist before polling starts. The state panel shows command and actual
        /// position, speed, and the limit states of each axis.
        /// </summary>
        protected override void OnTabLoad()
        {
            // The flags are combined with bitwise OR so the panel gets all five properties in one
            // assignment. The designer leaves AxisProperties at None.
            motionAxisStatePanel1.AxisProperties = (Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.CmdPosition
                                    | Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.Position
                                    | Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.Speed
                                    | Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.Max
                                    | Evmenex.DMCMotion.Motions.MotionControllerAxisProperty.Min);
            // The panel is started with this tab's controller before the rest of the tab is set
            // up.
            motionAxisStatePanel1.Start(this.Motion);
            // InitUI selects index 0 in the combo box, and the polling loop later reads that
            // selection to pick the coordinate system.
            InitUI();
            InitTable();
            RefreshTable();
            // RunAutoRefresh returns without starting a thread when Motion is null, so a tab
            // without a controller never polls.
            RunAutoRefresh();


        }

        /// <summary>
        /// Polling stops while the tab is hidden and resumes when it is shown again. The thread
        /// itself is kept alive.
        /// </summary>
        protected override void OnCurrentTabChanged()
        {
            // The loop notices a change of this flag on its next pass, within roughly one 100 ms
            // sleep.
            if (IsCurrentTab)
            {
                ResumeAutoRefresh();
            }
            else
            {
                PauseAutoRefresh();
            }
        }

        /// <summary>
        /// Polling is stopped before saving so the form is not updated during or after close.
        /// </summary>
        protected override void OnTabClose()
        {
            // StopAutoRefresh blocks until the loop has exited. This keeps the loop from calling
            // Invoke on a form that is closing.
            StopAutoRefresh();
            // Save is called only here, so list edits reach continuous.config only when the tab
            // closes through this path.
            _Config.Save();
        }

        /// <summary>
        /// _IsInit suppresses the combo box change handler while items are filled in. RefreshUI is
        /// then called once explicitly, not once per SelectedIndex change.
        /// </summary>
        private void InitUI()
        {
            MotionControllerBase motion = this.Motion;
            // With no controller the combo box stays empty and SelectedIndex stays -1. Run, Pause
            // and Stop then report the coordinate error.
            if (motion == null)
                return;
            _IsInit = true;

            // Coordinate systems are listed from 0 to CoordinateNum - 1, so the combo box index
            // equals the coordinate system number.
            for (int i = 0; i < motion.LinerFeature.CoordinateNum; i++ )
            {
                comboBox_crd.Items.Add(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_2", "插补系{0}"), i));
            }
            // When CoordinateNum is 0 nothing is selected, and the polling loop idles because crd
            // stays negative.
            if (comboBox_crd.Items.Count > 0)
            {
                // This fires SelectedIndexChanged, but the handler returns early because _IsInit
                // is still true.
                comboBox_crd.SelectedIndex = 0;
            }

            // The trace-file option is shown only when the controller supports tracing.
            checkBox_tracefile.Visible = this.Motion.TraceFeature.Enabled;

            // One explicit refresh for index 0 replaces the one the suppressed change event would
            // have made.
            RefreshUI();

            // From here on, each user selection in the combo box reloads the profile through the
            // change handler.
            _IsInit = false;
        }

        /// <summary>
        /// Reads the profile of the selected coordinate system into the controls. It also sets the
        /// mode to MassLinear, which is the mode Run uses too.
        /// </summary>
        private void RefreshUI()
        {
            MotionControllerBase motion = this.Motion;
            if (motion == null)
                return;
            // The mode is set before the profile is read, so the values shown belong to the mode
            // Run will use.
            motion.LinerMode = LinerModes.MassLinear;
            // SelectedIndex is passed to GetLinerProfile without a range check here.
            int crd = comboBox_crd.SelectedIndex;
            MotionControllerResult result = motion.GetLinerProfile(crd, _Profile);
            // When the read does not succeed, the controls keep the values they already had.
            if (result == MotionControllerResult.Success)
            {
                // A NumericUpDown throws when assigned a value outside its range. The catch keeps
                // the refresh going, but every control after the failing one keeps its old value.
                try
                {
                    this.numericUpDown_startspeed.Value = (decimal)_Profile.StartSpeed;
                    this.numericUpDown_speed.Value = (decimal)_Profile.Speed;
                    this.numericUpDown_endspeed.Value = (decimal)_Profile.EndSpeed;
                    this.numericUpDown_acc.Value = (decimal)_Profile.Acc;
                    this.numericUpDown_dec.Value = (decimal)_Profile.Dec;
                    this.numericUpDown_scurve.Value = (decimal)_Profile.SCurve;

                    this.checkBox_arclimit.Checked = _Profile.ArcLimit;
                    this.checkBox_blend.Checked = _Profile.BlendEnabled;
                    // The checkbox maps any mode other than Disenable to checked.
                    this.checkBox_ahead_enabled.Checked = _Profile.LookAheadMode != MotionControllerLookAheadModes.Disenable;
                    // The stored profile values are converted to decimal for the controls. A value
                    // above a control's Maximum throws and lands in the catch below.
                    this.numericUpDown_ahead_num.Value = (decimal)_Profile.LookAheadSegments;
                    this.numericUpDown_ahead_tor.Value = (decimal)_Profile.LookAheadTolerance;
                    this.numericUpDown_ahead_acc.Value = (decimal)_Profile.LookAheadAcc;
                }
                catch (Exception)
                {
                    
                    
                }

            }

            // The DA and gear panels are shown only when the controller supports those features.
            this.panel18.Visible = motion.LinerFeature.LinerBufferActionsHas(LinerActions.DaBind);
            // Both panels are re-evaluated on every RefreshUI call, so their visibility follows
            // the controller each time the coordinate system changes.
            this.panel20.Visible = motion.GearFeature.Enabled;
        }

        /// <summary>
        /// The grid columns are bound by DataPropertyName and automatic generation is off. Obj
        /// therefore has no visible column, and the column names here must match the DataTable
        /// column names.
        /// </summary>
        private void InitTable()
        {
            // A fresh DataTable is created on each call. OnTabLoad calls this method once.
            _Table = new DataTable();
            DataTable table = _Table;
            DataGridView dgv = this.dataGridView1;
            // This must be false before DataSource is assigned. Otherwise the grid would generate
            // a column for every DataTable column, Obj included.
            dgv.AutoGenerateColumns = false;

            DataColumn col = null;
            DataGridViewColumn dgvcol = null;

            // Holds the ContinuousItem reference for each row. Only a DataTable column is added,
            // with no grid column.
            col = new DataColumn("Obj", typeof(object));
            table.Columns.Add(col);

            // Integer column filled with 1-based positions by RefreshTable.
            col = new DataColumn("Index", typeof(int));
            table.Columns.Add(col);

            dgvcol = new DataGridViewTextBoxColumn();
            dgvcol.SortMode = DataGridViewColumnSortMode.NotSortable;
            dgvcol.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_3", "序号");
            dgvcol.Name = col.ColumnName;
            dgvcol.DataPropertyName = col.ColumnName;
            dgvcol.ReadOnly = true;
            dgvcol.Width = 50;
            dgvcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            // Freezing keeps the sequence number in view when the grid scrolls sideways.
            dgvcol.Frozen = true;
            dgvcol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            // A different background colour sets the index column apart from the Gainsboro data
            // columns.
            dgvcol.DefaultCellStyle.BackColor = Color.LightGray;
            dgv.Columns.Add(dgvcol);

            // Filled from GetTypeString, which gives the segment type or the action name.
            col = new DataColumn("Type", typeof(string));
            table.Columns.Add(col);

            dgvcol = new DataGridViewTextBoxColumn();
            dgvcol.SortMode = DataGridViewColumnSortMode.NotSortable;
            dgvcol.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_4", "类型");
            dgvcol.Name = col.ColumnName;
            dgvcol.DataPropertyName = col.ColumnName;
            dgvcol.Width = 100;
            dgvcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dgvcol.DefaultCellStyle.BackColor = Color.Gainsboro;
            dgvcol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dgv.Columns.Add(dgvcol);

            // Filled from GetPosModeString, which is empty for action items.
            col = new DataColumn("PosMode", typeof(string));
            table.Columns.Add(col);

            dgvcol = new DataGridViewTextBoxColumn();
            dgvcol.SortMode = DataGridViewColumnSortMode.NotSortable;
            dgvcol.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_5", "定位模式");
            dgvcol.Name = col.ColumnName;
            dgvcol.DataPropertyName = col.ColumnName;
            dgvcol.Width = 80;
            dgvcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dgvcol.DefaultCellStyle.BackColor = Color.Gainsboro;
            dgvcol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dgv.Columns.Add(dgvcol);

            // Filled from GetParamString, the one-line parameter summary.
            col = new DataColumn("Param", typeof(string));
            table.Columns.Add(col);

            dgvcol = new DataGridViewTextBoxColumn();
            dgvcol.SortMode = DataGridViewColumnSortMode.NotSortable;
            dgvcol.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_6", "参数");
            dgvcol.Name = col.ColumnName;
            dgvcol.DataPropertyName = col.ColumnName;
            dgvcol.Width = 80;
            dgvcol.MinimumWidth = 80;
            dgvcol.FillWeight = 100;
            // Fill mode lets this column take whatever width the fixed columns leave, down to the
            // 80 pixel minimum.
            dgvcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dgvcol.DefaultCellStyle.BackColor = Color.Gainsboro;
            dgvcol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dgv.Columns.Add(dgvcol);

            // DataSource is assigned only after all columns exist, so each grid column binds to
            // its table column through DataPropertyName.
            dgv.DataSource = _Table;
        }

        /// <summary>
        /// Rebuilds the grid text from _Config.Items. It is called after every add, modify and
        /// delete, and once on tab load.
        /// </summary>
        private void RefreshTable()
        {
            // This resizes the table to match the item count before rows are rewritten. For
            // example, with 5 rows and 3 items the last 2 rows are removed; with 2 rows and 3
            // items one empty row is added. Every row is then overwritten, so the grid reflects
            // the current list order.
            int adjustcount = _Table.Rows.Count - _Config.Items.Count;

            int i;
            if (adjustcount > 0)
            {
                for (i = 0; i < adjustcount; i++)
                {
                    // Rows are removed from the end, so the rows that remain keep their indexes
                    // for the rewrite below.
                    _Table.Rows.RemoveAt(_Table.Rows.Count - 1);
                }
            }
            else if (adjustcount < 0)
            {
                adjustcount = -adjustcount;
                for (i = 0; i < adjustcount; i++)
                {
                    // The new row starts empty. The loop below fills every column of it.
                    DataRow r = _Table.NewRow();
                    _Table.Rows.Add(r);
                }
            }

            DataRow row = null;
            ContinuousConfig.ContinuousItem item = null;

            for (i = 0; i < _Config.Items.Count; i++)
            {
                item = _Config.Items[i];
                // Row i and item i line up because the resize above makes the row count equal the
                // item count.
                row = _Table.Rows[i];
                // The item itself is stored in the hidden Obj column. Edit and delete look items
                // up through this reference rather than by index.
                row["Obj"] = item;
                // The displayed sequence number is 1-based, while the list index is 0-based.
                row["Index"] = i + 1;
                // The three text columns are regenerated each time, so edits made in place on an
                // item show up after the next refresh.
                row["Type"] = item.GetTypeString();
                row["PosMode"] = item.GetPosModeString();
                row["Param"] =  item.GetParamString();
            }
        }

        private void DataAdd()
        {
            // Passing null as the item puts the dialog in add mode. The new item is read from
            // dlg.Item afterward, whereas DataMod passes the existing item instead.
            MotionTestContinuousEditForm dlg = new MotionTestContinuousEditForm(this.Motion, null);
            DialogResult result = dlg.ShowDialog();
            if (result == DialogResult.OK)
            {
                // The item is added only when the dialog returns OK. A cancelled dialog leaves the
                // list unchanged.
                _Config.Items.Add(dlg.Item);
                // The new item goes to the end of the list, so it appears as the last row with the
                // next sequence number.
                RefreshTable();
            }
        }
        private void DataMod()
        {
            // MultiSelect is off in the designer, so there is at most one selected row.
            if (dataGridView1.SelectedRows.Count > 0)
            {
                DataGridViewRow r = dataGridView1.SelectedRows[0];
                // The grid is bound to a DataTable, so each row's DataBoundItem is a DataRowView
                // whose Row gives the underlying DataRow.
                DataRowView drview = r.DataBoundItem as DataRowView;
                DataRow dr = drview.Row;
                // The reference stored in the hidden Obj column is read back, so the dialog gets
                // the same object that lives in _Config.Items.
                ContinuousConfig.ContinuousItem item = dr["Obj"] as ContinuousConfig.ContinuousItem;
                // The dialog edits the stored item in place. On OK only the table text needs
                // refreshing; the list itself is unchanged.
                MotionTestContinuousEditForm dlg = new MotionTestContinuousEditForm(this.Motion, item);
                DialogResult result = dlg.ShowDialog();
                if (result == DialogResult.OK)
                {
                    // After a cancel the table is not refreshed. Any changes the dialog made to
                    // the item stay in the list but are not shown until the next refresh.
                    RefreshTable();
                }
            }
        }
        private void DataDel()
        {
            if (dataGridView1.SelectedRows.Count > 0)
            {
                // The question is shown before any change. Declining returns with the list
                // untouched.
                if (!MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_7", "是否删除选择的项?")))
                    return;

                // A foreach over SelectedRows also covers the single-row case that MultiSelect
                // allows.
                foreach (DataGridViewRow r in dataGridView1.SelectedRows)
                {
                    DataRowView drview = r.DataBoundItem as DataRowView;
                    DataRow dr = drview.Row;
                    ContinuousConfig.ContinuousItem item = dr["Obj"] as ContinuousConfig.ContinuousItem;
                    // Removal is by reference. The grid allows only one selected row, so at most
                    // one item goes per call.
                    _Config.Items.Remove(item);

                }

                // After removal the rows are renumbered, so the sequence numbers stay contiguous
                // from 1.
                RefreshTable();
            }
        }

        /// <summary>
        /// Context-menu entry for adding a row.
        /// </summary>
        private void toolStripMenuItem_data_add_Click(object sender, EventArgs e)
        {
            DataAdd();
        }

        /// <summary>
        /// Context-menu entry for editing; double-click does the same.
        /// </summary>
        private void toolStripMenuItem_data_mod_Click(object sender, EventArgs e)
        {
            DataMod();
        }

        /// <summary>
        /// Context-menu entry for deleting the selected row after confirmation.
        /// </summary>
        private void toolStripMenuItem_data_del_Click(object sender, EventArgs e)
        {
            DataDel();
        }

        /// <summary>
        /// Double-clicking anywhere in the grid opens the editor for the selected row. With no
        /// selection, DataMod does nothing.
        /// </summary>
        private void dataGridView1_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            DataMod();
        }

        /// <summary>
        /// This is ignored during InitUI. Afterwards each change reloads the profile for the newly
        /// selected coordinate system.
        /// </summary>
        private void comboBox_crd_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit)
                return;
            RefreshUI();
        }

        /// <summary>
        /// The dialog gets the controller and the shared _Profile, so it sees the values last
        /// loaded by RefreshUI or written by Run.
        /// </summary>
        private void button_pwm_set_Click(object sender, EventArgs e)
        {
            MotionTestContinuousPWMEditForm dlg = new MotionTestContinuousPWMEditForm(this.Motion, _Profile);
            DialogResult result = dlg.ShowDialog();
            if (result != DialogResult.OK)
                return;
        }

        /// <summary>
        /// Like the PWM dialog, this dialog works on the same _Profile object.
        /// </summary>
        private void button_da_set_Click(object sender, EventArgs e)
        {
            MotionTestContinuousDAEditForm dlg = new MotionTestContinuousDAEditForm(this.Motion, _Profile);
            DialogResult result = dlg.ShowDialog();
            if (result != DialogResult.OK)
                return;
        }

        /// <summary>
        /// The gear dialog takes only the controller and none of this form's state.
        /// </summary>
        private void button_gear_set_Click(object sender, EventArgs e)
        {
            MotionTestGearEditForm dlg = new MotionTestGearEditForm(this.Motion);
            DialogResult result = dlg.ShowDialog();
            if (result != DialogResult.OK)
                return;
        }

        /// <summary>
        /// Runs on each spinner change, including each arrow click, so the ratio goes out step by
        /// step while the user adjusts it.
        /// </summary>
        private void numericUpDown_ChangeSpeed_ValueChanged(object sender, EventArgs e)
        {
            MotionControllerBase motion = this.Motion;
            // Changes made while disconnected are ignored, and they are not replayed on connect.
            if (motion == null || motion.IsConnected == false)
                return;
            // The ratio goes to the currently selected coordinate system, read at the moment of
            // the change.
            int crd = this.comboBox_crd.SelectedIndex;
            // The spinner is a percentage with a range of 0 to 200, and the default of 100 means a
            // ratio of 1.0. For example, 75 sends 0.75. The ratio goes to whichever coordinate
            // system is selected, whether or not it is running.
            double ratio = decimal.ToDouble(numericUpDown_ChangeSpeed.Value) / 100f;
            // Sent as soon as it changes, and independent of Run. A later Run does not resend this
            // value.
            motion.LinerChangeSpeedRatio(crd, ratio);
        }

    
        /// <summary>
        /// Sends the whole list to the selected coordinate system. The profile is taken from the
        /// controls and applied first, then the segments are queued from a pool thread so the UI
        /// stays responsive.
        /// </summary>
        void Run()
        {
            // Run is reached from the Run button on the UI thread. The controls and the list are
            // read here before the worker starts.
            MotionControllerBase motion = this.Motion;
            int crd = this.comboBox_crd.SelectedIndex;
            // This check also rejects -1, the index when nothing is selected.
            if (crd < 0 || crd >= motion.LinerFeature.CoordinateNum)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_8", "插补坐标系号错误!"));
                return;
            }

            // An empty list is refused before the controller is touched.
            if (_Config.Items.Count <= 0)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_9", "没有数据,请先添加数据!"));
                return;
            }
            MotionControllerResult result = MotionControllerResult.FunctionIsNoSupported;
            // The same mode RefreshUI sets. It is set before the buffer query so the query refers
            // to this mode.
            motion.LinerMode = LinerModes.MassLinear;
            // The initial value only matters if the read fails, and in that case the method
            // returns before using it.
            LinerBufferStates buf = LinerBufferStates.All;

            // The buffer state decides between restarting what is already queued and sending a new
            // list.
            result = motion.LinerGetBufferState(crd, ref buf);
            if (result != MotionControllerResult.Success)
            {
                MotionFormUtil.ShowResultDialog(result);
                return;
            }
            // When the buffer reports Stop, the list already in the controller is restarted as it
            // is. The profile is not re-applied and the segments are not sent again, so edits made
            // to the table since the last run take effect only once the buffer has left that
            // state.
            if (buf == LinerBufferStates.Stop)
            {
                // Returns right after starting, without StartCurve, so the curve display is not
                // restarted on this path.
                motion.LinerStart(crd);
                return;
            }
            

            // This writes into the shared _Profile instance rather than a copy. The PWM and DA
            // edit dialogs receive the same object, so they see these values after a run.
            MotionControllerBase.LinerProfile profile = _Profile;
            // Decimal values from the controls are converted to double for the controller profile.
            profile.StartSpeed = decimal.ToDouble(numericUpDown_startspeed.Value);
            profile.Speed = decimal.ToDouble(numericUpDown_speed.Value);
            profile.EndSpeed = decimal.ToDouble(numericUpDown_endspeed.Value);
            profile.Acc =  decimal.ToDouble(numericUpDown_acc.Value);
            profile.Dec = decimal.ToDouble(numericUpDown_dec.Value);
            profile.SCurve = decimal.ToDouble(numericUpDown_scurve.Value);
            profile.ArcLimit = checkBox_arclimit.Checked;
            profile.BlendEnabled = checkBox_blend.Checked;
            // The checkbox holds only on or off. Any look-ahead mode other than Disenable is shown
            // as checked, but a run always writes back MassLinear.
            profile.LookAheadMode = checkBox_ahead_enabled.Checked ? MotionControllerLookAheadModes.MassLinear : MotionControllerLookAheadModes.Disenable;
            // The look-ahead segment count is sent as an integer. Its control has no decimal
            // places, so the conversion does not round away user input.
            profile.LookAheadSegments = decimal.ToInt32(numericUpDown_ahead_num.Value);
            // Tolerance and look-ahead acceleration keep their three decimal places from the
            // controls.
            profile.LookAheadTolerance = decimal.ToDouble(numericUpDown_ahead_tor.Value);
            profile.LookAheadAcc = decimal.ToDouble(numericUpDown_ahead_acc.Value);

            // The profile is applied to the controller before any segment is queued, so segments
            // without their own speed use these values.
            result = motion.SetLinerProfile(crd, profile);

            if (result != MotionControllerResult.Success)
            {
                MotionFormUtil.ShowResultDialog(result);
                return;
            }

            // The curve display starts before queuing begins. It is stopped on the UI thread once
            // the worker has finished.
            StartCurve();

            // The worker reads _Config.Items while the UI can still edit the list. Items added or
            // removed mid-run change what gets queued.
            ThreadPool.QueueUserWorkItem((b) =>
            {
                // This builds the union of axes over all motion segments in first-seen order, with
                // no duplicates. For example, segments on [0,1] and [1,2] give [0,1,2]. Action
                // items carry no axes, so they are skipped.
                List<int> axislist = new List<int>();
                // Runs on a pool thread. It enumerates the same collection the UI thread edits.
                foreach (ContinuousConfig.ContinuousItem item in this._Config.Items)
                {
                    if (item.Type != LinerTypes.Action)
                    {
                        // For a 3-axis line on [0,1,2] followed by an arc on [0,1], this adds 0, 1
                        // and 2 once each.
                        for (int i = 0; i < item.AxisList.Count; i++)
                        {
                            if (!axislist.Contains(item.AxisList[i]))
                                axislist.Add(item.AxisList[i]);
                        }
                    }
                }

                // LinerBegin gets the complete axis set before the first LinerAdd. With only
                // action items, the array is empty.
                motion.LinerBegin(crd, axislist.ToArray());

                bool result_bool = false;

                // The loop indexes the list again rather than using a snapshot, so it sees the
                // list as it is at each step.
                for (int i = 0; i < this._Config.Items.Count; i++)
                {
                    ContinuousConfig.ContinuousItem item = this._Config.Items[i];
                    MotionControllerBase.LinerPositionProfile paraprofile = null;

                    // Without per-segment speed, the profile stays null and the segment runs with
                    // the coordinate-system profile set above.
                    if (item.SpeedEnabled)
                    {
                        // A new per-segment profile is created for each item, so no values carry
                        // over between segments.
                        paraprofile = new MotionControllerBase.LinerPositionProfile();

                        paraprofile.StartSpeed = item.StartSpeed;
                        // The item's Speed maps to LinerSpeed in the segment profile.
                        paraprofile.LinerSpeed = item.Speed;
                        paraprofile.EndSpeed = item.EndSpeed;
                        paraprofile.Acc = item.Acc;
                        paraprofile.Dec = item.Dec;
                    }

                    MotionControllerBase.LinerItem liner = null;
                    if (item.Type != LinerTypes.Action)
                    {
                        switch (item.Type)
                        {
                            case LinerTypes.Line:
                                {
                                    // Axis and Pos are filled in the same order, so the n-th axis
                                    // pairs with the n-th end coordinate. For example, axes [0,1]
                                    // with end [10,20] move axis 0 to 10 and axis 1 to 20.
                                    MotionControllerBase.LinerLine line = new MotionControllerBase.LinerLine();
                                    line.Axis.AddRange(item.AxisList);
                                    line.Pos.AddRange(item.EndPos);
                                    line.IsAbs = item.IsAbs;
                                    line.Profile = paraprofile;
                                    liner = line;
                                }
                                break;
                            case LinerTypes.Arc:
                                {

                                    // For this arc type MidPos supplies the circle centre.
                                    MotionControllerBase.LinerArcCenter arc = new MotionControllerBase.LinerArcCenter();
                                    arc.Axis.AddRange(item.AxisList);
                                    arc.Pos.AddRange(item.EndPos);
                                    arc.Center.AddRange(item.MidPos);
                                    arc.CCW = item.CCW;
                                    arc.Circle = item.Circle;
                                    arc.IsAbs = item.IsAbs;
                                    arc.Profile = paraprofile;
                                    liner = arc;
                                }
                                break;
                            case LinerTypes.ArcRadius:
                                {
                                    // The radius replaces a centre point, and the direction comes
                                    // from CCW.
                                    MotionControllerBase.LinerArcRadius arc = new MotionControllerBase.LinerArcRadius();
                                    arc.Axis.AddRange(item.AxisList);
                                    arc.Pos.AddRange(item.EndPos);
                                    arc.CCW = item.CCW;
                                    arc.Radius = item.Radius;
                                    arc.Circle = item.Circle;
                                    arc.IsAbs = item.IsAbs;
                                    arc.Profile = paraprofile;
                                    liner = arc;
                                }
                                break;
                            case LinerTypes.Arc23Point:
                                {
                                    // For the three-point arc MidPos is the point passed through.
                                    // No CCW is set because the three points fix the direction.
                                    MotionControllerBase.LinerArc3Points arc = new MotionControllerBase.LinerArc3Points();
                                    arc.Axis.AddRange(item.AxisList);
                                    arc.Pos.AddRange(item.EndPos);
                                    arc.Mid.AddRange(item.MidPos);
                                    arc.Circle = item.Circle;
                                    arc.IsAbs = item.IsAbs;
                                    arc.Profile = paraprofile;
                                    liner = arc;
                                }
                                break;
                            case LinerTypes.Move:
                                {
                                    // A Move uses the single MoveAxisIndex and MovePos instead of
                                    // the axis and end-point lists.
                                    MotionControllerBase.LinerMove move = new MotionControllerBase.LinerMove();
                                    move.Axis = item.MoveAxisIndex;
                                    move.Pos = item.MovePos;
                                    // MoveIsBlock comes straight from the item's
                                    // blocking/non-blocking choice shown in the grid.
                                    move.IsBlock = item.MoveIsBlock;
                                    move.IsAbs = item.IsAbs;
                                    move.Profile = paraprofile;
                                    liner = move;
                                }
                                break;
                            case LinerTypes.Ellipse:
                                {

                                }
                                break;
                        }
                    }
                    else
                    {
                        if (item.Action != LinerActions.None)
                        {
                            switch (item.Action)
                            {
                                case LinerActions.Delay:
                                    {
                                        // Delay supplies the wait time.
                                        MotionControllerBase.LinerDelay action = new MotionControllerBase.LinerDelay();
                                        action.Time = item.Delay;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.InputIO:
                                    {
                                        // The input wait uses InputIO, the expected level and a
                                        // timeout.
                                        MotionControllerBase.LinerWaitInput action = new MotionControllerBase.LinerWaitInput();
                                        action.IO = item.InputIO;
                                        action.Status = item.InputIOState;
                                        action.Time = item.InputIOTimeOut;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.OutputIO_Dynamic:
                                    {
                                        // Uses OutputIO, its state and the reverse time, with no
                                        // delay value.
                                        MotionControllerBase.LinerOutput action = new MotionControllerBase.LinerOutput();
                                        action.IO = item.OutputIO;
                                        action.Status = item.OutputIOState;
                                        action.ReverseTime = item.OutputIOTime;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.OutputIO_DL:
                                    {
                                        // OutputIOValueIsTime picks whether DelayValue is read as
                                        // a time or as a distance.
                                        MotionControllerBase.LinerStartDelayOutput action = new MotionControllerBase.LinerStartDelayOutput();
                                        action.IO = item.OutputIO;
                                        action.Status = item.OutputIOState;
                                        action.DelayMode = item.OutputIOValueIsTime ? TimeDist.Time : TimeDist.Dist;
                                        action.DelayValue = item.OutputIOValue;
                                        action.ReverseTime = item.OutputIOTime;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.OutputIO_DN:
                                    {
                                        // Same field mapping as the delayed output, but the value
                                        // is an ahead amount before the segment end.
                                        MotionControllerBase.LinerEndAheadOutput action = new MotionControllerBase.LinerEndAheadOutput();
                                        action.IO = item.OutputIO;
                                        action.Status = item.OutputIOState;
                                        action.AheadMode = item.OutputIOValueIsTime ? TimeDist.Time : TimeDist.Dist;
                                        action.AheadValue = item.OutputIOValue;
                                        action.ReverseTime = item.OutputIOTime;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.OutputIO_DZ:
                                    {
                                        // Sets no time-or-distance mode; only the value and the
                                        // reverse time are passed.
                                        MotionControllerBase.LinerEndDelayOutput action = new MotionControllerBase.LinerEndDelayOutput();
                                        action.IO = item.OutputIO;
                                        action.Status = item.OutputIOState;
                                        action.DelayValue = item.OutputIOValue;
                                        action.ReverseTime = item.OutputIOTime;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.PwmFreqOut:
                                    {
                                        // The PWM actions reuse the OutputIO fields. Here OutputIO
                                        // is the PWM channel.
                                        MotionControllerBase.LinerPWM action = new MotionControllerBase.LinerPWM();
                                        action.IO = item.OutputIO;
                                        action.Status = item.OutputIOState;
                                        action.ReverseTime = item.OutputIOTime;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.Pwm_DL:
                                    {
                                        // Same mapping as OutputIO_DL, sent as a PWM action.
                                        MotionControllerBase.LinerStartDelayPWM action = new MotionControllerBase.LinerStartDelayPWM();
                                        action.IO = item.OutputIO;
                                        action.Status = item.OutputIOState;
                                        action.DelayMode = item.OutputIOValueIsTime ? TimeDist.Time : TimeDist.Dist;
                                        action.DelayValue = item.OutputIOValue;
                                        action.ReverseTime = item.OutputIOTime;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.Pwm_DN:
                                    {
                                        // Same mapping as OutputIO_DN, sent as a PWM action.
                                        MotionControllerBase.LinerEndAheadPWM action = new MotionControllerBase.LinerEndAheadPWM();
                                        action.IO = item.OutputIO;
                                        action.Status = item.OutputIOState;
                                        action.AheadMode = item.OutputIOValueIsTime ? TimeDist.Time : TimeDist.Dist;
                                        action.AheadValue = item.OutputIOValue;
                                        action.ReverseTime = item.OutputIOTime;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.DaBind:
                                    {
                                        // OutputIO serves as the DA channel and OutputIOState as
                                        // the enable flag.
                                        MotionControllerBase.LinerDA action = new MotionControllerBase.LinerDA();
                                        action.Channel = item.OutputIO;
                                        action.Enable = item.OutputIOState;
                                        liner = action;
                                    }
                                    break;
                                case LinerActions.ChangeSpeed:
                                    {
                                        MotionControllerBase.LinerChangeSpeed action = new MotionControllerBase.LinerChangeSpeed();
                                        // For change-speed actions, Delay holds a percentage. A
                                        // value of 50 becomes a ratio of 0.5, and 150 becomes 1.5.
                                        action.Percent = item.Delay/100f;
                                        liner = action;
                                    }
                                    break;
                            }
                        }
                    }
                    // Each item is added in table order. The bool result is overwritten each time
                    // and not checked, so one failed add does not stop the rest.
                    result_bool = motion.LinerAdd(liner);
                }

                // Closing the block is what lets the controller run the queued segments. It is
                // called even if some adds failed.
                motion.LinerEnd(crd);

                // This waits one second after the list is closed before stopping the curve
                // display, so the display keeps recording the start of motion.
                Thread.Sleep(1000);
                // StopCurve has to run on the UI thread, hence the Invoke after the sleep.
                try
                {
                    // The tab may already be disposed when the worker finishes. In that case
                    // Invoke throws, and the exception is swallowed on purpose.
                    this.Invoke(new MethodInvoker(() =>
                    {
                        this.StopCurve();
                    }));


                }
                catch (Exception)
                {
                }
            });
        }

        /// <summary>
        /// Same coordinate check as Run. The pause request goes to the selected coordinate system
        /// only.
        /// </summary>
        void Pause()
        {
            MotionControllerBase motion = this.Motion;
            int crd = this.comboBox_crd.SelectedIndex;
            if (crd < 0 || crd >= motion.LinerFeature.CoordinateNum)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_8", "插补坐标系号错误!"));
                return;
            }

            MotionControllerResult result = MotionControllerResult.FunctionIsNoSupported;
            // The result is kept in a local but not shown to the user, unlike in Run.
            result = motion.LinerPause(crd);
        }

        /// <summary>
        /// Same coordinate check as Run and Pause.
        /// </summary>
        void Stop()
        {
            MotionControllerBase motion = this.Motion;
            int crd = this.comboBox_crd.SelectedIndex;
            if (crd < 0 || crd >= motion.LinerFeature.CoordinateNum)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_8", "插补坐标系号错误!"));
                return;
            }

            MotionControllerResult result = MotionControllerResult.FunctionIsNoSupported;
            // Stops the selected coordinate system. A later Run checks for the Stop buffer state
            // to decide whether to restart.
            result = motion.LinerStop(crd, true);
        }

        /// <summary>
        /// The Run, Pause and Stop buttons each call the matching method directly.
        /// </summary>
        private void button_run_Click(object sender, EventArgs e)
        {
            Run();
        }

        private void button_pause_Click(object sender, EventArgs e)
        {
            Pause();
        }

        private void button_stop_Click(object sender, EventArgs e)
        {
            Stop();
        }

        /// <summary>
        /// Command position is zeroed on every axis. Encoder position is zeroed only on axes that
        /// AxisIsServe reports.
        /// </summary>
        private void button_zero_Click(object sender, EventArgs e)
        {
            MotionControllerBase motion = this.Motion;
            if (motion == null)
                return;
            // Axes are numbered 0 to AxisNum - 1. The results of the two set calls are not
            // checked.
            for (int axis = 0; axis < motion.AxisFeature.AxisNum; axis++)
            {
                // The command position is zeroed before the servo check, so stepper-style axes
                // also get it.
                motion.SetPosition(axis, 0);
                // Axes without a servo skip the encoder reset.
                if (!motion.AxisIsServe(axis))
                    continue;
                motion.SetEncoderPosition(axis, 0);
            }
        }
        /// <summary>
        /// Needs no coordinate system. It goes to the controller as a whole.
        /// </summary>
        private void button_emg_stop_Click(object sender, EventArgs e)
        {
            MotionControllerBase motion = this.Motion;
            if (motion == null)
                return;
            motion.EmgStop();
        }


        /// <summary>
        /// Each curve checkbox opens its window when checked and closes it when unchecked. The
        /// windows are managed by the base class.
        /// </summary>
        private void checkBox_curve_speed_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_curve_speed.Checked)
            {
                // The speed curve is told whether DA binding is available so it can include that
                // channel.
                ShowCurveSpeedForm(this.Motion.LinerFeature.LinerBufferActionsHas(LinerActions.DaBind));
            }
            else
            {
                CloseCurveSpeedForm();
            }
        }

        /// <summary>
        /// Same open and close pattern for the position curve.
        /// </summary>
        private void checkBox_curve_position_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_curve_position.Checked)
            {
                ShowCurvePositionForm();
            }
            else
            {
                CloseCurvePositionForm();
            }
        }

        /// <summary>
        /// Same open and close pattern for the path curve.
        /// </summary>
        private void checkBox_curve_path_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_curve_path.Checked)
            {
                ShowCurvePathForm();
            }
            else
            {
                CloseCurvePathForm();
            }
        }

        /// <summary>
        /// This checkbox is hidden by InitUI when tracing is not supported.
        /// </summary>
        private void checkBox_tracefile_CheckedChanged(object sender, EventArgs e)
        {
            if (this.checkBox_tracefile.Checked)
            {
                ShowTraceFileForm();
            }
            else
            {
                CloseTraceFileForm();
            }
        }

        /// <summary>
        /// Only one refresh thread may run at a time; a second call returns while _IsAutoRefresh is
        /// set. Both flags are reset when the loop exits, so the thread can be started again later.
        /// </summary>
        private void RunAutoRefresh()
        {
            if (_IsAutoRefresh)
                return;
            if (this.Motion == null)
                return;
            // Both flags are set on the calling thread before Start, so an immediate second call
            // already sees _IsAutoRefresh and returns.
            _IsAutoRefresh = true;
            _IsAutoRefreshEnd = false;
            _AutoRefreshThread = new Thread( () =>
            {
                // This is a short delay before the first poll so the tab finishes loading first.
                Thread.Sleep(100);
                RunAutoRefreshHandler();
                // These run after the loop exits for any reason, including disposal. That lets
                // StopAutoRefresh finish and a later RunAutoRefresh start again.
                _IsAutoRefresh = false;
                _IsAutoRefreshEnd = true;
            });
            // The thread is a background thread, so it does not keep the process alive if the tab
            // is never closed normally.
            _AutoRefreshThread.IsBackground = true;
            _AutoRefreshThread.Start();
            
        }

        /// <summary>
        /// This clears the run flag, then waits until the loop has really exited. Messages are
        /// pumped while waiting because the loop calls Invoke on this form; blocking the UI thread
        /// without pumping would leave that Invoke waiting forever.
        /// </summary>
        private void StopAutoRefresh()
        {
            // The loop checks this flag only at the top of each pass. Exit can wait for up to
            // three controller reads plus a 100 ms sleep.
            _IsAutoRefresh = false;


            // Each wait step is 100 ms, so stopping usually takes one or two steps.
            while (!_IsAutoRefreshEnd)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// This polls buffer state, remaining segments and current mark roughly every 100 ms. It
        /// exits when the form is disposed or _IsAutoRefresh is cleared. While the manager is
        /// frozen, the controller is disconnected or the tab is hidden, it idles without touching
        /// the controller.
        /// </summary>
        private void RunAutoRefreshHandler()
        {
            while (true)
            {
                // Checked before anything else so a disposed form is never Invoked on.
                if (this.IsDisposed)
                {
                    return;
                }

                if (!_IsAutoRefresh)
                {
                    return;
                }

                // While the manager is frozen, the loop waits 100 ms per pass without reading the
                // combo box or the controller.
                if (MotionControllerContext.Manager.IsFreeze)
                {
                    Thread.Sleep(100);
                    continue;
                }

                MotionControllerBase motion = this.Motion;
                // A disconnected controller is skipped the same way, and polling resumes once
                // IsConnected becomes true again.
                if (motion == null || motion.IsConnected == false)
                {
                    Thread.Sleep(100);
                    continue;
                }

                // Checked after the connection check. A hidden tab therefore costs one flag test
                // and a sleep per pass.
                if (_IsAutoRefreshPause)
                {
                    Thread.Sleep(100);
                    continue;
                }

                // The combo box is read through Invoke because this runs off the UI thread. If
                // Invoke fails, crd stays 0 and coordinate system 0 is polled.
                int crd = 0;
                try
                {
                    this.Invoke(new MethodInvoker( () =>
                    {
                        // Invoke is synchronous, so crd holds the UI value once Invoke returns.
                        crd = comboBox_crd.SelectedIndex;
                    }));
                }
                catch(Exception)
                {
                    
                }

                // An index of -1 means no coordinate system is selected, for example when the
                // controller reports none.
                if (crd < 0)
                {
                    Thread.Sleep(100);
                    continue;
                }

                // The initial value is replaced by each of the three reads below.
                MotionControllerResult result = MotionControllerResult.FunctionIsNoSupported;

                LinerBufferStates bufferstate = LinerBufferStates.All;
                // LinerGetBufferState fills bufferstate through ref. It is converted to text on
                // the UI thread.
                result = motion.LinerGetBufferState(crd, ref bufferstate);
                // The three readings are independent. A failed read leaves that text box showing
                // its previous value.
                if (result == MotionControllerResult.Success)
                {
                    try
                    {
                        this.Invoke(new MethodInvoker( () =>
                        {
                            // The lambda captures bufferstate, already set by the read above, and
                            // formats it with LinerBufferStateToString.
                            this.textBox_state.Text = MotionControllerBase.LinerBufferStateToString(bufferstate);
                        }));
                    }
                    catch (Exception)
                    {

                    }

                }

                int remainnum = 0;
                // The number of segments still waiting in the controller buffer for this
                // coordinate system.
                result = motion.LinerGetRemainBuffer(crd, ref remainnum);
                if (result == MotionControllerResult.Success)
                {
                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            this.textBox_remainnum.Text = remainnum.ToString();
                        }));
                    }
                    catch (Exception)
                    {

                    }
                }

                int mark = 0;
                // The current mark reported for this coordinate system, shown as a plain integer.
                result = motion.LinerGetCurrentMark(crd, ref mark);
                if (result == MotionControllerResult.Success)
                {
                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            this.textBox_currentmark.Text = mark.ToString();
                        }));
                    }
                    catch (Exception)
                    {

                    }
                }

                // One pass does three reads and then waits 100 ms, so the refresh rate is somewhat
                // under ten per second.
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// Pausing only makes the loop skip polling; the thread keeps running. Resuming takes
        /// effect within about 100 ms.
        /// </summary>
        private void ResumeAutoRefresh()
        {
            // Called when the tab becomes current again.
            _IsAutoRefreshPause = false;
        }

        private void PauseAutoRefresh()
        {
            // Called when another tab becomes current.
            _IsAutoRefreshPause = true;
        }

        /// <summary>
        /// Serializable list of segments and actions. It is saved to continuous.config under the
        /// settings path when the tab closes.
        /// </summary>
        [Serializable]
        public class ContinuousConfig : ConfigBase
        {
            /// <summary>
            /// A typed wrapper over CollectionBase. Its InnerList is the list that gets serialized.
            /// </summary>
            [Serializable]
            public class ContinuousCollection : CollectionBase
            {
                /// <summary>
                /// The "as" cast yields null for any stored object that is not a ContinuousItem.
                /// </summary>
                public ContinuousItem this[int index]
                {
                    get
                    {
                        // An index outside 0 to Count - 1 throws ArgumentOutOfRangeException from
                        // the inner list.
                        return this.InnerList[index] as ContinuousItem;
                    }
                }

                /// <summary>
                /// No duplicate check. The same reference added twice appears as two rows.
                /// </summary>
                public void Add(ContinuousItem item)
                {
                    this.InnerList.Add(item);
                }

                public void Remove(ContinuousItem item)
                {
                    // ArrayList.Remove drops the first match and does nothing when the item is
                    // absent. ContinuousItem does not override Equals, so matching is by
                    // reference.
                    this.InnerList.Remove(item);
                }
            }

            /// <summary>
            /// One row of the list. Type selects a motion segment; when Type is Action, the Action
            /// field selects the IO, PWM, DA, delay or speed action instead. Fields not used by the
            /// chosen kind are kept but ignored.
            /// </summary>
            [Serializable]
            public class ContinuousItem
            {
                /// <summary>
                /// New items start as a line segment.
                /// </summary>
                private LinerTypes _Type = LinerTypes.Line;
                /// <summary>
                /// Axis numbers for every segment type except Move. EndPos is filled in the same
                /// order.
                /// </summary>
                private List<int> _AxisList = new List<int>();

                /// <summary>
                /// End coordinates, one per entry in AxisList.
                /// </summary>
                private List<double> _EndPos = new List<double>();
                /// <summary>
                /// The centre for Arc and the passed-through point for Arc23Point. Other types do
                /// not use it.
                /// </summary>
                private List<double> _MidPos = new List<double>();
                /// <summary>
                /// True means absolute positioning. GetPosModeString shows the matching label.
                /// </summary>
                private bool _IsAbs = true;
                private double _Radius = 0;
                /// <summary>
                /// Direction for Arc and ArcRadius. Run does not pass it for the three-point arc.
                /// </summary>
                private bool _CCW = true;
                /// <summary>
                /// Passed to every arc type as Circle and shown in the grid.
                /// </summary>
                private int _Circle = 0;

                /// <summary>
                /// These three fields are used only by Move segments.
                /// </summary>
                private int _MoveAxisIndex = 0;
                private double _MovePos = 0;
                private bool _MoveIsBlock = false;

                /// <summary>
                /// When false, Run leaves the segment profile null and the five speed fields below
                /// are ignored.
                /// </summary>
                private bool _SpeedEnabled = false;
                private double _StartSpeed = 0;
                private double _Speed = 0;
                private double _EndSpeed = 0;
                private double _Acc = 0;
                private double _Dec = 0;
                
                /// <summary>
                /// Used only when Type is Action. None produces an empty type text and no
                /// parameters.
                /// </summary>
                private LinerActions _Action = LinerActions.None;
                /// <summary>
                /// For delay actions this holds the time. For ChangeSpeed actions it holds the
                /// speed percentage.
                /// </summary>
                private double _Delay = 0d;

                /// <summary>
                /// These three fields are used only by the InputIO action.
                /// </summary>
                private int _InputIO = 0;
                private bool _InputIOState = false;
                private double _InputIOTimeOut = 0;

                /// <summary>
                /// For PWM actions this holds the channel, and for DaBind the DA channel.
                /// </summary>
                private int _OutputIO = 0;
                /// <summary>
                /// Output level for IO actions, on/off for PWM, and enable for DaBind.
                /// </summary>
                private bool _OutputIOState = false;
                /// <summary>
                /// When true, OutputIOValue is a time; when false, it is a distance.
                /// </summary>
                private bool _OutputIOValueIsTime = false;
                /// <summary>
                /// The delay or ahead amount for the delayed and ahead output and PWM actions.
                /// </summary>
                private double _OutputIOValue = 0;
                /// <summary>
                /// Passed to the controller as ReverseTime on the output and PWM actions.
                /// </summary>
                private double _OutputIOTime = 0;

                public LinerTypes Type
                {
                    get { return _Type; }
                    set { _Type = value; }
                }

                /// <summary>
                /// Read-only reference; callers fill or clear the returned list in place.
                /// </summary>
                public List<int> AxisList
                {
                    get { return _AxisList; }
                }

                /// <summary>
                /// Read-only reference, kept in step with AxisList by the code that fills it.
                /// </summary>
                public List<double> EndPos
                {
                    get { return _EndPos; }
                }
                /// <summary>
                /// Read-only reference like AxisList and EndPos.
                /// </summary>
                public List<double> MidPos
                {
                    get { return _MidPos; }
                }
                public bool IsAbs
                {
                    get { return _IsAbs; }
                    set { _IsAbs = value; }
                }
                public double Radius
                {
                    get { return _Radius; }
                    set { _Radius = value; }
                }
                public bool CCW
                {
                    get { return _CCW; }
                    set { _CCW = value; }
                }
                public int Circle
                {
                    get { return _Circle; }
                    set { _Circle = value; }
                }


                public int MoveAxisIndex
                {
                    get { return _MoveAxisIndex; }
                    set { _MoveAxisIndex = value; }
                }
                public double MovePos
                {
                    get { return _MovePos; }
                    set { _MovePos = value; }
                }
                public bool MoveIsBlock
                {
                    get { return _MoveIsBlock; }
                    set { _MoveIsBlock = value; }
                }

                /// <summary>
                /// Run checks this before building a per-segment profile from the five values
                /// below.
                /// </summary>
                public bool SpeedEnabled
                {
                    get { return _SpeedEnabled; }
                    set { _SpeedEnabled = value; }
                }
                public double StartSpeed
                {
                    get { return _StartSpeed; }
                    set { _StartSpeed = value; }
                }
                public double Speed
                {
                    get { return _Speed; }
                    set { _Speed = value; }
                }
                public double EndSpeed
                {
                    get { return _EndSpeed; }
                    set { _EndSpeed = value; }
                }
                public double Acc
                {
                    get { return _Acc; }
                    set { _Acc = value; }
                }
                public double Dec
                {
                    get { return _Dec; }
                    set { _Dec = value; }
                }


                public LinerActions Action
                {
                    get { return _Action; }
                    set { _Action = value; }
                }
                /// <summary>
                /// Shared by Delay, where it is a time, and ChangeSpeed, where it is a percentage.
                /// </summary>
                public double Delay
                {
                    get { return _Delay; }
                    set { _Delay = value; }
                }


                public int InputIO
                {
                    get { return _InputIO; }
                    set { _InputIO = value; }
                }
                public bool InputIOState
                {
                    get { return _InputIOState; }
                    set { _InputIOState = value; }
                }
                public double InputIOTimeOut
                {
                    get { return _InputIOTimeOut; }
                    set { _InputIOTimeOut = value; }
                }

                public int OutputIO
                {
                    get { return _OutputIO; }
                    set { _OutputIO = value; }
                }
                public bool OutputIOState
                {
                    get { return _OutputIOState; }
                    set { _OutputIOState = value; }
                }
                /// <summary>
                /// Chooses TimeDist.Time or TimeDist.Dist in Run and the matching label in
                /// GetParamString.
                /// </summary>
                public bool OutputIOValueIsTime
                {
                    get { return _OutputIOValueIsTime; }
                    set { _OutputIOValueIsTime = value; }
                }
                public double OutputIOValue
                {
                    get { return _OutputIOValue; }
                    set { _OutputIOValue = value; }
                }
                public double OutputIOTime
                {
                    get { return _OutputIOTime; }
                    set { _OutputIOTime = value; }
                }


                /// <summary>
                /// Returns an empty string for an action item whose Action is None.
                /// </summary>
                public string GetTypeString()
                {
                    // Motion segments are named by type. Action items are named by their action.
                    if (_Type != LinerTypes.Action)
                        return MotionControllerBase.LinerTypeToString(_Type);
                    else if (_Action != LinerActions.None)
                        return MotionControllerBase.LinerActionToString(_Action);
                    else
                        return "";
                }

                /// <summary>
                /// Only motion segments have a positioning mode. Actions give an empty string so
                /// their grid cell stays blank.
                /// </summary>
                public string GetPosModeString()
                {
                    if (_Type != LinerTypes.Action)
                        return _IsAbs ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_10", "绝对定位") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_11", "相对定位");
                    else
                        return "";
                }

                /// <summary>
                /// Builds the text for the grid's parameter column. Each part ends with a space, so
                /// parts can be appended in any order.
                /// </summary>
                public string GetParamString()
                {
                    StringBuilder sb = new StringBuilder();

                    if (_Type != LinerTypes.Action)
                    {
                        // Move segments address a single axis, so they show the axis index and
                        // position instead of the axis and end-point lists.
                        if (_Type != LinerTypes.Move)
                        {
                            sb.Append(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_12", "轴["));
                            for (int i = 0; i < _AxisList.Count; i++)
                            {
                                // Every value is followed by a comma, including the last one. For
                                // example, axes 0 and 1 display as "[0,1,]".
                                sb.AppendFormat("{0},", _AxisList[i]);
                            }
                            // Lists close with a bracket and a space, so axes 0 and 1 with end 10,
                            // 20 read as the axis list, then the end list "[10,20,]".
                            sb.Append("] ");

                            sb.Append(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_13", "终点:["));
                            for (int i = 0; i < _EndPos.Count; i++)
                            {
                                sb.AppendFormat("{0},", _EndPos[i]);
                            }
                            sb.Append("] ");
                        }
                        else
                        {
                            // A Move shows axis, end point and blocking mode in place of the
                            // lists.
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_14", "轴:{0} "), _MoveAxisIndex);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_15", "终点:{0} "), _MovePos);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_16", "模式:{0} "), _MoveIsBlock ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_17", "阻塞") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_18", "非阻塞"));
                        }

                        // Adds type-specific details after the common part. Line, Move and Ellipse
                        // add nothing more here.
                        switch (_Type)
                        {
                            case LinerTypes.Line:
                                break;
                            case LinerTypes.Arc:
                                {
                                    // Arc shows MidPos under its centre label, then direction and
                                    // turn count.
                                    sb.Append(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_19", "圆心:["));
                                    for (int i = 0; i < _MidPos.Count; i++)
                                    {
                                        sb.AppendFormat("{0},", _MidPos[i]);
                                    }
                                    sb.Append("] ");

                                    sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_20", "方向:{0} "), _CCW ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_21", "逆时针") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_22", "顺时针"));
                                    sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_23", "圈数:{0} "), _Circle);
                                }
                                break;
                            case LinerTypes.ArcRadius:
                                {
                                    // ArcRadius shows the radius in place of a centre point.
                                    sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_24", "半径:{0} "), _Radius);
                                    sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_20", "方向:{0} "), _CCW ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_21", "逆时针") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_22", "顺时针"));
                                    sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_23", "圈数:{0} "), _Circle);
                                }
                                break;
                            case LinerTypes.Arc23Point:
                                {
                                    // The three-point arc shows MidPos under its middle-point
                                    // label and has no direction.
                                    sb.Append(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_25", "中间:["));
                                    for (int i = 0; i < _MidPos.Count; i++)
                                    {
                                        sb.AppendFormat("{0},", _MidPos[i]);
                                    }
                                    sb.Append("] ");

                                    sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_23", "圈数:{0} "), _Circle);
                                }
                                break;

                            case LinerTypes.Move:
                                break;
                            case LinerTypes.Ellipse:
                                break;
                        }

                        // Per-segment speeds are listed only when they are enabled, matching what
                        // Run sends.
                        if (_SpeedEnabled)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_26", "起始速度:{0} "), _StartSpeed);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_27", "插补速度:{0} "), _Speed);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_28", "结束速度:{0} "), _EndSpeed);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_29", "加速时间:{0} "), _Acc);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_30", "减速时间:{0} "), _Dec);
                        }
                    }
                    else if (_Action != LinerActions.None)
                    {
                        // Actions are matched one by one. An action with no branch below produces
                        // an empty string.
                        if (_Action == LinerActions.Delay)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_31", "时间:{0}"), _Delay);
                        }
                        else if (_Action == LinerActions.InputIO)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_32", "输入IO:{0} "), _InputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _InputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_34", "高电平") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_35", "低电平"));
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_36", "超时时间:{0} "), _InputIOTimeOut);
                        }
                        else if (_Action == LinerActions.OutputIO_DL)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_37", "输出IO:{0} "), _OutputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_34", "高电平") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_35", "低电平"));
                            // The first placeholder takes the time-or-distance label and the
                            // second the value.
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_38", "滞后值:{0},{1} "), _OutputIOValueIsTime ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_39", "时间") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_40", "距离"), _OutputIOValue);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_41", "翻转时间:{0} "), _OutputIOTime);
                        }
                        else if (_Action == LinerActions.OutputIO_DN)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_37", "输出IO:{0} "), _OutputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_34", "高电平") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_35", "低电平"));
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_42", "提前值:{0},{1} "), _OutputIOValueIsTime ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_39", "时间") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_40", "距离"), _OutputIOValue);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_41", "翻转时间:{0} "), _OutputIOTime);
                        }
                        else if (_Action == LinerActions.OutputIO_DZ)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_37", "输出IO:{0} "), _OutputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_34", "高电平") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_35", "低电平"));
                            // Only the value is shown, under a time label, because this action has
                            // no time-or-distance choice.
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_43", "滞后时间:{0} "), _OutputIOValue);
                        }
                        else if (_Action == LinerActions.OutputIO_Dynamic)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_37", "输出IO:{0} "), _OutputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_34", "高电平") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_35", "低电平"));
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_41", "翻转时间:{0} "), _OutputIOTime);
                        }
                        else if (_Action == LinerActions.Pwm_DL)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_44", "PWM通道:{0} "), _OutputIO);
                            // PWM and DA states use a different pair of labels from the IO
                            // actions.
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_45", "打开") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_46", "关闭"));
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_38", "滞后值:{0},{1} "), _OutputIOValueIsTime ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_39", "时间") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_40", "距离"), _OutputIOValue);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_41", "翻转时间:{0} "), _OutputIOTime);
                        }
                        else if (_Action == LinerActions.Pwm_DN)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_44", "PWM通道:{0} "), _OutputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_45", "打开") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_46", "关闭"));
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_42", "提前值:{0},{1} "), _OutputIOValueIsTime ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_39", "时间") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_40", "距离"), _OutputIOValue);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_41", "翻转时间:{0} "), _OutputIOTime);
                        }
                        else if (_Action == LinerActions.PwmFreqOut)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_44", "PWM通道:{0} "), _OutputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_45", "打开") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_46", "关闭"));
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_41", "翻转时间:{0} "), _OutputIOTime);
                        }
                        else if (_Action == LinerActions.DaBind)
                        {
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_47", "DA通道:{0} "), _OutputIO);
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_33", "状态:{0} "), _OutputIOState ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_45", "打开") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_46", "关闭"));
                        }
                        else if (_Action == LinerActions.ChangeSpeed)
                        {
                            // The ratio is shown as the stored percentage; for example, 80
                            // displays as "80%".
                            sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestContinuousForm_48", "比率:{0}% "), _Delay);
                        }
                    }

                    return sb.ToString();
                }
            }

            /// <summary>
            /// Getter only. The collection is edited in place and never replaced.
            /// </summary>
            public ContinuousCollection Items
            {
                get { return _Items; }
            }

            public override bool Save()
            {
                // Save and Load both use the file name continuous.config through
                // MotionContext.GetSetPath.
                return base.Save(MotionContext.GetSetPath("continuous.config"));
            }

            /// <summary>
            /// Falls back to an empty configuration when the file is missing or does not load as a
            /// ContinuousConfig.
            /// </summary>
            public static ContinuousConfig Load()
            {
                // The "as" cast gives null for a file that holds some other config type, and that
                // also triggers the fallback below.
                ContinuousConfig config = ConfigBase.Load(MotionContext.GetSetPath("continuous.config")) as ContinuousConfig;
                if (config == null)
                {
                    config = new ContinuousConfig();
                }
                return config;
            }

            /// <summary>
            /// Initialised here, so a fresh config has an empty but non-null list.
            /// </summary>
            private ContinuousCollection _Items = new ContinuousCollection();

            /// <summary>
            /// A public parameterless constructor, used by Load to create the fallback config.
            /// </summary>
            public ContinuousConfig()
            {

            }
        }
    }
}
