/*
 * Dialog for creating or editing one PDO of a slave. Load copies the PDO's fields into the
 * controls. Two list views are then kept in step with the data. The entries list mirrors
 * _Pdo.PdoEntries, with each row bound to its entry through Tag. The excluded list shows the
 * slave's other PDO indexes of the same direction. Entry add and edit are delegated to
 * SlavePDOEntryEditForm, while delete and move act on _Pdo here. Every list rebuild or selection
 * change re-evaluates which buttons are enabled. On OK, the collected name, exclusions and entries
 * go back to the slave through PdosData.Add for a new PDO or PdosData.Write for an existing one.
 */
using EcCore;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// PDO编辑窗体
    /// </summary>
    public partial class SlavePDOEditForm : Form
    {
        /// <summary>
        /// Slave
        /// </summary>
        private EcSlave _Slave = null;

        /// <summary>
        /// PDO being edited; for a new one this is a fresh object created in the constructor,
        /// handed to the slave only on OK.
        /// </summary>
        private EcSlaveCfgPdo.Pdo _Pdo = null;

        /// <summary>
        /// Set only by the simple-editor constructor; in new mode it picks which direction radio
        /// button starts checked (true selects rx).
        /// </summary>
        bool _IsOutput = false;

        /// <summary>
        /// True when the constructor received a null PDO; selects the Load branch, the button rules
        /// and the save path used by OK.
        /// </summary>
        bool _IsNew = false;

        /// <summary>
        /// 一般编辑及新建
        /// </summary>
        /// <param name="slave"></param>
        /// <param name="pdo"></param>
        public SlavePDOEditForm(EcSlave slave, EcSlaveCfgPdo.Pdo pdo)
        {
            InitializeComponent();
            _Slave = slave;
            _Pdo = pdo;
            // A null PDO means the dialog creates a new one.
            if (_Pdo == null)
            {
                _IsNew = true;
                _Pdo = new EcSlaveCfgPdo.Pdo();
                // 默认值将在加载窗口时设置
            }
            else
            {
                _IsNew = false;
            }
        }

        /// <summary>
        /// Simple PDO Editor
        /// </summary>
        /// <param name="isoutput">True is Output </param>
        public SlavePDOEditForm(EcSlave slave, bool isoutput)
            : this(slave, null)
        {
            // Assigned after the chained constructor has run, but before Load, so Load reads the
            // final value.
            _IsOutput = isoutput;
        }

        private void SlavePDOEditForm_Load(object sender, EventArgs e)
        {
            columnHeader1.Width = -2; //自动调整宽度
            if (!_IsNew)
            {
                textBox_name.Text = _Pdo.Name;
                hexEditTextBox_index.HexMode = true;
                hexEditTextBox_index.Value = _Pdo.Index;
                // A null Mandatory or Virtual shows as unchecked and disabled; the enabled states
                // set here are overridden by the edit-mode lock below.
                checkBox_mandtory.Checked = _Pdo.Mandatory.HasValue ? _Pdo.Mandatory.Value : false;
                checkBox_mandtory.Enabled = _Pdo.Mandatory.HasValue ? true : false;
                checkBox_fixed.Checked = _Pdo.Fixed;
                checkBox_virtual.Checked = _Pdo.Virtual.HasValue ? _Pdo.Virtual.Value : false;
                checkBox_virtual.Enabled = _Pdo.Virtual.HasValue ? true : false;
                // Setting Checked raises CheckedChanged, so these assignments can rebuild the
                // excluded list before the explicit refresh below.
                radioButton_tx.Checked = !_Pdo.IsOutput; // radioButton_tx_CheckedChanged
                radioButton_rx.Checked = _Pdo.IsOutput;
                // 更新被剔除列表
                RefreshListViewExcluded();
                // 更新PDO条目列表
                RefreshListViewEnties();

                // 编辑模式下的设置无需做修改
                radioButton_tx.Enabled = false;
                // Direction and the three flags are shown read-only; OK does not write them back
                // for an existing PDO.
                radioButton_rx.Enabled = false;
                checkBox_mandtory.Enabled = false;
                checkBox_fixed.Enabled = false;
                checkBox_virtual.Enabled = false;
            }
            else
            {
                // 新建
                this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEditForm_1", "PDO添加");
                // 使用默认值
                // 算出index的最大值
                uint i = 0;
                // Scans every PDO of the slave, both directions, for the highest index, and
                // proposes one more; e.g. PDOs 0x1600 and 0x1A00 give 0x1A01, and a slave with no
                // PDOs gives 0x0001.
                for (int j = 0; j < _Slave.PdosData.Pdos.Count; j++)
                {
                    EcSlaveCfgPdo.Pdo pdo = _Slave.PdosData.Pdos[j];
                    if (pdo.Index > i)
                    {
                        i = pdo.Index;
                    }
                }
                hexEditTextBox_index.HexMode = true;
                hexEditTextBox_index.Value = i + 1;
                // New PDOs start marked virtual, and the box is then locked.
                checkBox_virtual.Checked = true;
                radioButton_tx.Checked = !_IsOutput;
                radioButton_rx.Checked = _IsOutput;
                // 更新被剔除列表
                RefreshListViewExcluded();

                // 锁定
                checkBox_mandtory.Enabled = false;
                checkBox_fixed.Enabled = false;
                checkBox_virtual.Enabled = false;
                // The new branch never calls RefreshListViewEnties, which would call
                // RefreshButton, so buttons are set here.
                RefreshButton();
            }
        }

        /// <summary>
        /// Reuses existing rows instead of clearing. It first trims or pads the row count to match
        /// the entry count, e.g. 5 rows and 3 entries removes the last 2. Then it overwrites every
        /// row in order, so row i always shows and tags entry i, and OK relies on that order.
        /// </summary>
        void RefreshListViewEnties()
        {
            if (_Pdo == null)
            {
                listView_entries.Items.Clear();
                return;
            }
            //1 先匹配
            int dif = listView_entries.Items.Count - _Pdo.PdoEntries.Count;
            if (dif > 0)
            {
                for (int i = 0; i < dif; i++)
                {
                    listView_entries.Items.RemoveAt(listView_entries.Items.Count - 1);
                }
            }
            else if (dif < 0)
            {
                dif = -dif;
                for (int i = 0; i < dif; i++)
                {
                    // 创建一个空列表
                    ListViewItem li2 = new ListViewItem();
                    // Blank placeholder with three subitems so SubItems[1..3] exist when the data
                    // pass fills it.
                    li2.Text = "";
                    li2.SubItems.Add("");
                    li2.SubItems.Add("");
                    li2.SubItems.Add("");
                    listView_entries.Items.Add(li2);
                }
            }
            //2 刷新数据
            for (int i = 0; i < _Pdo.PdoEntries.Count; i++)
            {
                ListViewItem li = listView_entries.Items[i];
                EcSlaveCfgPdo.PdoEntry entry = _Pdo.PdoEntries[i];
                li.Tag = entry; // Bind
                // Entries with no Datatype show "---" for name and index, while bit length and
                // comment are still shown.
                li.Text = entry.Datatype != null ? entry.Name : "---";
                // Index is four hex digits and subindex two decimal digits, e.g. index 0x6040 with
                // subindex 0 gives "0x6040:00".
                li.SubItems[1].Text = entry.Datatype != null ? string.Format("0x{0:X4}:{1:00}", entry.Index, entry.Subindex) : "---";
                li.SubItems[2].Text = entry.BitLen.ToString();
                li.SubItems[3].Text = entry.Comment;
            }
            RefreshButton();
        }

        /// <summary>
        /// Rebuilds from scratch the list of the slave's PDOs of the currently selected direction,
        /// skipping the one whose index equals _Pdo.Index, and pre-checks those already in
        /// _Pdo.Excluded.
        /// </summary>
        void RefreshListViewExcluded()
        {
            listView_excluded.Items.Clear();
            for (int i = 0; i < _Slave.PdosData.Pdos.Count; i++)
            {
                // rx checked means output, so only PDOs with the same IsOutput as the selected
                // direction are listed.
                if (_Slave.PdosData.Pdos[i].IsOutput != radioButton_rx.Checked)
                {
                    continue;
                }
                uint index = _Slave.PdosData.Pdos[i].Index;
                if (_Pdo != null)
                {
                    if (index == _Pdo.Index) // 跳过当前
                    {
                        continue;
                    }
                }
                ListViewItem li = new ListViewItem();
                li.Text = "0x" + index.ToString("X4");
                // Tag holds the boxed uint index that OK unboxes into the exclusion list.
                li.Tag = index; // Bind
                listView_excluded.Items.Add(li);
                if (_Pdo != null)
                {
                    if (_Pdo.Excluded.Contains(index))
                    {
                        li.Checked = true;
                    }
                }
            }
        }

        /// <summary>
        /// Add depends only on the PDO; the other four buttons need a selected row and are judged
        /// on its bound entry.
        /// </summary>
        void RefreshButton()
        {
            button_add.Enabled = CanAdd();
            if (listView_entries.SelectedItems.Count > 0)
            {
                ListViewItem litem = listView_entries.SelectedItems[0];
                EcSlaveCfgPdo.PdoEntry entry = litem.Tag as EcSlaveCfgPdo.PdoEntry;
                button_del.Enabled = CanDelete(entry);
                button_edit.Enabled = CanEdit(entry);
                button_moveup.Enabled = CanMoveUp(entry);
                button_movedown.Enabled = CanMoveDown(entry);
            }
            else
            {
                button_del.Enabled = false;
                button_edit.Enabled = false;
                button_moveup.Enabled = false;
                button_movedown.Enabled = false;
            }
        }

        /// <summary>
        /// New PDOs always accept entries; existing ones only when not Fixed.
        /// </summary>
        bool CanAdd()
        {
            if (_IsNew)
            {
                return true;
            }
            return !_Pdo.Fixed;
        }

        /// <summary>
        /// Both branches give the same result: any selected row with a bound entry may be edited.
        /// </summary>
        bool CanEdit(EcSlaveCfgPdo.PdoEntry pdoentry)
        {
            if (_IsNew)
            {
                if (pdoentry == null) return false;
                return true;
            }
            else
            {
                if (pdoentry == null) return false;
                return true;
            }
        }

        /// <summary>
        /// For an existing PDO, deletion also requires the PDO not to be Fixed.
        /// </summary>
        bool CanDelete(EcSlaveCfgPdo.PdoEntry pdoentry)
        {
            if (_IsNew)
            {
                return CanEdit(pdoentry);
            }
            else
            {
                return !_Pdo.Fixed && CanEdit(pdoentry);
            }
        }

        /// <summary>
        /// Moving is allowed only where deleting is, and then defers to MovePdoEntry called with
        /// last argument true; the click handlers call it with false and ignore the result.
        /// </summary>
        bool CanMoveUp(EcSlaveCfgPdo.PdoEntry pdoentry)
        {
            if (!CanDelete(pdoentry)) return false;
            return _Slave.PdosData.MovePdoEntry(_Pdo, pdoentry, -1, true);
        }

        bool CanMoveDown(EcSlaveCfgPdo.PdoEntry pdoentry)
        {
            if (!CanDelete(pdoentry)) return false;
            return _Slave.PdosData.MovePdoEntry(_Pdo, pdoentry, 1, true);
        }

        private void listView_entries_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshButton();
        }

        private void button_moveup_Click(object sender, EventArgs e)
        {
            if (listView_entries.SelectedItems.Count <= 0)
            {
                return;
            }
            ListViewItem litem = listView_entries.SelectedItems[0];
            EcSlaveCfgPdo.PdoEntry entry = litem.Tag as EcSlaveCfgPdo.PdoEntry;
            // -1 moves the entry up and 1 down; the list is rebuilt afterwards so rows follow the
            // new order.
            _Slave.PdosData.MovePdoEntry(_Pdo, entry, -1, false);
            RefreshListViewEnties();
        }

        private void button_movedown_Click(object sender, EventArgs e)
        {
            if (listView_entries.SelectedItems.Count <= 0)
            {
                return;
            }
            ListViewItem litem = listView_entries.SelectedItems[0];
            EcSlaveCfgPdo.PdoEntry entry = litem.Tag as EcSlaveCfgPdo.PdoEntry;
            _Slave.PdosData.MovePdoEntry(_Pdo, entry, 1, false);
            RefreshListViewEnties();
        }

        private void button_add_Click(object sender, EventArgs e)
        {
            // The entry form receives _Pdo and the direction; on OK the list is rebuilt from
            // _Pdo.PdoEntries.
            SlavePDOEntryEditForm fm = new SlavePDOEntryEditForm(_Slave, _Pdo, radioButton_rx.Checked);
            DialogResult ret = fm.ShowDialog();
            if (ret == DialogResult.OK)
            {
                RefreshListViewEnties();
            }
        }

        private void button_del_Click(object sender, EventArgs e)
        {
            if (listView_entries.SelectedItems.Count <= 0)
            {
                return;
            }
            ListViewItem litem = listView_entries.SelectedItems[0];
            EcSlaveCfgPdo.PdoEntry entry = litem.Tag as EcSlaveCfgPdo.PdoEntry;
            // Declining the confirmation leaves the entry list untouched.
            if (!DY.Core.Forms.MessageBoxEx.ShowSystemQuestion(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEditForm_2", "是否删除选择的项:{0}"), entry.Name)))
            {
                return;
            }
            // Remove returns false when the entry is not in the list, and the display is then not
            // refreshed.
            bool ret = _Pdo.PdoEntries.Remove(entry);
            if (ret)
            {
                // 更新显示
                RefreshListViewEnties();
            }
        }

        private void button_edit_Click(object sender, EventArgs e)
        {
            if (listView_entries.SelectedItems.Count <= 0)
            {
                return;
            }
            ListViewItem litem = listView_entries.SelectedItems[0];
            EcSlaveCfgPdo.PdoEntry entry = litem.Tag as EcSlaveCfgPdo.PdoEntry;
            SlavePDOEntryEditForm fm = new SlavePDOEntryEditForm(_Slave, _Pdo, entry, radioButton_rx.Checked);
            DialogResult ret = fm.ShowDialog();
            if (ret == DialogResult.OK)
            {
                RefreshListViewEnties();
            }
        }

        /// <summary>
        /// Validates the trimmed name, then gathers the checked excluded indexes and the entries
        /// from row Tags in displayed order.
        /// </summary>
        private void button_ok_Click(object sender, EventArgs e)
        {
            string name = textBox_name.Text.Trim();
            if (string.IsNullOrEmpty(name))
            {
                DY.Core.Forms.MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EditTab.Slave.SlavePDOEditForm_3", "输入名称不能为空!"));
                return;
            }
            List<uint> excluded = new List<uint>();
            for (int i = 0; i < listView_excluded.Items.Count; i++)
            {
                ListViewItem litem = listView_excluded.Items[i];
                if (litem.Checked)
                {
                    excluded.Add((uint)litem.Tag);
                }
            }
            if (_IsNew)
            {
                List<EcSlaveCfgPdo.PdoEntry> lstpdoentries = new List<EcSlaveCfgPdo.PdoEntry>();
                for (int i = 0; i < listView_entries.Items.Count; i++)
                {
                    ListViewItem litem = listView_entries.Items[i];
                    EcSlaveCfgPdo.PdoEntry entry = litem.Tag as EcSlaveCfgPdo.PdoEntry;
                    lstpdoentries.Add(entry);
                }
                _Pdo.Name = name;
                // Only a new PDO takes its direction and index from the controls; in edit mode
                // these stay as loaded.
                _Pdo.IsOutput = radioButton_rx.Checked;
                _Pdo.Index = (uint)hexEditTextBox_index.Value;
                _Pdo.Excluded = excluded;
                _Pdo.PdoEntries = lstpdoentries;
                // The PDO object, which already holds these values, is passed together with the
                // two lists to the slave's PDO data.
                _Slave.PdosData.Add(_Pdo, excluded, lstpdoentries, false);
            }
            else
            {
                List<EcSlaveCfgPdo.PdoEntry> lstpdoentries = new List<EcSlaveCfgPdo.PdoEntry>();
                for (int i = 0; i < listView_entries.Items.Count; i++)
                {
                    ListViewItem litem = listView_entries.Items[i];
                    EcSlaveCfgPdo.PdoEntry entry = litem.Tag as EcSlaveCfgPdo.PdoEntry;
                    lstpdoentries.Add(entry);
                }
                _Pdo.Name = name;
                _Pdo.Excluded = excluded;
                // Existing PDO: the entries collected from the rows are passed to Write rather
                // than assigned here.
                _Slave.PdosData.Write(_Pdo, excluded, lstpdoentries, false);
            }
            // Lets the caller's ShowDialog return OK.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Switching direction raises CheckedChanged on both radio buttons, so the excluded list is
        /// rebuilt twice, ending with the new direction.
        /// </summary>
        private void radioButton_tx_CheckedChanged(object sender, EventArgs e)
        {
            RefreshListViewExcluded();
        }

        private void radioButton_rx_CheckedChanged(object sender, EventArgs e)
        {
            RefreshListViewExcluded();
        }
    }
}
