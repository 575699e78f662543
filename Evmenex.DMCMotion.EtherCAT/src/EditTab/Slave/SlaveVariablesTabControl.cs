/*
 * Lists the slave's process variables in a read-only grid. Each SetSlave builds a new DataTable
 * with one row per non-alignment variable and binds it to the grid, replacing the previous slave's
 * rows. With no slave, only the column headers remain.
 */
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// 从站变量: the process variables of the assigned PDOs with their bit offsets and sizes.
    /// </summary>
    public class SlaveVariablesTabControl : SlaveTabPageControl
    {
        private DataGridView dataGridView1;

        public SlaveVariablesTabControl()
        {
            InitializeComponent();
        }

        internal override void SetSlave(EcSlave slave)
        {
            base.SetSlave(slave);

            DataTable table = new DataTable();
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveVariablesTabControl_1", "名称"));
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveVariablesTabControl_2", "方向"));
            table.Columns.Add("PDO");
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveVariablesTabControl_3", "索引"));
            // Offset and size are typed as uint, so these two columns hold numbers rather than
            // text.
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveVariablesTabControl_4", "偏移(bit)"), typeof(uint));
            table.Columns.Add(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveVariablesTabControl_5", "大小(bit)"), typeof(uint));
            if (Slave != null)
            {
                foreach (EcSlaveCfgVariables.Variable var in Slave.VariablesData.Variables)
                {
                    if (var.IsAlignmentEntry) continue;
                    // Indexes are shown as four hex digits and the subindex as at least two
                    // decimal digits: entry 0x6041 with subindex 0 shows as 0x6041:00, and
                    // subindex 10 shows as 10, not 0A.
                    table.Rows.Add(var.Name, var.IsOutput ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveVariablesTabControl_6", "输出") : AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlaveVariablesTabControl_7", "输入"), string.Format("0x{0:X4}", var.PdoIndex),
                        string.Format("0x{0:X4}:{1:00}", var.PdoEntryIndex, var.PdoEntrySubIndex), var.Offset, var.Size);
                }
            }
            dataGridView1.DataSource = table;
        }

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
            this.dataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            this.Controls.Add(this.dataGridView1);
            this.Name = "SlaveVariablesTabControl";
            this.Size = new Size(600, 400);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
