/*
 * Builds a read-only grid listing the process-data variables of every slave in a device, each with
 * its slave, name, direction, bit offset and bit size. SetDevice stores the device through the
 * base class, then builds a new DataTable and binds it to the grid, so rows from an earlier device
 * are never kept. A null device still gets a table with headers and no rows.
 */
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// 过程数据映像: every variable of every slave with its offset in the input or output image.
    /// </summary>
    public class MasterProcessDataImageTabControl : MasterTabPageControl
    {
        private DataGridView dataGridView1;

        public MasterProcessDataImageTabControl()
        {
            InitializeComponent();
        }

        internal override void SetDevice(EcDevice dev)
        {
            base.SetDevice(dev);
            // A new table is built on each call instead of clearing the bound one; setting
            // DataSource replaces the previous columns and rows together.
            DataTable table = new DataTable();
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl_1", "从站"));
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl_2", "变量"));
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl_3", "方向"));
            // Offset and size columns are typed uint, so the bound grid compares them as numbers
            // rather than as text.
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl_4", "偏移(bit)"), typeof(uint));
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl_5", "大小(bit)"), typeof(uint));
            if (dev != null)
            {
                foreach (EcSlave slave in dev.Slaves)
                {
                    foreach (EcSlaveCfgVariables.Variable var in slave.VariablesData.Variables)
                    {
                        // Alignment padding entries are left out, so the listed offsets can have
                        // gaps between them.
                        if (var.IsAlignmentEntry) continue;
                        // The slave cell reads "[address] name", for example address 1001 and name
                        // "Drive" give "[1001] Drive"; IsOutput chooses between the output and
                        // input text.
                        table.Rows.Add(string.Format("[{0}] {1}", slave.Address, slave.DisplayName), var.Name, var.IsOutput ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl_6", "输出") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Master.MasterProcessDataImageTabControl_7", "输入"), var.Offset, var.Size);
                    }
                }
            }
            dataGridView1.DataSource = table;
        }

        /// <summary>
        /// The grid fills the page, is read-only and allows no added or deleted rows.
        /// </summary>
        private void InitializeComponent()
        {
            this.dataGridView1 = new DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            this.dataGridView1.Dock = DockStyle.Fill;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.BackgroundColor = Color.White;
            this.dataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            this.Controls.Add(this.dataGridView1);
            this.Name = "MasterProcessDataImageTabControl";
            this.Size = new Size(600, 400);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
