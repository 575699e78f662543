/*
 * Edits PropertyItem values in a grid with one row per visible item, grouped under bold category
 * rows, and one value column per column name. Setting EditObject runs RefreshUI, which picks the
 * column names, rebuilds the columns when their count changes and collects the items. It then
 * creates rows whose Tag holds the item, choosing a checkbox, drop-down or text cell for each
 * value. A user edit flows from CellValueChanged to SetCellValue, which parses and clamps the
 * input, writes it into the item, redraws the cell and raises EditValueChanged. _IsUpdating is set
 * around programmatic cell writes so they are not taken as edits.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 属性设置表格：EditObject的每个PropertyItem属性占一行，每个列名占一列。
    /// 数组值按列号取元素，单个值在每列显示同一个值。编辑后的值写回PropertyItem并触发EditValueChanged。
    /// </summary>
    public class MotionControllerPropertySetPanel : UserControl
    {
        /// <summary>
        /// 下拉选项：值与显示文本
        /// </summary>
        private class Choice
        {
            /// <summary>
            /// Value is what gets written into the item; Text is what the cell shows and what
            /// ParseCellValue matches typed or selected text against.
            /// </summary>
            public object Value;
            public string Text;

            public Choice(object value, string text)
            {
                Value = value;
                Text = text;
            }
        }

        /// <summary>
        /// Created in the constructor and docked to fill the whole control.
        /// </summary>
        private DataGridView dataGridView1;

        /// <summary>
        /// Used only by GetChoices to filter home, latch and handwheel modes by what the card
        /// supports; when it is null, every mode is listed.
        /// </summary>
        private MotionControllerBase _Motion = null;
        private object _EditObject = null;
        /// <summary>
        /// Explicit column names; when null, GetColumnNames falls back to the edit object's names
        /// or a single default column.
        /// </summary>
        private string[] _ColumnNames = null;
        private int _ColumnMinWidth = 100;
        /// <summary>
        /// Items of the current EditObject, replaced on each RefreshUI; rows refer back to them
        /// through their Tag.
        /// </summary>
        private List<PropertyItem> _Items = new List<PropertyItem>();
        /// <summary>
        /// 程序写入单元格时为true，此时不把单元格的变化当作编辑
        /// </summary>
        private bool _IsUpdating = false;

        /// <summary>
        /// 编辑值改变(参数为PropertyEditValueChangedEventArgs)
        /// </summary>
        public event EventHandler EditValueChanged;

        public MotionControllerPropertySetPanel()
        {
            this.dataGridView1 = new DataGridView();
            ((ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            // No new-row placeholder is shown, so every row is a category or item row created by
            // this control.
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.BackgroundColor = SystemColors.Window;
            this.dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Dock = DockStyle.Fill;
            // Clicking a cell starts editing at once, so a checkbox or drop-down reacts to a
            // single click.
            this.dataGridView1.EditMode = DataGridViewEditMode.EditOnEnter;
            this.dataGridView1.MultiSelect = false;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.SelectionMode = DataGridViewSelectionMode.CellSelect;
            this.dataGridView1.CellValueChanged += new DataGridViewCellEventHandler(this.dataGridView1_CellValueChanged);
            this.dataGridView1.CurrentCellDirtyStateChanged += new EventHandler(this.dataGridView1_CurrentCellDirtyStateChanged);
            this.dataGridView1.CellContentClick += new DataGridViewCellEventHandler(this.dataGridView1_CellContentClick);
            this.dataGridView1.DataError += new DataGridViewDataErrorEventHandler(this.dataGridView1_DataError);
            this.Controls.Add(this.dataGridView1);
            this.Name = "MotionControllerPropertySetPanel";
            this.Size = new Size(400, 200);
            ((ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);
        }

        #region 属性
        /// <summary>
        /// 控制卡，用来确定下拉选项中卡支持的模式
        /// </summary>
        public MotionControllerBase Motion
        {
            get { return _Motion; }
            set { _Motion = value; }
        }

        /// <summary>
        /// 列名；为null时取EditObject(PropertyDataBase)的ColumnNames
        /// </summary>
        public string[] ColumnNames
        {
            get { return _ColumnNames; }
            set { _ColumnNames = value; }
        }

        /// <summary>
        /// 数值列的最小宽度
        /// </summary>
        public int ColumnMinWidth
        {
            get { return _ColumnMinWidth; }
            set
            {
                _ColumnMinWidth = value;
                for (int i = 1; i < dataGridView1.Columns.Count; i++)
                {
                    // Applied to the existing value columns, since index 0 is the name column. The
                    // floor of 2 keeps 0 or negative input away from MinimumWidth, which rejects
                    // values below 2.
                    dataGridView1.Columns[i].MinimumWidth = Math.Max(2, _ColumnMinWidth);
                }
            }
        }

        /// <summary>
        /// 编辑对象(PropertyDataBase或普通对象)，其PropertyItem类型的公开属性按声明顺序显示为行(或PropertyItem的列表)；设置后立即刷新表格
        /// </summary>
        public object EditObject
        {
            get { return _EditObject; }
            set
            {
                _EditObject = value;
                // Rebuilds immediately, so Motion and ColumnNames should be set before EditObject,
                // or RefreshUI should be called again afterwards.
                RefreshUI();
            }
        }

        /// <summary>
        /// 内部表格，第0列为参数名，之后每列对应一个列名
        /// </summary>
        public DataGridView DataGridView
        {
            get { return dataGridView1; }
        }
        #endregion

        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            base.OnContextMenuStripChanged(e);
            // The grid covers the whole control, so the menu is copied onto it to appear when
            // cells are right-clicked.
            dataGridView1.ContextMenuStrip = this.ContextMenuStrip;
        }

        #region 刷新
        /// <summary>
        /// 按当前的列名与编辑对象重建表格的行(列数不变时保留列宽)
        /// </summary>
        public void RefreshUI()
        {
            // 只提交输入过的编辑；Mono右击单元格即打开编辑，未改动的旧文本不能盖过刚写入的值(如批量设置)
            if (dataGridView1.IsCurrentCellInEditMode && dataGridView1.IsCurrentCellDirty)
            {
                // Committing here lets the typed value reach CellValueChanged before _IsUpdating
                // is set and the rows are cleared.
                dataGridView1.EndEdit();
            }

            // Keeps the rows and values added below from being reported as edits.
            _IsUpdating = true;
            try
            {
                string[] names = GetColumnNames();
                UpdateColumns(names);

                dataGridView1.Rows.Clear();
                _Items = GetItems(_EditObject);

                string category = null;
                foreach (PropertyItem item in _Items)
                {
                    if (!item.Visible)
                        continue;

                    // A header row is added whenever a non-empty category differs from the
                    // previous visible item's category. For example, items in X, X, none, X give
                    // header X, two rows, one row, header X again, one row. Hidden items are
                    // skipped before category is updated, so they do not split a group.
                    if (!string.IsNullOrEmpty(item.CategoryName) && item.CategoryName != category)
                    {
                        dataGridView1.Rows.Add(CreateCategoryRow(item.CategoryName, names.Length));
                    }
                    category = item.CategoryName;

                    // One value cell is created per column name, after the name cell.
                    dataGridView1.Rows.Add(CreateItemRow(item, names.Length));
                }
            }
            finally
            {
                _IsUpdating = false;
            }
        }

        /// <summary>
        /// 只刷新单元格的值，行与列不变(正在编辑的单元格不刷新)
        /// </summary>
        public void RefreshValue()
        {
            _IsUpdating = true;
            try
            {
                foreach (DataGridViewRow row in dataGridView1.Rows)
                {
                    PropertyItem item = row.Tag as PropertyItem;
                    // Category rows have no Tag and are skipped.
                    if (item == null)
                        continue;

                    for (int col = 1; col < row.Cells.Count; col++)
                    {
                        DataGridViewCell cell = row.Cells[col];
                        // Read-only cells that hold a value, such as those of read-only items, are
                        // still refreshed; only empty ones are skipped.
                        if (cell.ReadOnly && !HasValue(item, col - 1))
                            continue;
                        // The cell being edited keeps the text the user is typing.
                        if (dataGridView1.IsCurrentCellInEditMode && dataGridView1.CurrentCell == cell)
                            continue;
                        // FormatCellValue returns a bool for checkbox cells and the choice text
                        // for listed values, matching what CreateItemRow put there.
                        cell.Value = FormatCellValue(cell, item, col - 1);
                    }
                }
            }
            finally
            {
                _IsUpdating = false;
            }
        }
        #endregion

        #region 表格构建
        private string[] GetColumnNames()
        {
            // Precedence is the ColumnNames property, then the edit object's ColumnNames, then a
            // single default column.
            if (_ColumnNames != null)
                return _ColumnNames;

            PropertyDataBase data = _EditObject as PropertyDataBase;
            if (data != null && data.ColumnNames != null)
                return data.ColumnNames;

            return new string[] { AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_1", "值") };
        }

        private void UpdateColumns(string[] names)
        {
            // 列数相同时只改标题，调用者设置的列宽与对齐方式保留
            if (dataGridView1.Columns.Count != names.Length + 1)
            {
                // Rebuilt only when the count differs: column 0 for names plus one column per
                // name.
                dataGridView1.Columns.Clear();

                DataGridViewTextBoxColumn namecol = new DataGridViewTextBoxColumn();
                namecol.Name = "Name";
                namecol.ReadOnly = true;
                namecol.SortMode = DataGridViewColumnSortMode.NotSortable;
                namecol.Width = 150;
                // A frozen column does not scroll, so parameter names stay visible while value
                // columns scroll horizontally.
                namecol.Frozen = true;
                dataGridView1.Columns.Add(namecol);

                for (int i = 0; i < names.Length; i++)
                {
                    DataGridViewTextBoxColumn col = new DataGridViewTextBoxColumn();
                    col.Name = "Column" + i;
                    col.SortMode = DataGridViewColumnSortMode.NotSortable;
                    // Uses the same floor of 2 as the ColumnMinWidth setter.
                    col.MinimumWidth = Math.Max(2, _ColumnMinWidth);
                    col.Width = Math.Max(2, _ColumnMinWidth);
                    dataGridView1.Columns.Add(col);
                }
            }

            // Header texts are set on every call, even when the columns are kept.
            dataGridView1.Columns[0].HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_2", "参数");
            for (int i = 0; i < names.Length; i++)
            {
                dataGridView1.Columns[i + 1].HeaderText = names[i];
            }
        }

        /// <summary>
        /// 取对象的PropertyItem属性(声明顺序)，对象本身是PropertyItem的列表时取列表
        /// </summary>
        private static List<PropertyItem> GetItems(object obj)
        {
            List<PropertyItem> items = new List<PropertyItem>();
            // A null object gives an empty list, so RefreshUI shows only the columns.
            if (obj == null)
                return items;

            // 参数配置窗口直接给出属性项的列表
            IEnumerable<PropertyItem> list = obj as IEnumerable<PropertyItem>;
            if (list != null)
            {
                // A given list is copied in its own order, and no reflection is used.
                items.AddRange(list);
                return items;
            }

            // Otherwise every public instance property whose type is PropertyItem, or derives from
            // it, becomes a row in the order GetProperties returns. Indexers are skipped because
            // reading them needs index arguments. Properties currently holding null are left out.
            PropertyInfo[] pis = obj.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);
            foreach (PropertyInfo pi in pis)
            {
                if (!typeof(PropertyItem).IsAssignableFrom(pi.PropertyType) || pi.GetIndexParameters().Length > 0)
                    continue;
                PropertyItem item = pi.GetValue(obj, null) as PropertyItem;
                if (item != null)
                    items.Add(item);
            }
            return items;
        }

        private DataGridViewRow CreateCategoryRow(string category, int columnnum)
        {
            DataGridViewRow row = new DataGridViewRow();
            // columnnum + 1 cells let the row span the name column and every value column; only
            // the first cell shows the category.
            for (int i = 0; i <= columnnum; i++)
            {
                DataGridViewTextBoxCell cell = new DataGridViewTextBoxCell();
                cell.Value = i == 0 ? category : "";
                row.Cells.Add(cell);
            }
            // Read-only so the header can never be edited; CellValueChanged also ignores it
            // because it has no Tag.
            row.ReadOnly = true;
            row.DefaultCellStyle.BackColor = SystemColors.Control;
            row.DefaultCellStyle.Font = new Font(this.Font, FontStyle.Bold);
            return row;
        }

        private DataGridViewRow CreateItemRow(PropertyItem item, int columnnum)
        {
            DataGridViewRow row = new DataGridViewRow();
            // The Tag links the row to its item for CellValueChanged, RefreshValue and FindRow.
            row.Tag = item;

            DataGridViewTextBoxCell namecell = new DataGridViewTextBoxCell();
            namecell.Value = item.DisplayName;
            row.Cells.Add(namecell);

            for (int i = 0; i < columnnum; i++)
            {
                DataGridViewCell cell = null;
                bool hasvalue = HasValue(item, i);
                // Bool items get a checkbox, even when read-only. Editable items whose edit type
                // has choices get a drop-down filled with the choice texts. Everything else,
                // including empty cells, gets a text box.
                if (hasvalue && (item.EditType == PropertyEditTypes.Bool))
                {
                    cell = new DataGridViewCheckBoxCell();
                }
                else if (hasvalue && !item.IsReadOnly && GetChoices(item.EditType, item.GetValue(i)) != null)
                {
                    DataGridViewComboBoxCell combo = new DataGridViewComboBoxCell();
                    combo.FlatStyle = FlatStyle.Flat;
                    foreach (Choice choice in GetChoices(item.EditType, item.GetValue(i)))
                    {
                        combo.Items.Add(choice.Text);
                    }
                    cell = combo;
                }
                else
                {
                    cell = new DataGridViewTextBoxCell();
                }

                // Cells without a value show nothing.
                cell.Value = hasvalue ? FormatCellValue(cell, item, i) : null;
                row.Cells.Add(cell);
                // Editable only when a value exists, the item is writable and its edit type is not
                // None.
                cell.ReadOnly = !hasvalue || item.IsReadOnly || item.EditType == PropertyEditTypes.None;
            }
            return row;
        }

        private static bool HasValue(PropertyItem item, int index)
        {
            // A null value leaves every column empty.
            if (item.Value == null)
                return false;
            // A scalar value is shown in every column.
            if (!item.IsArray)
                return true;
            // An array fills columns by index. For example, 4 elements and 6 columns leave columns
            // 4 and 5 empty and read-only.
            return index < (item.Value as Array).Length;
        }
        #endregion

        #region 值的显示与转换
        private object FormatCellValue(DataGridViewCell cell, PropertyItem item, int index)
        {
            if (!HasValue(item, index))
                return null;

            object value = item.GetValue(index);
            if (cell is DataGridViewCheckBoxCell)
            {
                // A checkbox always receives a bool; any non-bool value shows as unchecked.
                return value is bool ? (bool)value : false;
            }

            // Read-only items also get their choice text here, although their cells are plain text
            // boxes.
            List<Choice> choices = GetChoices(item.EditType, value);
            if (choices != null)
            {
                foreach (Choice choice in choices)
                {
                    // Matching uses object.Equals, so the value must have the same type as the
                    // choice's value; a boxed int does not equal a HomeModes value.
                    if (object.Equals(choice.Value, value))
                        return choice.Text;
                }
            }

            // A value with no matching choice, or with no choice list, is shown with ToString;
            // null shows as empty text.
            return value == null ? "" : value.ToString();
        }

        /// <summary>
        /// 把单元格的显示值转换成属性值；不能转换时返回false
        /// </summary>
        private bool ParseCellValue(PropertyItem item, int index, object cellvalue, out object value)
        {
            value = null;
            // The old value decides which choice list is built, so a value appended as unlisted
            // can still be parsed back.
            object oldvalue = item.GetValue(index);

            switch (item.EditType)
            {
                case PropertyEditTypes.Bool:
                    // 勾选单元格的值可能是bool或CheckState
                    if (cellvalue is CheckState)
                        value = (CheckState)cellvalue == CheckState.Checked;
                    else
                        value = cellvalue is bool ? (bool)cellvalue : false;
                    // Always succeeds; anything that is neither bool nor CheckState becomes false.
                    return true;
                case PropertyEditTypes.Int:
                case PropertyEditTypes.Double:
                // HomeModeEx is edited as a plain number, like Int and Double.
                case PropertyEditTypes.HomeModeEx:
                    {
                        double d;
                        string txt = cellvalue == null ? "" : cellvalue.ToString().Trim();
                        // Parsed with the current culture; empty or non-numeric text fails, and
                        // SetCellValue then restores the old value.
                        if (!double.TryParse(txt, out d))
                            return false;
                        // Clamping applies only when MaxValue exceeds MinValue. For example, a
                        // range of 0 to 100 turns 150 into 100, while equal limits disable
                        // clamping.
                        if (item.MaxValue > item.MinValue)
                        {
                            d = Math.Max(item.MinValue, Math.Min(item.MaxValue, d));
                        }
                        Type t = GetValueType(item);
                        if (t == typeof(double) || t == typeof(float) || t == typeof(decimal))
                        {
                            value = Convert.ChangeType(d, t);
                        }
                        else
                        {
                            // Integer targets are rounded with Math.Round's default to-even rule,
                            // so 2.5 becomes 2 and 3.5 becomes 4. A result outside the target
                            // type's range makes Convert.ChangeType throw an OverflowException.
                            value = Convert.ChangeType(Math.Round(d), t);
                        }
                        return true;
                    }
            }

            // Other edit types are matched by display text against the choices. A type without
            // choices, or text that matches none, returns false.
            List<Choice> choices = GetChoices(item.EditType, oldvalue);
            if (choices != null)
            {
                string txt = cellvalue == null ? "" : cellvalue.ToString();
                foreach (Choice choice in choices)
                {
                    if (choice.Text == txt)
                    {
                        value = choice.Value;
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// 属性值(数组时为元素)的类型
        /// </summary>
        private static Type GetValueType(PropertyItem item)
        {
            // Arrays report their element type, so each cell of an int[] converts to int.
            if (item.IsArray)
                return item.Value.GetType().GetElementType();
            if (item.Value != null)
                return item.Value.GetType();
            // Fallback used when the value is null, chosen by the edit type.
            return item.EditType == PropertyEditTypes.Double ? typeof(double) : typeof(int);
        }

        /// <summary>
        /// 编辑方式对应的下拉选项，不是下拉编辑的返回null。当前值不在选项中时加在最后。
        /// </summary>
        private List<Choice> GetChoices(PropertyEditTypes edittype, object current)
        {
            List<Choice> list = new List<Choice>();
            switch (edittype)
            {
                case PropertyEditTypes.Direction:
                    list.Add(new Choice(true, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_3", "正方向")));
                    list.Add(new Choice(false, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_4", "负方向")));
                    break;
                case PropertyEditTypes.LatchLogic:
                    list.Add(new Choice(false, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_5", "下降沿")));
                    list.Add(new Choice(true, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_6", "上升沿")));
                    break;
                case PropertyEditTypes.IOLogic:
                    list.Add(new Choice(false, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_7", "低电平")));
                    list.Add(new Choice(true, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_8", "高电平")));
                    break;
                case PropertyEditTypes.StopMode:
                    list.Add(new Choice(false, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_9", "立即停止")));
                    list.Add(new Choice(true, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_10", "减速停止")));
                    break;
                case PropertyEditTypes.LatchLogicEx:
                    list.Add(new Choice(LatchLogics.Down, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_5", "下降沿")));
                    list.Add(new Choice(LatchLogics.Up, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_6", "上升沿")));
                    list.Add(new Choice(LatchLogics.Both, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_11", "双边沿")));
                    break;
                case PropertyEditTypes.ADMode:
                    list.Add(new Choice(ADModes.Voltage, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_12", "电压")));
                    list.Add(new Choice(ADModes.Current, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel_13", "电流")));
                    break;
                case PropertyEditTypes.HomeMode:
                    {
                        HomeModes[] modes = { HomeModes.Once, HomeModes.OnceBack, HomeModes.Twice, HomeModes.OnceEZ, HomeModes.EZ,
                                              HomeModes.OnceBackEZ, HomeModes.HomeLatch, HomeModes.HomeEZLatch, HomeModes.EZLatch,
                                              HomeModes.HomeBackEZLatch, HomeModes.TwiceHomeLatch, HomeModes.ELOnce, HomeModes.ELBack,
                                              HomeModes.ELTwice, HomeModes.ELBackEZ, HomeModes.ELEZ };
                        foreach (HomeModes mode in modes)
                        {
                            // Home modes are limited to those the card declares; with no
                            // controller, all of them are listed.
                            if (_Motion == null || _Motion.HomeFeature.HomeModesHas(mode))
                                list.Add(new Choice(mode, MotionControllerBase.HomeModeToString(mode)));
                        }
                        // 卡只声明了其他名称的回零方式时，列出全部
                        if (list.Count == 0)
                        {
                            foreach (HomeModes mode in modes)
                                list.Add(new Choice(mode, MotionControllerBase.HomeModeToString(mode)));
                        }
                    }
                    break;
                case PropertyEditTypes.HomeSpeedMode:
                    list.Add(new Choice(HomeSpeedModes.LowSpeed, MotionControllerBase.HomeSpeedModeToString(HomeSpeedModes.LowSpeed)));
                    list.Add(new Choice(HomeSpeedModes.HighSpeed, MotionControllerBase.HomeSpeedModeToString(HomeSpeedModes.HighSpeed)));
                    break;
                case PropertyEditTypes.EncExMode:
                    foreach (EncodeModes mode in new EncodeModes[] { EncodeModes.PulseDir, EncodeModes.ABx1, EncodeModes.ABx2, EncodeModes.ABx4 })
                    {
                        list.Add(new Choice(mode, MotionControllerBase.EncodeModeToString(mode)));
                    }
                    break;
                case PropertyEditTypes.LatchMode:
                    {
                        LatchModes[] modes = { LatchModes.Single, LatchModes.Together, LatchModes.Continuous, LatchModes.DelayStop };
                        foreach (LatchModes mode in modes)
                        {
                            // Latch modes are filtered only when a controller is attached and its
                            // latch feature is enabled.
                            if (_Motion == null || !_Motion.LTCFeature.Enabled || _Motion.LTCFeature.LTCSetModesHas(mode))
                                list.Add(new Choice(mode, MotionControllerBase.LatchModeToString(mode)));
                        }
                    }
                    break;
                case PropertyEditTypes.PosSrc:
                    list.Add(new Choice(PositionSources.Cmd, MotionControllerBase.PositionSourceToString(PositionSources.Cmd)));
                    list.Add(new Choice(PositionSources.Encoder, MotionControllerBase.PositionSourceToString(PositionSources.Encoder)));
                    break;
                case PropertyEditTypes.PulseMode:
                    // Every defined PulseModes value is listed, in Enum.GetValues order.
                    foreach (PulseModes mode in Enum.GetValues(typeof(PulseModes)))
                    {
                        list.Add(new Choice(mode, MotionControllerBase.PulseModeToString(mode)));
                    }
                    break;
                case PropertyEditTypes.HandMode:
                    foreach (HandwheelModes mode in new HandwheelModes[] { HandwheelModes.AB, HandwheelModes.PulseDir })
                    {
                        // Handwheel modes are filtered only when a controller is attached and its
                        // handwheel feature is enabled.
                        if (_Motion == null || !_Motion.HandwheelFeature.Enabled || _Motion.HandwheelFeature.HandwheelModesHas(mode))
                            list.Add(new Choice(mode, MotionControllerBase.HandwheelModeToString(mode)));
                    }
                    break;
                case PropertyEditTypes.ELEnableType:
                    foreach (MotionControllerELEnableTypes t in Enum.GetValues(typeof(MotionControllerELEnableTypes)))
                    {
                        list.Add(new Choice(t, MotionControllerBase.ELEnableToString(t)));
                    }
                    break;
                case PropertyEditTypes.ELLogicType:
                    foreach (MotionControllerELLogicTypes t in Enum.GetValues(typeof(MotionControllerELLogicTypes)))
                    {
                        list.Add(new Choice(t, MotionControllerBase.ELLogicToString(t)));
                    }
                    break;
                case PropertyEditTypes.ELStopType:
                    foreach (MotionControllerELStopTypes t in Enum.GetValues(typeof(MotionControllerELStopTypes)))
                    {
                        list.Add(new Choice(t, MotionControllerBase.ELStopToString(t)));
                    }
                    break;
                default:
                    // null tells callers the edit type is not a drop-down. FormatCellValue then
                    // uses ToString, and ParseCellValue accepts only bool and numeric types.
                    return null;
            }

            if (current != null)
            {
                bool found = false;
                foreach (Choice choice in list)
                {
                    if (object.Equals(choice.Value, current))
                    {
                        found = true;
                        break;
                    }
                }
                if (!found)
                {
                    // An unlisted current value is appended so it can still be shown and selected,
                    // for example a latch mode filtered out by the card. Latch modes get their
                    // display name; other values use ToString.
                    list.Add(new Choice(current, current is LatchModes ? MotionControllerBase.LatchModeToString((LatchModes)current) : current.ToString()));
                }
            }
            return list;
        }
        #endregion

        #region 编辑
        private void dataGridView1_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            // 勾选与下拉选择立即提交，不必等到离开单元格
            DataGridViewCell cell = dataGridView1.CurrentCell;
            if (dataGridView1.IsCurrentCellDirty && (cell is DataGridViewCheckBoxCell || cell is DataGridViewComboBoxCell))
            {
                // Committing raises CellValueChanged, which writes the checked state or choice
                // into the item.
                dataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        private void dataGridView1_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Mono点击勾选单元格时不通知脏状态，点击后结束编辑使勾选立即生效
            if (e.RowIndex >= 0 && e.ColumnIndex > 0 && dataGridView1.Rows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewCheckBoxCell)
            {
                dataGridView1.EndEdit();
            }
        }

        private void dataGridView1_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Ignores programmatic writes, the header row (index -1) and the name column.
            if (_IsUpdating || e.RowIndex < 0 || e.ColumnIndex < 1)
                return;

            DataGridViewRow row = dataGridView1.Rows[e.RowIndex];
            PropertyItem item = row.Tag as PropertyItem;
            // Category rows, which have no Tag, read-only items and empty array slots are ignored.
            if (item == null || item.IsReadOnly || !HasValue(item, e.ColumnIndex - 1))
                return;

            // The column index minus one gives the value index within the item.
            SetCellValue(item, e.ColumnIndex - 1, row.Cells[e.ColumnIndex].Value);
        }

        /// <summary>
        /// 把一个单元格的新显示值写入属性：转换并限定范围后写回PropertyItem，单元格显示写入后的值，然后触发EditValueChanged。
        /// 不能转换的输入恢复为原值。
        /// </summary>
        private void SetCellValue(PropertyItem item, int index, object cellvalue)
        {
            object value;
            // On failure the item is left unchanged and the cell is redrawn below with the old
            // value. For example, typing abc into a Double cell restores the previous number and
            // raises no event.
            bool ok = ParseCellValue(item, index, cellvalue, out value);
            if (ok)
            {
                item.SetValue(index, value);
            }

            // 显示实际写入的值(限定范围后的值或原值)
            DataGridViewRow row = FindRow(item);
            if (row != null)
            {
                _IsUpdating = true;
                try
                {
                    DataGridViewCell cell = row.Cells[index + 1];
                    object shown = FormatCellValue(cell, item, index);
                    // Shows the value actually stored, for example the clamped 100 instead of the
                    // typed 150.
                    if (!object.Equals(cell.Value, shown))
                        cell.Value = shown;
                }
                finally
                {
                    _IsUpdating = false;
                }
            }

            if (ok)
            {
                // Raised only after the item holds the new value; the arguments carry the item,
                // the value index and the parsed value.
                OnEditValueChanged(new PropertyEditValueChangedEventArgs(item, index, value));
            }
        }

        private DataGridViewRow FindRow(PropertyItem item)
        {
            foreach (DataGridViewRow row in dataGridView1.Rows)
            {
                // Matches the Tag by reference and returns the first such row.
                if (row.Tag == item)
                    return row;
            }
            // Returns null when the item has no row.
            return null;
        }

        protected virtual void OnEditValueChanged(PropertyEditValueChangedEventArgs e)
        {
            // The sender is the panel; subscribers cast the EventArgs to
            // PropertyEditValueChangedEventArgs.
            EventHandler handler = EditValueChanged;
            if (handler != null)
                handler(this, e);
        }

        private void dataGridView1_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // 不弹出表格自带的错误对话框，无效输入由SetCellValue恢复
            e.ThrowException = false;
        }
        #endregion
    }
}
