/*
 * Shows a slave's startup commands in a read-only grid and lets the user add, edit, delete and
 * reorder the CoE ones. SetSlave binds a slave and calls InitDataTable, which rebuilds a DataTable
 * from the CoE list and, when the slave supports them, the SoE, EoE and AoE lists. Each row keeps
 * its source command object in a hidden column. The button handlers change the slave's CoE data
 * through dialogs or CoeData calls and then rebuild the table. The selection handler enables the
 * buttons: only CoE commands can be edited, deleted or moved, and fixed ones cannot be edited or
 * deleted.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using DY.Core.Forms;

using Evmenex.DMCMotion.EtherCAT;
using Evmenex.DMCMotion.Util;
using EcEniEngine;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    public partial class SlaveInitCommandsTabControl : SlaveTabPageControl
    {
        /// <summary>
        /// Grid row to reselect after InitDataTable rebuilds the table. It keeps its value between
        /// rebuilds, so the same position stays selected when the data changes.
        /// </summary>
        int _SelectRowIndex = 0;
        /// <summary>
        /// Table behind the grid. Its row indexes are used directly as grid row indexes when
        /// mapping a selected or clicked row back to its command object.
        /// </summary>
        DataTable _DataTable = null;

        #region 构造函数

        public SlaveInitCommandsTabControl()
        {
            InitializeComponent();
            // With auto-generation off, only the five designer columns appear, bound by
            // DataPropertyName. The extra ReadOnly and Object table columns stay hidden.
            dataGridView1.AutoGenerateColumns = false;
            dataGridView1.AllowUserToOrderColumns = false;
        }

        #endregion

        #region 事件处理

        private void SlaveInitCommandsTabControl_Load(object sender, EventArgs e)
        {
        }

        #endregion

        #region 处理

        internal override void SetSlave(EcSlave slave)
        {
            // The base call sets Slave first, and InitDataTable and the feature check below both
            // read it.
            base.SetSlave(slave);

            if(Slave == null)
            {
                // With no slave, the grid is unbound and the buttons keep whatever state they had.
                dataGridView1.DataSource = null;
                return;
            }

            InitDataTable();

            //判断是否支持
            button_new.Enabled = Slave.IsSupportedByEniSlave(EcEniSlave.EFeature.InitCmd);
        }

        /// <summary>
        /// 更新数据表
        /// </summary>
        /// <param name="selectindex"></param>
        private void InitDataTable(int selectindex = -1)
        {
            // Read the current selection before DataSource is replaced, because rebinding loses
            // it. An explicit selectindex argument takes priority over it.
            if(dataGridView1.SelectedRows != null && dataGridView1.SelectedRows.Count > 0)
            {
                _SelectRowIndex = dataGridView1.SelectedRows[0].Index;
            }
            if(selectindex >= 0)
            {
                _SelectRowIndex = selectindex;
            }

            EcSlave info = Slave;
            if (info == null) return;

            // A new table is built on every call, so rows never carry over between calls.
            _DataTable = new DataTable();

            _DataTable.Columns.Add("Transition");
            _DataTable.Columns.Add("Index");
            _DataTable.Columns.Add("Data");
            _DataTable.Columns.Add("Comment");
            _DataTable.Columns.Add("Access");

            // Object keeps the command itself, so handlers can get it back by casting. Only CoE
            // rows will cast to EcSlaveCfgCoe.InitCmd.
            _DataTable.Columns.Add("ReadOnly", typeof(bool));
            _DataTable.Columns.Add("Object", typeof(object));

            DataRow row;
            //CoE初始命令
            foreach (var child in info.CoeData.InitCmds)
            {
                row = _DataTable.NewRow();

                row["Transition"] = TransitionListToString(child.Transition);
                // Hex index with at least four digits, then a decimal sub-index padded to two
                // digits. For example, index 0x1C12 with sub-index 1 gives "0x1C12:01", and with
                // sub-index 10 gives "0x1C12:10".
                row["Index"] = string.Format("0x{0:X4}:{1:00}", child.Index, child.SubIndex);
                // Shows the value as text through the object dictionary entry when one is found.
                // Otherwise it falls back to the raw byte text.
                row["Data"] = GetCoeInitCmdValueString(this.Slave, child);
                row["Comment"] = child.Comment;
                // Fixed commands show as RO. Elsewhere they cannot be edited, deleted or changed
                // by double-click.
                row["Access"] = child.Fixed ? "RO" : "RW";

                row["Object"] = child;

                _DataTable.Rows.Add(row);
            }

            //SoE写命令等
            if (info.IsSupportedByEniSlave(EcEniEngine.EcEniSlave.EFeature.SoeData))
            {
                foreach (var child in info.SoeData.InitCmds)
                {
                    row = _DataTable.NewRow();

                    row["Transition"] = TransitionListToString(child.Transition);
                    row["Index"] = child.GenerateName();
                    row["Data"] = EcTypeConverter.ConvertByteArrayToString(child.Data);
                    row["Comment"] = child.Comment;
                    // SoE rows are always shown as RO, whatever their own state.
                    row["Access"] = "RO";

                    row["Object"] = child;

                    _DataTable.Rows.Add(row);
                }
            }

            //EoE命令
            if (info.IsSupportedByEniSlave(EcEniEngine.EcEniSlave.EFeature.EoeData))
            {
                foreach (var child in info.EoeData.InitCmds)
                {
                    row = _DataTable.NewRow();

                    row["Transition"] = TransitionListToString(child.Transition);
                    row["Index"] = child.GenerateName();
                    row["Data"] = EcTypeConverter.ConvertByteArrayToString(child.Data);
                    row["Comment"] = child.Comment;
                    row["Access"] = child.Fixed ? "RO" : "RW";

                    row["Object"] = child;

                    _DataTable.Rows.Add(row);
                }
            }

            //AoE命令
            if (info.IsSupportedByEniSlave(EcEniEngine.EcEniSlave.EFeature.AoeData))
            {
                foreach (var child in info.AoeData.InitCmds)
                {
                    row = _DataTable.NewRow();

                    row["Transition"] = TransitionListToString(child.Transition);
                    row["Index"] = child.GenerateName();
                    row["Data"] = EcTypeConverter.ConvertByteArrayToString(child.Data);
                    row["Comment"] = child.Comment;
                    row["Access"] = child.Fixed ? "RO" : "RW";

                    row["Object"] = child;

                    _DataTable.Rows.Add(row);
                }
            }

            dataGridView1.DataSource = _DataTable;
            // The saved index is reused only if it still fits. After deleting the last row, for
            // example, the old index equals Rows.Count and nothing is reselected.
            if (_SelectRowIndex >= 0 && _SelectRowIndex < _DataTable.Rows.Count)
            {
                dataGridView1.ClearSelection();
                dataGridView1.Rows[_SelectRowIndex].Selected = true;
            }
        }

        /// <summary>
        /// Joins the transitions with ", " and skips Undefined. For example, [IP, Undefined, PS]
        /// gives "Init-&gt;Pre-Op, Pre-Op-&gt;Safe-Op", and an empty list gives "".
        /// </summary>
        static string TransitionListToString(IEnumerable<EcSlaveCfgInitCmd.ETransition> transition)
        {
            string str = "";
            foreach(var t in transition)
            {
                if(t == EcSlaveCfgInitCmd.ETransition.Undefined)
                {
                    continue;
                }

                if(str.Length != 0)
                    str += ", ";
                str += TransitionToString(t);
            }

            return str;
        }

        /// <summary>
        /// Each transition name is "from-&gt;to" with state initials I=Init, P=Pre-Op, S=Safe-Op,
        /// O=Op and B=Bootstrap. Values not listed, such as Undefined, give "".
        /// </summary>
        static string TransitionToString(EcSlaveCfgInitCmd.ETransition transition)
        {
            switch(transition)
            {
                case EcSlaveCfgInitCmd.ETransition.IP:
                    return "Init->Pre-Op";
                case EcSlaveCfgInitCmd.ETransition.PS:
                    return "Pre-Op->Safe-Op";
                case EcSlaveCfgInitCmd.ETransition.PI:
                    return "Pre-Op->Init";
                case EcSlaveCfgInitCmd.ETransition.SP:
                    return "Safe-Op->Pre-Op";
                case EcSlaveCfgInitCmd.ETransition.SO:
                    return "Safe-Op->Op";
                case EcSlaveCfgInitCmd.ETransition.SI:
                    return "Safe-Op->Init";
                case EcSlaveCfgInitCmd.ETransition.OS:
                    return "Op->Safe-Op";
                case EcSlaveCfgInitCmd.ETransition.OP:
                    return "Op->Pre-Op";
                case EcSlaveCfgInitCmd.ETransition.OI:
                    return "Op->Init";
                case EcSlaveCfgInitCmd.ETransition.IB:
                    return "Init->Bootstrap";
                case EcSlaveCfgInitCmd.ETransition.BI:
                    return "Bootstrap->Init";
                case EcSlaveCfgInitCmd.ETransition.II:
                    return "Init->Init";
                case EcSlaveCfgInitCmd.ETransition.PP:
                    return "Pre-Op->Pre-Op";
                case EcSlaveCfgInitCmd.ETransition.SS:
                    return "Safe-Op->Safe-Op";
                default:
                    return "";
            }
        }

        private void dataGridView1_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // HitTest gives RowIndex -1 for the column header and for empty space, so those
            // double-clicks do nothing.
            DataGridView.HitTestInfo info = dataGridView1.HitTest(e.X, e.Y);
            if(info.RowIndex >= 0)
            {
                DataRow row = _DataTable.Rows[info.RowIndex];

                // Only unfixed CoE commands open the value editor. Double-clicks on SoE, EoE and
                // AoE rows are ignored.
                EcSlaveCfgCoe.InitCmd init = row["Object"] as EcSlaveCfgCoe.InitCmd;
                if (init == null) return;
                if (init.Fixed) return;

                SlaveInitCommandsEditValueForm form = new SlaveInitCommandsEditValueForm(this.Slave, init);
                DialogResult result = form.ShowDialog();
                if(result == DialogResult.OK)
                {
                    // After the dialog, only this row's Data cell is refreshed from the command.
                    // The table is not rebuilt, so the selection and scroll position stay as they
                    // were.
                    row["Data"] = GetCoeInitCmdValueString(this.Slave, init);
                }
            }
        }

        /// <summary>
        /// Returns the selected row's CoE command, or null when nothing is selected, the row is out
        /// of range, or the row holds a non-CoE command. Callers treat null as "no action".
        /// </summary>
        EcSlaveCfgCoe.InitCmd GetSelectedInitCmd()
        {
            if (dataGridView1.SelectedRows.Count <= 0) return null;

            DataGridViewRow dgvrow = dataGridView1.SelectedRows[0];
            if (_DataTable != null && dgvrow.Index >= 0 && dgvrow.Index < _DataTable.Rows.Count)
            {
                DataRow row = _DataTable.Rows[dgvrow.Index];

                EcSlaveCfgCoe.InitCmd init = row["Object"] as EcSlaveCfgCoe.InitCmd;
                if (init == null) return null;

                return init;
            }

            return null;
        }

        /// <summary>
        /// Returns the first selected grid row index, or -1 when nothing is selected.
        /// </summary>
        int GetSelectedIndex()
        {
            if (dataGridView1.SelectedRows.Count <= 0) return -1;

            DataGridViewRow dgvrow = dataGridView1.SelectedRows[0];
            return dgvrow.Index;
        }

        /// <summary>
        /// 选择指定行
        /// </summary>
        /// <param name="index"></param>
        void SelectIndex(int index)
        {
            // Out-of-range indexes are ignored, so callers can pass -1 or Count without checking.
            if(index >= 0 && index < dataGridView1.Rows.Count)
            {
                dataGridView1.ClearSelection();
                dataGridView1.Rows[index].Selected = true;
            }
        }

        private void button_new_Click(object sender, EventArgs e)
        {
            SlaveInitCommandEditForm form = new SlaveInitCommandEditForm(Slave);
            DialogResult result = form.ShowDialog();
            if(result == DialogResult.OK)
            {
                // The table is rebuilt before reading the row count, so the index points at the
                // last row of the new table.
                InitDataTable();
                int selidx = dataGridView1.Rows.Count - 1;
                SelectIndex(selidx);
            }
        }

        private void button_del_Click(object sender, EventArgs e)
        {
            EcSlaveCfgCoe.InitCmd init = GetSelectedInitCmd();
            if (init == null) return;

            // Asks for confirmation first. Declining leaves the slave unchanged.
            if (!MessageBoxEx.ShowSystemQuestion("是否删除选择的启动参数?")) return;

            Slave.CoeData.RemoveInitCmd(init);
            // InitDataTable reselects the old position, so the row that moves into the deleted
            // row's place becomes selected.
            InitDataTable();
        }

        private void button_edit_Click(object sender, EventArgs e)
        {
            EcSlaveCfgCoe.InitCmd init = GetSelectedInitCmd();
            if (init == null) return;

            SlaveInitCommandEditForm form = new SlaveInitCommandEditForm(Slave, init);
            DialogResult result = form.ShowDialog();
            if(result == DialogResult.OK)
            {
                InitDataTable();
            }
        }

        /// <summary>
        /// 查询对象字典子条目
        /// </summary>
        /// <param name="slave"></param>
        /// <param name="initcmd"></param>
        /// <returns></returns>
        internal static EcSlaveCfgCoe.OdSubEntry GetOdSubEntity(EcSlave slave, EcSlaveCfgCoe.InitCmd initcmd)
        {
            // Searches the slave's CoE object dictionary for the entry whose Index matches, then
            // for the sub-entry whose SubIndex matches. Returns null if either argument is null or
            // the dictionary is empty.
            if (slave == null || initcmd == null) return null;

            ReadOnlyCollection<EcSlaveCfgCoe.OdEntry> ods = slave.CoeData.OdEntries;
            if (ods == null || ods.Count <= 0) return null;

            foreach (var child in ods)
            {
                if (initcmd.Index == child.Index)
                {
                    foreach (var access in child.SubEntries)
                    {
                        if (initcmd.SubIndex == access.SubIndex)
                        {
                            return access;
                        }
                    }
                    // Only the first entry with a matching Index is searched. If it lacks the
                    // sub-index, for example sub-index 5 under an entry that only has 0 to 3, the
                    // result is null and no later entries are checked.
                    break;
                }
            }

            return null;
        }

        /// <summary>
        /// CoE初始命令值
        /// </summary>
        /// <param name="entity"></param>
        /// <param name="initcmd"></param>
        /// <returns></returns>
        internal static object GetCoeInitCmdValue(EcSlaveCfgCoe.OdSubEntry entity, EcSlaveCfgCoe.InitCmd initcmd)
        {
            // Returns null only when both arguments are null. With no entry, the raw Data bytes
            // are returned unchanged.
            if (entity == null && initcmd == null) return null;

            //未知
            if (entity == null)
            {
                return initcmd.Data;
            }

            // The bytes go through their text form, and the dictionary entry then parses that text
            // into its typed value.
            string str = EcTypeConverter.ConvertByteArrayToString(initcmd.Data);
            object value = entity.ByteArrayStringToValue(str);
            return value;
        }

        /// <summary>
        /// CoE初始命令值
        /// </summary>
        /// <param name="entity"></param>
        /// <param name="initcmd"></param>
        /// <returns></returns>
        internal static string GetCoeInitCmdValueString(EcSlaveCfgCoe.OdSubEntry entity, EcSlaveCfgCoe.InitCmd initcmd)
        {
            //未知
            if (entity == null)
            {
                return EcTypeConverter.ConvertByteArrayToString(initcmd.Data);
            }

            string str = EcTypeConverter.ConvertByteArrayToString(initcmd.Data);
            object value = entity.ByteArrayStringToValue(str);
            return entity.ValueToString(value);
        }

        /// <summary>
        /// CoE初始命令数据值
        /// </summary>
        /// <param name="slave"></param>
        /// <param name="initcmd"></param>
        /// <returns></returns>
        internal static string GetCoeInitCmdValueString(EcSlave slave, EcSlaveCfgCoe.InitCmd initcmd)
        {
            // Looks up the dictionary entry for the command first, then converts the same way as
            // the entry-based overload.
            EcSlaveCfgCoe.OdSubEntry access = GetOdSubEntity(slave, initcmd);
            //未知
            if (access == null)
            {
                return EcTypeConverter.ConvertByteArrayToString(initcmd.Data);
            }

            string str = EcTypeConverter.ConvertByteArrayToString(initcmd.Data);
            object value = access.ByteArrayStringToValue(str);
            return access.ValueToString(value);
        }

        /// <summary>
        /// 是否能移动
        /// </summary>
        /// <param name="cmd"></param>
        /// <param name="up"></param>
        /// <returns></returns>
        bool CanMove(EcSlaveCfgCoe.InitCmd cmd, bool up)
        {
            if (cmd == null) return false;
            // Asks CoeData whether the command can move one step: -1 is up and +1 is down. This
            // call passes true as the third argument, while the move handlers pass false to do the
            // move.
            return Slave.CoeData.MoveInitCmd(cmd, up ? -1 : 1, true);
        }

        private void button_move_up_Click(object sender, EventArgs e)
        {
            EcSlaveCfgCoe.InitCmd init = GetSelectedInitCmd();
            if (init == null) return;

            // The result says whether the command actually moved. It is checked only after the
            // rebuild, because the rebuild needs to run either way.
            bool moved = Slave.CoeData.MoveInitCmd(init, -1, false);
            InitDataTable();
            if (moved)
            {
                // The rebuild has reselected the command's old position. Stepping back one follows
                // the moved command: a command at row 3 moved up is selected at row 2.
                int selidx = GetSelectedIndex();
                selidx--;
                SelectIndex(selidx);
            }
        }

        private void button_move_down_Click(object sender, EventArgs e)
        {
            EcSlaveCfgCoe.InitCmd init = GetSelectedInitCmd();
            if (init == null) return;

            bool moved = Slave.CoeData.MoveInitCmd(init, 1, false);
            InitDataTable();
            if (moved)
            {
                // The same as moving up, but one row forward: a command at row 3 moved down is
                // selected at row 4.
                int selidx = GetSelectedIndex();
                selidx++;
                SelectIndex(selidx);
            }
        }

        /// <summary>
        /// New follows the same feature check as SetSlave, whatever the selection.
        /// </summary>
        private void dataGridView1_SelectionChanged(object sender, EventArgs e)
        {
            EcSlaveCfgCoe.InitCmd init = GetSelectedInitCmd();
            // No selection, or a non-CoE row, disables every action except New.
            if (init == null)
            {
                button_move_up.Enabled = false;
                button_move_down.Enabled = false;
                button_new.Enabled = Slave != null && Slave.IsSupportedByEniSlave(EcEniSlave.EFeature.InitCmd);
                button_edit.Enabled = false;
                button_del.Enabled = false;
            }
            else
            {
                // Moving depends only on CoeData's check, so a fixed command may still be movable
                // even though edit and delete stay disabled.
                button_move_up.Enabled = CanMove(init, true);
                button_move_down.Enabled = CanMove(init, false);
                button_new.Enabled = Slave != null && Slave.IsSupportedByEniSlave(EcEniSlave.EFeature.InitCmd);
                button_edit.Enabled = !init.Fixed ;
                button_del.Enabled = !init.Fixed;
            }
        }

        #endregion

    }
}
