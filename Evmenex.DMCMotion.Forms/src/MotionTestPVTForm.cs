/*
 * Provides a tab for building a table of time points with position, speed and percent values per
 * axis, previewing the resulting motion and running it on the controller. The constructor loads
 * the saved PVTConfig. OnTabLoad then calls InitUI, which creates one checkbox per PVT-capable
 * axis and fills the mode list, and InitTable, which builds the DataTable and grid columns from
 * that config. Grid edits go through DataDelayChanged, which fills empty cells and redraws the
 * preview after edits settle. Run loads one table per checked axis and starts a PvtMove.
 * OnTabClose writes the checkboxes, the mode and the rows back to pvt.config.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Resources;

using DY.Core.Configs;
using DY.Core.Forms;

using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Forms.Controls;
namespace Evmenex.DMCMotion.Forms
{
    public partial class MotionTestPVTForm : MotionTestTabFormBase
    {
        public MotionTestPVTForm(MotionControllerBase motion):base(motion)
        {
            InitializeComponent();

            // The config must be loaded here, before OnTabLoad, because InitUI and InitTable both
            // read _Config.
            _Config = PVTConfig.Load();

            // Each title is looked up by key, and the second argument is the text used when no
            // translation is found.
            this.pvtCurveViewControl1.Title = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_2", "位置时间曲线");
            this.pvtCurveViewControl2.Title = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_3", "速度时间曲线");
            this.pvtCurveViewControl3.Title = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_4", "加速度时间曲线");

            // These units match the scaling in PVTView, which converts controller milliseconds
            // into seconds, units per second and units per second squared.
            this.pvtCurveViewControl1.YUnit = "Unit";
            this.pvtCurveViewControl1.XUnit = "S";

            this.pvtCurveViewControl2.YUnit = "Unit/s";
            this.pvtCurveViewControl2.XUnit = "S";

            this.pvtCurveViewControl3.YUnit = "Unit/s^2";
            this.pvtCurveViewControl3.XUnit = "S";
        }

        /// <summary>
        /// The tab caption is localized and falls back to the given text.
        /// </summary>
        public override string TabText
        {
            get
            {
                return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_1", "PVT测试");
            }
        }

        private void MotionTestPVTForm_Load(object sender, EventArgs e)
        {

        }

        private void MotionTestPVTForm_FormClosing(object sender, FormClosingEventArgs e)
        {

        }



        protected override void OnTabLoad()
        {
            // The order matters. InitUI creates the axis checkboxes and InitTable creates the
            // Axis{n}_* grid columns, and LayoutTable needs both because it looks the columns up
            // by name.
            InitUI();
            InitTable();

            LayoutTable();

            // The state panel keeps polling the controller until OnTabClose stops it.
            motionAxisStatePanel1.AxisProperties = MotionControllerAxisProperty.Default;
            motionAxisStatePanel1.Start(Motion);



        }

        protected override void OnCurrentTabChanged()
        {
            // Polling pauses while another tab is in front and resumes when this tab becomes
            // current again.
            if (IsCurrentTab)
            {
                motionAxisStatePanel1.Resume();
            }
            else
            {
                motionAxisStatePanel1.Pause();
            }
        }

        protected override void OnTabClose()
        {
            // The panel is stopped before the early return, so it stops even when nothing is
            // saved.
            motionAxisStatePanel1.Stop();

            // _Table stays null when InitTable found no controller, and then the saved config is
            // left unchanged.
            if ((Motion == null)||(_Table == null)) return;

            //保存配置
            _Config.Checked.Clear();
            // The checked states are stored by checkbox position, not by axis number. InitUI reads
            // them back by the same index.
            foreach (CheckBox checkbox in flowLayoutPanel1.Controls)
            {
                _Config.Checked.Add(checkbox.Checked);
            }

            _Config.PVTMode = comboBox_mode.SelectedIndex;

            // num is the total axis count, so every saved row stores values for all axes, not only
            // the checked or PVT-capable ones.
            int num = Motion.AxisFeature.AxisNum;

            _Config.Datas.Clear();

            //保存数据

            for (int i = 0; i < _Table.Rows.Count; i++)
            {
                PVTConfig.DataItem dataitem = new PVTConfig.DataItem();

                DataRow row = _Table.Rows[i];

                // The direct casts expect every cell to hold a double. DataDelayChanged replaces
                // empty cells with defaults after each edit.
                dataitem.Time = (double)row["Time"];

                for (int k = 0; k < num; k++)
                {
                   
                    dataitem.Pos.Add((double)row[string.Format("Axis{0}_Pos", k)]);
                    dataitem.Speed.Add((double)row[string.Format("Axis{0}_Speed", k)]);

                    dataitem.Percent.Add((double)row[string.Format("Axis{0}_Percent", k)]);


                }


                _Config.Datas.Add(dataitem);
            }


            // The config is written to pvt.config under the path returned by
            // MotionContext.GetSetPath.
            _Config.Save();
        }

        

        //根据运动控制器初始化界面
        private void InitUI()
        {
            // InitUI returns at once without a controller, leaving the axis panel and the mode
            // list empty.
            MotionControllerBase motion = this.Motion;

            if (motion == null) return;

            // While this flag is set, the checkbox, mode and numeric handlers return at once, so
            // the setup below does not relayout or redraw partway through.
            _IsInitUI = true;

            //控制面板轴选择
            int axisnum = motion.AxisFeature.AxisNum;

            //曲线视图
            pvtCurveViewControl1.AxisNum = axisnum;
            pvtCurveViewControl2.AxisNum = axisnum;
            pvtCurveViewControl3.AxisNum = axisnum;

            pvtCurveViewControl1.ClearData();
            pvtCurveViewControl2.ClearData();
            pvtCurveViewControl3.ClearData();


            // Only axes for which AxisHasPVT is true get a checkbox.
            int axisnum_exist = 0;

            //计算已经支持pvt轴数
            for (int i = 0; i < axisnum; i++)
            {
                if (motion.AxisHasPVT(i))
                {
                    axisnum_exist++;
                }
            }

            // The panel is grown or shrunk to match, and existing checkboxes are kept. For
            // example, with 3 PVT axes and 1 existing checkbox, 2 are added. With 1 PVT axis and 3
            // checkboxes, the last 2 are removed.
            int axisnum_add = axisnum_exist - flowLayoutPanel1.Controls.Count;

            if (axisnum_add > 0)
            {
                for (int i = 0; i < axisnum_add; i++)
                {
                    CheckBox checkbox = new CheckBox();

                    // AutoSize is off so that the fixed width applies. The width is 50 px when the
                    // language is Chinese and 60 px otherwise.
                    checkbox.AutoSize = false;

                    if (MotionContext.IsLanguageCN)
                    {
                        checkbox.Width = 50;
                    }
                    else
                    {
                        checkbox.Width = 60;
                    }



                    // The saved state is read by loop index. A box past the end of the saved list
                    // starts unchecked.
                    if (i < _Config.Checked.Count)
                    {
                        checkbox.Checked = _Config.Checked[i];
                    }

                    // The handler is attached after Checked is set, so restoring the saved state
                    // does not fire it.
                    checkbox.CheckedChanged += new EventHandler(checkbox_CheckedChanged);

                    flowLayoutPanel1.Controls.Add(checkbox);
                }
            }
            else if (axisnum_add < 0)
            {
                axisnum_add = -axisnum_add;

                for (int i = 0; i < axisnum_add; i++)
                {
                    // Checkboxes are always removed from the end, so the remaining ones keep their
                    // index-to-axis mapping.
                    flowLayoutPanel1.Controls.RemoveAt(flowLayoutPanel1.Controls.Count - 1);
                }
            }

            // The checkbox at index i stands for the i-th axis with PVT support, given by
            // CheckBoxAxis, and the table columns Axis{n}_* use that axis number. LayoutTable,
            // PVTView and the Run and Stop buttons all rely on this mapping.
            for (int i = 0; i < flowLayoutPanel1.Controls.Count; i++)
            {
                var checkbox = flowLayoutPanel1.Controls[i] as CheckBox;

                checkbox.Text = MotionContext.GetAxisName(CheckBoxAxis(i));
            }

            // The panel is sized to end at the last checkbox, and the group box adds 30 px for its
            // frame. For example, a last checkbox Bottom of 52 gives a panel height of 52 and a
            // group height of 82.
            if (flowLayoutPanel1.Controls.Count > 0)
            {
                var checkbox = flowLayoutPanel1.Controls[flowLayoutPanel1.Controls.Count - 1] as CheckBox;
                flowLayoutPanel1.Height = checkbox.Bottom;
                axisSelGroup.Height = flowLayoutPanel1.Height + 30;
            }
            else
            {
                flowLayoutPanel1.Height = 30;
                axisSelGroup.Height = flowLayoutPanel1.Height + 30;
            }





            // panel3 fills the gap between the axis group and groupBox2, with a 2 px margin above
            // and a 5 px margin below.
            panel3.Top = axisSelGroup.Bottom + 2;

            panel3.Height = groupBox2.Top - panel3.Top - 5;


            // The index of each item is the mode code used by LayoutTable, PVTView and
            // button_run_Click: 0 PTT, 1 PVT, 2 PVTS, 3 PTS.
            comboBox_mode.Items.Add("PTT");
            comboBox_mode.Items.Add("PVT");
            comboBox_mode.Items.Add("PVTS");
            comboBox_mode.Items.Add("PTS");

            // A saved mode outside 0..3 falls back to PTT. For example, a saved value of 5 selects
            // index 0.
            if ((_Config.PVTMode >= 0) && (_Config.PVTMode < comboBox_mode.Items.Count))
            {
                comboBox_mode.SelectedIndex = _Config.PVTMode;
            }
            else
            {
                comboBox_mode.SelectedIndex = 0;
            }

            // The trace-file checkbox is shown only when the controller's trace feature reports
            // Enabled.
            checkBox_tracefile.Visible = (Motion.TraceFeature as MotionControllerBase.FeatureBase).Enabled;


            // The flag is cleared last, so the handlers react only to changes the user makes
            // afterwards.
            _IsInitUI = false;
        }

        private void checkbox_CheckedChanged(object sender, EventArgs e)
        {
            if (_IsInitUI) return;

            // A change to the axis selection shows or hides that axis's columns and redraws the
            // curves for the new set of axes.
            LayoutTable();

            PVTView();

        }
        


        private void panel1_SizeChanged(object sender, EventArgs e)
        {
            // The three curves share the panel height equally, with 5 px gaps between them. For
            // example, a panel 315 px tall gives (315 - 15) / 3 = 100 px per curve, and each
            // curve's Top is the previous curve's Bottom plus 5.
            pvtCurveViewControl1.Width = panel1.Width - 10;
            pvtCurveViewControl1.Height = (panel1.Height - 15) / 3;

            pvtCurveViewControl2.Top = pvtCurveViewControl1.Bottom + 5;
            pvtCurveViewControl2.Width = pvtCurveViewControl1.Width;
            pvtCurveViewControl2.Height = pvtCurveViewControl1.Height;

            pvtCurveViewControl3.Top = pvtCurveViewControl2.Bottom + 5;
            pvtCurveViewControl3.Width = pvtCurveViewControl2.Width;
            pvtCurveViewControl3.Height = pvtCurveViewControl2.Height;
        }

        private void InitTable()
        {
            // The DataTable columns and the grid columns are created in pairs. Each grid column's
            // Name and DataPropertyName equal the table column name, so binding connects them and
            // LayoutTable can find them by name.
            MotionControllerBase motion = this.Motion;

            if (motion == null) return;
            
            DataTable table = new DataTable();

            // _Table is set before the table is filled, so the other handlers see the same
            // instance from this point on.
            _Table = table;

            DataGridView datagridview = dataGridView1;

            int axisnum = motion.AxisFeature.AxisNum;
            
            {
                // Index is read-only and frozen. DataDelayChanged renumbers it from 1 after every
                // edit settles.
                var dc = new DataColumn("Index", typeof(int));
                table.Columns.Add(dc);

                DataGridViewColumn col = new DataGridViewTextBoxColumn();
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_5", "序号");
                col.Name = dc.ColumnName;
                col.DataPropertyName = dc.ColumnName;
                col.ReadOnly = true;
                col.Width = 50;
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
                col.Frozen = true;
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                col.DefaultCellStyle.BackColor = Color.LightGray;

                datagridview.Columns.Add(col);
            }

            {
                // Time is in seconds and is the second grid column. dataGridView1_CellValidating
                // picks it out by ColumnIndex 1, so it must stay in that position in the Columns
                // collection.
                var dc = new DataColumn("Time", typeof(double));
                table.Columns.Add(dc);

                DataGridViewColumn col = new DataGridViewTextBoxColumn();
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_6", "时间(s)");
                col.Name = dc.ColumnName;
                col.DataPropertyName = dc.ColumnName;

                col.Width = 80;
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
                col.Frozen = true;
                col.DefaultCellStyle.BackColor = Color.Gainsboro;
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

                datagridview.Columns.Add(col);
            }

            // Columns are built for every axis, PVT-capable or not. LayoutTable hides the ones
            // that no checkbox selects.
            for (int i = 0; i < axisnum; i++)
            {
                var dc = new DataColumn(string.Format("Axis{0}_Pos", i), typeof(double));
                table.Columns.Add(dc);

                var dc1 = new DataColumn(string.Format("Axis{0}_Speed", i), typeof(double));
                table.Columns.Add(dc1);

                var dc2 = new DataColumn(string.Format("Axis{0}_Percent", i), typeof(double));
                table.Columns.Add(dc2);

                DataGridViewColumn col = new DataGridViewTextBoxColumn();
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.HeaderText = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_7", "位置#{0}"), i);
                col.Name = dc.ColumnName;
                col.DataPropertyName = dc.ColumnName;
                col.MinimumWidth = 80;

                col.FillWeight = 100;
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                col.DefaultCellStyle.BackColor = Color.Gainsboro;
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

                datagridview.Columns.Add(col);

                DataGridViewColumn col1 = new DataGridViewTextBoxColumn();
                col1.SortMode = DataGridViewColumnSortMode.NotSortable;
                col1.HeaderText = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_8", "速度#{0}"), i);
                col1.Name = dc1.ColumnName;
                col1.DataPropertyName = dc1.ColumnName;
                col1.MinimumWidth = 80;

                col1.FillWeight = 100;
                col1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                col1.DefaultCellStyle.BackColor = Color.Gainsboro;

                col1.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

                datagridview.Columns.Add(col1);

                DataGridViewColumn col2 = new DataGridViewTextBoxColumn();
                col2.SortMode = DataGridViewColumnSortMode.NotSortable;
                col2.HeaderText = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_9", "百分比#{0}"), i);
                col2.Name = dc2.ColumnName;
                col2.DataPropertyName = dc2.ColumnName;
                col2.MinimumWidth = 80;
                col2.FillWeight = 100;
                col2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                col2.DefaultCellStyle.BackColor = Color.Gainsboro;

                col2.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

                datagridview.Columns.Add(col2);
            }

            for (int i = 0; i < _Config.Datas.Count; i++)
            {
                var dataitem = _Config.Datas[i];

                DataRow row = table.NewRow();

                // Index is numbered from 1.
                row["Index"] = i + 1;

                row["Time"] = dataitem.Time;
                for (int k = 0; k < axisnum; k++)
                {
                    // Only the Pos count is checked, and Speed and Percent are read at the same
                    // index. This relies on the three lists having the same length, which is how
                    // OnTabClose writes them.
                    if (k < dataitem.Pos.Count)
                    {
                        row[string.Format("Axis{0}_Pos", k)] = dataitem.Pos[k];
                        row[string.Format("Axis{0}_Speed", k)] = dataitem.Speed[k];
                        row[string.Format("Axis{0}_Percent", k)] = dataitem.Percent[k];
                    }
                    else
                    {
                        // An axis added after the rows were saved gets position 0, speed 0 and
                        // percent 1.
                        row[string.Format("Axis{0}_Pos", k)] = 0;
                        row[string.Format("Axis{0}_Speed", k)] = 0;
                        row[string.Format("Axis{0}_Percent", k)] = 1;
                    }
                }


                table.Rows.Add(row);
            }

            // Binding raises DataBindingComplete, which schedules the first preview through
            // DataDelayChanged.
            datagridview.DataSource = table;


            
        }

        private void LayoutTable()
        {

            // Column visibility comes from the checkbox and the mode, and the numeric boxes are
            // enabled only in PVTS mode. The numeric boxes are changed only inside the checked
            // branch, so with no axis checked they keep their previous state.
            DataGridView datagridview = dataGridView1;

            //根据轴选择情况调整表格行列
            for (int i = 0; i < flowLayoutPanel1.Controls.Count; i++)
            {
                var check = flowLayoutPanel1.Controls[i] as CheckBox;

                DataGridViewColumn col_pos = datagridview.Columns[string.Format("Axis{0}_Pos", CheckBoxAxis(i))];
                DataGridViewColumn col_speed = datagridview.Columns[string.Format("Axis{0}_Speed", CheckBoxAxis(i))];
                DataGridViewColumn col_percent = datagridview.Columns[string.Format("Axis{0}_Percent", CheckBoxAxis(i))];
                // All three columns follow the checkbox first, and then the mode switch below
                // hides the ones that mode does not use.
                col_pos.Visible = check.Checked;
                col_speed.Visible = check.Checked;
                col_percent.Visible = check.Checked;

                if (check.Checked)
                {
                    switch (this.comboBox_mode.SelectedIndex)
                    {
                        // PTT uses positions only. PVT adds speed. PVTS uses positions plus the
                        // two numeric start values. PTS adds percent.
                        case 0://PTT
                            col_speed.Visible = false;
                            col_percent.Visible = false;
                            numericUpDownEx1.Enabled = false;
                            numericUpDownEx2.Enabled = false;
                            break;
                        case 1:
                            col_speed.Visible = true;
                            col_percent.Visible = false;
                            numericUpDownEx1.Enabled = false;
                            numericUpDownEx2.Enabled = false;


                            break;
                        case 2:
                            col_speed.Visible = false;
                            col_percent.Visible = false;

                            numericUpDownEx1.Enabled = true;
                            numericUpDownEx2.Enabled = true;

                            break;
                        case 3:
                            col_speed.Visible = false;
                            col_percent.Visible = true;
                            numericUpDownEx1.Enabled = false;
                            numericUpDownEx2.Enabled = false;


                            break;

                    }
                }
            }
        }

        private void dataGridView1_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            
        }

        private void dataGridView1_RowsRemoved(object sender, DataGridViewRowsRemovedEventArgs e)
        {
            
        }

        private void dataGridView1_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            // Each binding pass runs the debounced refresh instead of redrawing at once.
            DataDelayChanged();
        }

        //数据表已经修改
        private bool _IsDataDelayChanged = false;
        /// <summary>
        /// The time of the most recent change. The worker in DataDelayChanged waits until this time
        /// is more than 300 ms in the past.
        /// </summary>
        private DateTime _DataDelayChangedTime = DateTime.Now;
        /// <summary>
        /// This debounces refreshes. Every call moves the timestamp forward, but only the first
        /// call starts a worker. The worker waits until calls have stopped for 300 ms and then
        /// fills empty cells and redraws on the UI thread. For example, calls at 0 ms and 200 ms
        /// give one refresh, about 500 to 600 ms after the first call.
        /// </summary>
        private void DataDelayChanged()
        {
            // An empty table starts no worker.
            if ((_Table == null)||(_Table.Rows.Count <= 0)) return;

            _DataDelayChangedTime = DateTime.Now;

            // A worker is already waiting and will pick up the newer timestamp.
            if (_IsDataDelayChanged)
            {
                return;
            }

            _IsDataDelayChanged = true;

            System.Threading.ThreadPool.QueueUserWorkItem(delegate(object state)
            {
                // The worker polls every 100 ms, so the refresh happens between 300 and about 400
                // ms after the last change.
                while (true)
                {
                    TimeSpan span = DateTime.Now - _DataDelayChangedTime;

                    if (span.TotalMilliseconds > 300)
                    {
                        break;
                    }

                    System.Threading.Thread.Sleep(100);
                }

                try
                {
                    // The table is bound to the grid, so it is updated through Invoke on the UI
                    // thread.
                    this.Invoke(new MethodInvoker(()=>
                        {
                           
                            for (int rowi = 0; rowi < _Table.Rows.Count; rowi++)
                            {
                                DataRow row = _Table.Rows[rowi];

                                row["Index"] = rowi + 1;

                                // An empty time gets a default. The first row gets 0, and any
                                // later row gets the previous row's time plus 1 s. For example, a
                                // previous time of 2.5 gives 3.5.
                                if (row["Time"] == System.DBNull.Value)
                                {
                                   double  value = 0d;

                                   if (_Table.Rows.Count > 1)
                                   {
                                       if (rowi > 0)
                                       {
                                            value = (double)_Table.Rows[rowi - 1]["Time"] + 1d;
                                       }
                                   }

                                   row["Time"] = value;
                                }

                                // Empty axis cells are filled for every axis with position 0,
                                // speed 0 and percent 100, so the direct casts elsewhere find a
                                // double in each cell.
                                int num = Motion.AxisFeature.AxisNum;
                                for (int i = 0; i < num; i++)
                                {
                                    if (row[string.Format("Axis{0}_Pos", i)] == DBNull.Value)
                                    {
                                        row[string.Format("Axis{0}_Pos", i)] = 0;
                                    }
                                    if (row[string.Format("Axis{0}_Speed", i)] == DBNull.Value)
                                    {
                                        row[string.Format("Axis{0}_Speed", i)] = 0;
                                    }
                                    if (row[string.Format("Axis{0}_Percent", i)] == DBNull.Value)
                                    {
                                        row[string.Format("Axis{0}_Percent", i)] = 100;
                                    }
                                }

                            }

                            PVTView();
                        }
                    ));
                }
                catch (Exception ex)
                {
                    ;
                }

                // Clearing the flag lets the next change start a new worker. button_run_Click
                // waits for this flag before it reads the table.
                _IsDataDelayChanged = false;


            });
        }

        private void dataGridView1_UserAddedRow(object sender, DataGridViewRowEventArgs e)
        {

        }

        private void dataGridView1_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Only the Time column, at index 1, is checked here. Other columns rely on the column
            // type when the value is committed.
            if (_Table == null) return;

            if (e.ColumnIndex == 1)
            {
                double value = 0d;

                try
                {
                    value = Convert.ToDouble(e.FormattedValue);
                }
                catch (Exception ex)
                {
                    return;
                }


                // Time must be strictly increasing. A typed value must be greater than the
                // previous row's time and less than the next row's time. A neighbour whose time is
                // still empty sets no bound. Text that does not parse as a number is passed through
                // without any check here.
                if (e.RowIndex > 0)
                {
                    // An empty previous time becomes a null double?, and a comparison with null is
                    // false.
                    double? lastvalue = _Table.Rows[e.RowIndex - 1]["Time"] as double?;

                    // For example, with a previous time of 1.0 and a next time of 3.0, a value of
                    // 2.0 passes, while 1.0 or 3.0 is rejected. Setting e.Cancel keeps the cell in
                    // edit mode so the user can type again.
                    if (value <= lastvalue)
                    {
                        e.Cancel = true;

                        MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_10", "时间必须按顺序设置!请重新输入"));

                        
                        return;
                    }
                }

                if (e.RowIndex < _Table.Rows.Count - 1)
                {
                    double? nextvalue = _Table.Rows[e.RowIndex + 1]["Time"] as double?;

                    if (value >= nextvalue)
                    {
                        e.Cancel = true;

                        MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_10", "时间必须按顺序设置!请重新输入"));

                        
                    }
                    else
                    {
                        ;


                    }
                }
                else
                {
                    ;
                }
            }

        }

        private void comboBox_mode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInitUI) return;

            // A mode change relayouts the columns and redraws the curves in the new mode.
            LayoutTable();

            PVTView();
        }

        /// <summary>
        /// The numeric values are used only by PVTS, but the preview is redrawn in every mode.
        /// </summary>
        private void numericUpDownEx1_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInitUI) return;

            PVTView();
        }

        private void numericUpDownEx2_ValueChanged(object sender, EventArgs e)
        {
            if (_IsInitUI) return;

            PVTView();
        }


        /// <summary>
        /// Clears the three curves and, for each checked axis, passes that axis's column data to
        /// the PVT helper for the selected mode. It then samples 1000 points of position, speed and
        /// acceleration between the first and last table time and appends them to the curves.
        /// </summary>
        private void PVTView()
        {
            if ((_Table == null)||(_Table.Rows.Count <= 0)) return;

            // The appends are batched between BeginAppend and EndAppend.
            pvtCurveViewControl1.BeginAppend();
            pvtCurveViewControl2.BeginAppend();
            pvtCurveViewControl3.BeginAppend();

            pvtCurveViewControl1.ClearData();
            pvtCurveViewControl2.ClearData();
            pvtCurveViewControl3.ClearData();

            List<int> indexes = new List<int> ();

            for (int i = 0; i < flowLayoutPanel1.Controls.Count; i++)
            {
                var check = flowLayoutPanel1.Controls[i] as CheckBox;

                if (check.Checked)
                {
                    indexes.Add(CheckBoxAxis(i));
                }
            }

            if (indexes.Count <= 0)
            {
                return;
            }

            // The sample arrays are shared by all axes and are overwritten by each get_PvtTable
            // call.
            int count = 1000;

            double[] intervals = new double[count];
            double[] poss = new double[count];

            double[] id = new double[count];
            double[] acc = new double[count];


            uint uinterval_begin = 0;
            uint uinterval_end = 0;

            int num =  _Table.Rows.Count;
            for (int i = 0; i < indexes.Count; i++)
            {
                int axis = indexes[i];

                switch (this.comboBox_mode.SelectedIndex)
                {
                    case 0://PTT
                        {

                            // Times are converted from seconds to whole milliseconds and positions
                            // are cut to integers. For example, 1.2345 s becomes 1234 and 10.7
                            // becomes 10.
                            uint[] times = new uint[num];
                            int[] vals = new int[num];

                            for (int k = 0; k < num; k++)
                            {
                                double time = (double)_Table.Rows[k]["Time"];
                                double value_pos = (double)_Table.Rows[k][string.Format("Axis{0}_Pos", axis)];

                                times[k] = (uint)(time * 1000d);
                                vals[k] = (int)value_pos;
                            }

                            // PTT takes the first absolute value followed by differences. For
                            // example, times 0, 1000 and 2500 ms give 0, 1000 and 1500, and
                            // positions 0, 100 and 50 give 0, 100 and -50.
                            uint[] ts = new uint[num];
                            int[] ds = new int[num];

                            ts[0] = times[0];
                            ds[0] = vals[0];

                            for (int k = 1; k < num; k++)
                            {
                                ts[k] = times[k] - times[k - 1];
                                ds[k] = vals[k] - vals[k - 1];
                            }

                            // The sampling span runs from the first to the last absolute time in
                            // milliseconds.
                            uinterval_begin = times[0];
                            uinterval_end = times[times.Length - 1];

                            try
                            {
                                PVT.PtTable((uint)num, ts, ds);
                                // The last argument passed to get_PvtTable is 1 for PTT, 0 for PVT
                                // and PVTS, and 2 for PTS.
                                PVT.get_PvtTable((uint)count, uinterval_begin, uinterval_end, intervals, poss, id, acc, 1);
                            }
                            catch (Exception ex)
                            {
                                ;
                            }

                          
                        }
                        break;
                    case 1://PVT
                        {
                            uint[] times = new uint[num];
                            int[] vals = new int[num];
                            double[] vel = new double[num];

                            for (int k = 0; k < num; k++)
                            {
                                double time = (double)_Table.Rows[k]["Time"];
                                double value_pos = (double)_Table.Rows[k][string.Format("Axis{0}_Pos", axis)];
                                double value_spd = (double)_Table.Rows[k][string.Format("Axis{0}_Speed", axis)];

                                times[k] = (uint)(time * 1000d);
                                vals[k] = (int)value_pos;
                                // The speed is converted from units per second to units per
                                // millisecond. For example, 500 becomes 0.5.
                                vel[k] = value_spd / 1000d;
                            }

                            uinterval_begin = times[0];
                            uinterval_end = times[times.Length - 1];

                            try
                            {
                                PVT.PvtTable((uint)num, times, vals, vel);
                                PVT.get_PvtTable((uint)count, uinterval_begin, uinterval_end, intervals, poss, id, acc, 0);
                            }
                            catch (Exception ex)
                            {
                                ;
                            }
                        }
                        break;
                    case 2://PVTS
                        {
                            double fristac = decimal.ToDouble(numericUpDownEx1.Value);
                            double fristdc = decimal.ToDouble(numericUpDownEx2.Value);
                            // Both start values are divided by 1000 for the millisecond-based
                            // helper. button_run_Click passes them to the controller unchanged.
                            fristac = fristac / 1000d;

                            fristdc = fristdc / 1000d;
                            uint[] times = new uint[num];
                            int[] vals = new int[num];

                            for (int k = 0; k < num; k++)
                            {
                                double time = (double)_Table.Rows[k]["Time"];
                                double value_pos = (double)_Table.Rows[k][string.Format("Axis{0}_Pos", axis)];

                                times[k] = (uint)(time * 1000d);
                                vals[k] = (int)value_pos;
                            }

                            uinterval_begin = times[0];
                            uinterval_end = times[times.Length - 1];

                            try
                            {
                                PVT.PvtTableComplete((uint)num, times, vals, fristac, fristdc);
                                PVT.get_PvtTable((uint)count, uinterval_begin, uinterval_end, intervals, poss, id, acc, 0);
                            }
                            catch (Exception ex)
                            {
                                ;
                            }
                        }
                        break;
                    case 3://PTS
                        {

                            uint[] times = new uint[num];
                            int[] vals = new int[num];
                            double[] ps = new double[num];

                            for (int k = 0; k < num; k++)
                            {
                                double time = (double)_Table.Rows[k]["Time"];
                                double value_pos = (double)_Table.Rows[k][string.Format("Axis{0}_Pos", axis)];
                                double value_spd = (double)_Table.Rows[k][string.Format("Axis{0}_Percent", axis)];

                                times[k] = (uint)(time * 1000d);
                                vals[k] = (int)value_pos;
                                // Percent values are passed unchanged.
                                ps[k] = value_spd;
                            }

                            uinterval_begin = times[0];
                            uinterval_end = times[times.Length - 1];

                            try
                            {
                                PVT.PvtTablePercent((uint)num, times, vals, ps);
                                PVT.get_PvtTable((uint)count, uinterval_begin, uinterval_end, intervals, poss, id, acc, 2);
                            }
                            catch (Exception ex)
                            {
                                ;
                            }
                        }
                        break;

                }

                for (int k = 0; k < count; k++)
                {
                    // Sample times are converted from milliseconds to seconds.
                    pvtCurveViewControl1.AppendData(axis, intervals[k] / 1000d, poss[k]);
                }

                for (int k = 0; k < count; k++)
                {
                    // The speed is converted from units per millisecond to units per second. For
                    // example, 0.5 becomes 500.
                    pvtCurveViewControl2.AppendData(axis, intervals[k] / 1000d, id[k] * 1000);
                }

                for (int k = 0; k < count; k++)
                {
                    // The acceleration is converted from units per ms² to units per s² by
                    // multiplying by 10^6. For example, 0.002 becomes 2000.
                    pvtCurveViewControl3.AppendData(axis, intervals[k] / 1000d, acc[k] * 1000*1000);
                }
            }

            pvtCurveViewControl1.EndAppend();
            pvtCurveViewControl2.EndAppend();
            pvtCurveViewControl3.EndAppend();
        }

        private void button_clear_Click(object sender, EventArgs e)
        {
            // This empties the bound table. The saved config still holds the old rows until the
            // tab is closed.
            _Table.Rows.Clear();
        }

        private void button_zero_Click(object sender, EventArgs e)
        {
            // Every axis of the controller is set to position 0, not only the checked ones.
            if (Motion == null) return;

            int num = Motion.AxisFeature.AxisNum;
            for (int i = 0; i < num; i++)
            {
                Motion.SetPosition(i, 0);
            }
        }

        private void button_run_Click(object sender, EventArgs e)
        {
            // This waits for the debounced worker so empty cells are filled before they are read.
            // DoEvents keeps the UI thread processing messages, so the worker's Invoke can run
            // while this loop waits.
            while (_IsDataDelayChanged)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(100);
            }

            List<int> axises=new List<int>();

            for (int i = 0; i < flowLayoutPanel1.Controls.Count; i++)
            {
                var check = flowLayoutPanel1.Controls[i] as CheckBox;

                if (check.Checked)
                {
                    axises.Add(CheckBoxAxis(i));
                }
            }

            if (axises.Count <= 0)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_11", "请选择至少一个轴!"));
                return;
            }

            int num =  _Table.Rows.Count;
            if (num <= 0)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_12", "请填入数据表!"));
                return;
            }

            DataRow row = _Table.Rows[0];
            double data = (double)row["Time"];

            // The first time point must be exactly 0 s.
            if (data != 0)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPVTForm_13", "数据表第一个时间必须为0!"));
                return;
            }

            MotionControllerResult result= MotionControllerResult.OK;

            // These values go to the controller unchanged. Only the preview divides them by 1000.
            double fristac = decimal.ToDouble(numericUpDownEx1.Value);
            double fristdc = decimal.ToDouble(numericUpDownEx2.Value);

            // Each checked axis gets its own table, loaded in the selected mode. A failed load is
            // reported and stops the run before PvtMove below.
            for (int i = 0; i < axises.Count; i++)
            {
                double[] times = new double[num];
                double[] poss = new double[num];

                double[] ids = new double[num];
                double[] ptss = new double[num];

                // All three values are collected in every mode, and the switch below passes only
                // the ones that mode uses. Times are passed in seconds as doubles, not converted
                // to milliseconds.
                for (int k = 0; k < num; k++)
                {
                    row = _Table.Rows[k];

                    double time = (double)row["Time"];

                    double pos = (double)row[string.Format("Axis{0}_Pos", axises[i])];
                    double speed = (double)row[string.Format("Axis{0}_Speed", axises[i])];
                    double percent = (double)row[string.Format("Axis{0}_Percent", axises[i])];

                    times[k] = time;
                    poss[k] = pos;
                    ids[k] = speed;
                    ptss[k] = percent;
                }

                switch (this.comboBox_mode.SelectedIndex)
                {
                    case 0://PTT
                        result = Motion.PttTable(axises[i], times, poss);
                        break;
                    case 1://PVT
                        result = Motion.PvtTable(axises[i], times, poss, ids);

                        break;
                    case 2://PVTS
                        result = Motion.PvtsTable(axises[i], times, poss, fristac, fristdc);

                        break;
                    case 3://PTS
                        result = Motion.PtsTable(axises[i], times,poss,ptss);

                        break;

                }

                if (result != MotionControllerResult.OK)
                {
                    MotionFormUtil.ShowResultDialog(result);
                    return;
                }
            }

            // Run stays disabled and the curve recording runs until the polling worker below finds
            // that all axes have stopped.
            button_run.Enabled = false;
            StartCurve();

            result = Motion.PvtMove(axises.ToArray());

            // The worker polls IsMoving for each run axis every 100 ms until none of them report
            // movement. It then waits 1 s and, on the UI thread, enables Run again and stops the
            // curve.
            System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback((obj)=>
                {
                    while (true)
                    {
                        bool ismoving=false;
                        for (int i = 0; i < axises.Count; i++)
                        {
                            bool b=false;
                            Motion.IsMoving(axises[i], ref b);

                            if (b)
                            {
                                ismoving = true;
                                break;
                            }
                        }

                        if (ismoving)
                        {
                            System.Threading.Thread.Sleep(100);
                        }
                        else
                        {
                            break;
                        }
                    }

                    System.Threading.Thread.Sleep(1000);

                    try
                    {
                        
                        this.Invoke(new MethodInvoker(() =>
                            {
                                button_run.Enabled = true;

                                this.StopCurve();
                            }
                        ));
                    }
                    catch (Exception ex)
                    {
                        ;
                    }
                }
            ));

        }

        private void button_stop_Click(object sender, EventArgs e)
        {
            // Only the axes that are checked now are stopped. Run is enabled again by the polling
            // worker once these axes report that they are no longer moving.
            List<int> axises = new List<int>();

            for (int i = 0; i < flowLayoutPanel1.Controls.Count; i++)
            {
                var check = flowLayoutPanel1.Controls[i] as CheckBox;

                if (check.Checked)
                {
                    axises.Add(CheckBoxAxis(i));
                }
            }


            for (int i = 0; i < axises.Count; i++)
            {
                Motion.Stop(axises[i], true);
            }
        }

        /// <summary>
        /// This and the three handlers below open their monitoring window when their checkbox is
        /// checked and close it when it is unchecked.
        /// </summary>
        private void checkBox_curve_speed_CheckedChanged(object sender, EventArgs e)
        {
            if (checkBox_curve_speed.Checked)
            {
                ShowCurveSpeedForm();
            }
            else
            {
                CloseCurveSpeedForm();
            }
        }

        private void checkBox_curve_position_CheckedChanged(object sender, EventArgs e)
        {
            if (checkBox_curve_position.Checked)
            {
                ShowCurvePositionForm();
            }
            else
            {
                CloseCurvePositionForm();
            }
        }

        private void checkBox_curve_path_CheckedChanged(object sender, EventArgs e)
        {
            if (checkBox_curve_path.Checked)
            {
                ShowCurvePathForm();
            }
            else
            {
                CloseCurvePathForm();
            }
        }

        private void checkBox_tracefile_CheckedChanged(object sender, EventArgs e)
        {
            if (checkBox_tracefile.Checked)
            {
                ShowTraceFileForm();
            }
            else
            {
               
                CloseTraceFileForm();
            }
        }

        /// <summary>
        /// The persisted tab state is stored in pvt.config. Checked holds checkbox states by
        /// position, PVTMode holds the mode list index, and Datas holds one DataItem per table row.
        /// </summary>
        [Serializable]
        public class PVTConfig : ConfigBase
        {
            private List<bool> _Checked = new List<bool>();

            public List<bool> Checked
            {
                get { return _Checked; }
            }

            private int _PVTMode = 0;

            public int PVTMode
            {
                get { return _PVTMode; }
                set { _PVTMode = value; }
            }

            /// <summary>
            /// One table row. Pos, Speed and Percent are indexed by axis number and have the same
            /// length when written by OnTabClose.
            /// </summary>
            [Serializable]
            public class DataItem
            {
                private double _Time = 0d;

                public double Time
                {
                    get { return _Time; }
                    set { _Time = value; }
                }


                private List<double> _Pos=new List<double> ();

                public List<double> Pos
                {
                    get { return _Pos; }
                }

                private List<double> _Speed = new List<double>();

                public List<double> Speed
                {
                    get { return _Speed; }
                }

                private List<double> _Percent = new List<double>();

                public List<double> Percent
                {
                    get { return _Percent; }
                }

            }


            private List<DataItem> _Datas = new List<DataItem>();

            public List<DataItem> Datas
            {
                get 
                {
                    // A null list is replaced on access, so callers never get null.
                    if (_Datas == null) _Datas = new List<DataItem>();
                    
                    return _Datas; 
                }
                
            }
           

            public override bool Save()
            {
                return Save(MotionContext.GetSetPath("pvt.config"));
            }


            public static PVTConfig Load()
            {
                // A load that does not produce a PVTConfig gives a new default config: mode 0 with
                // no rows and no checked states.
                PVTConfig config = Load(MotionContext.GetSetPath("pvt.config")) as PVTConfig;
                if (config == null)
                {
                    config = new PVTConfig();
                }

                return config;
            }

        }

        /// <summary>
        /// _Table stays null until InitTable runs with a controller. The handlers that can run
        /// before that point check for null.
        /// </summary>
        private DataTable _Table = null;

        private PVTConfig _Config = null;

        /// <summary>
        /// This flag is true only while InitUI runs.
        /// </summary>
        private bool _IsInitUI = false;

        /// <summary>
        /// Scans the controller's axes and returns the axis number of the index-th PVT-capable
        /// axis. For example, with PVT on axes 0, 2 and 3, index 1 gives axis 2. When there are
        /// fewer PVT-capable axes than the index requires, such as index 3 in that case, the index
        /// itself is returned.
        /// </summary>
        private int CheckBoxAxis(int index)
        {
            int n = 0;
            for (int i = 0; i < Motion.AxisFeature.AxisNum; i++)
            {
                if (Motion.AxisHasPVT(i))
                {
                    if (n == index) return i;
                    n++;
                }
            }
            return index;
        }
    }
}
