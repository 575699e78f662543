/*
 * Edits a motion controller's settings object in a window with three tabs, and can read the
 * settings from the card, write them to the card, or load and save them as an INI file. When the
 * card is connected, the constructor first reads its current settings into that object.
 * RefreshData then collects the object's public SetItem properties through GetSetItems and sorts
 * them. Axis items go to a panel with one column per axis, Liner items to a panel with one column
 * per coordinate system, and Other items to a property grid. Panel items are built by
 * ToPropertyItem and share their Value reference with the SetItem. Grid entries are separate
 * DynProperty objects, so their edits only reach the settings when ApplyOtherValues runs, which
 * the download and export paths do first.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Forms.PropertyUtil;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 参数配置窗口：控制卡的设置(MotionControllerSet)按分类显示，轴参数每轴一列、插补参数每个坐标系一列，
    /// 其他参数在属性表中。可从卡上传、下载到卡、导入导出INI文件。
    /// </summary>
    public class MotionParamSetForm : Form
    {
        private FlowLayoutPanel flowLayoutPanel1;
        private Button button_upload;
        private Button button_download;
        private Button button_import;
        private Button button_export;
        private TabControl tabControl1;
        private TabPage tabPage_axis;
        private TabPage tabPage_liner;
        private TabPage tabPage_other;
        private MotionControllerPropertySetPanel motionControllerPropertySetPanel_axis;
        private MotionControllerPropertySetPanel motionControllerPropertySetPanel_liner;
        private PropertyGrid propertyGrid_other;

        /// <summary>
        /// May be null; RefreshData then disables all four buttons and returns before filling any
        /// tab.
        /// </summary>
        private MotionControllerBase _Motion = null;

        /// <summary>
        /// 其他参数(单个值)的动态属性与对应的设置项
        /// </summary>
        private Dictionary<DynProperty, MotionControllerSetBase.SetItem> _OtherItems = new Dictionary<DynProperty, MotionControllerSetBase.SetItem>();

        public MotionParamSetForm(MotionControllerBase motion)
        {
            _Motion = motion;
            InitializeComponent();

            if (_Motion != null)
            {
                // Appends the model name and card id to the localized title set in
                // InitializeComponent, so that call must come first; the two values are joined
                // with no separator.
                this.Text = string.Format("{0} - {1}{2}", this.Text, _Motion.ControllerFeature.ModelName, _Motion.ControllerFeature.CardId);
                // 打开时显示卡上当前的设置
                if (_Motion.IsConnected && _Motion.MotionControllerSet != null)
                {
                    // The result is not checked; the tabs show whatever the settings object holds
                    // after the call.
                    _Motion.UploadSetting(_Motion.MotionControllerSet);
                }
            }
            // Runs even when there is no controller, so the buttons still get disabled in that
            // case.
            RefreshData();
        }

        private void InitializeComponent()
        {
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.button_upload = new Button();
            this.button_download = new Button();
            this.button_import = new Button();
            this.button_export = new Button();
            this.tabControl1 = new TabControl();
            this.tabPage_axis = new TabPage();
            this.tabPage_liner = new TabPage();
            this.tabPage_other = new TabPage();
            this.motionControllerPropertySetPanel_axis = new MotionControllerPropertySetPanel();
            this.motionControllerPropertySetPanel_liner = new MotionControllerPropertySetPanel();
            this.propertyGrid_other = new PropertyGrid();
            this.flowLayoutPanel1.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.button_upload);
            this.flowLayoutPanel1.Controls.Add(this.button_download);
            this.flowLayoutPanel1.Controls.Add(this.button_import);
            this.flowLayoutPanel1.Controls.Add(this.button_export);
            this.flowLayoutPanel1.Dock = DockStyle.Top;
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new Size(800, 34);
            // 
            // button_upload
            // 
            this.button_upload.Name = "button_upload";
            this.button_upload.Size = new Size(90, 25);
            this.button_upload.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_1", "上传");
            this.button_upload.UseVisualStyleBackColor = true;
            this.button_upload.Click += new EventHandler(this.button_upload_Click);
            // 
            // button_download
            // 
            this.button_download.Name = "button_download";
            this.button_download.Size = new Size(90, 25);
            this.button_download.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_2", "下载");
            this.button_download.UseVisualStyleBackColor = true;
            this.button_download.Click += new EventHandler(this.button_download_Click);
            // 
            // button_import
            // 
            this.button_import.Name = "button_import";
            this.button_import.Size = new Size(90, 25);
            this.button_import.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_3", "导入");
            this.button_import.UseVisualStyleBackColor = true;
            this.button_import.Click += new EventHandler(this.button_import_Click);
            // 
            // button_export
            // 
            this.button_export.Name = "button_export";
            this.button_export.Size = new Size(90, 25);
            this.button_export.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_4", "导出");
            this.button_export.UseVisualStyleBackColor = true;
            this.button_export.Click += new EventHandler(this.button_export_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage_axis);
            this.tabControl1.Controls.Add(this.tabPage_liner);
            this.tabControl1.Controls.Add(this.tabPage_other);
            this.tabControl1.Dock = DockStyle.Fill;
            this.tabControl1.Name = "tabControl1";
            // 
            // tabPage_axis
            // 
            this.tabPage_axis.Controls.Add(this.motionControllerPropertySetPanel_axis);
            this.tabPage_axis.Name = "tabPage_axis";
            this.tabPage_axis.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_5", "轴参数");
            this.tabPage_axis.UseVisualStyleBackColor = true;
            // 
            // tabPage_liner
            // 
            this.tabPage_liner.Controls.Add(this.motionControllerPropertySetPanel_liner);
            this.tabPage_liner.Name = "tabPage_liner";
            this.tabPage_liner.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_6", "插补参数");
            this.tabPage_liner.UseVisualStyleBackColor = true;
            // 
            // tabPage_other
            // 
            this.tabPage_other.Controls.Add(this.propertyGrid_other);
            this.tabPage_other.Name = "tabPage_other";
            this.tabPage_other.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_7", "其他参数");
            this.tabPage_other.UseVisualStyleBackColor = true;
            // 
            // motionControllerPropertySetPanel_axis
            // 
            this.motionControllerPropertySetPanel_axis.Dock = DockStyle.Fill;
            this.motionControllerPropertySetPanel_axis.Name = "motionControllerPropertySetPanel_axis";
            // 
            // motionControllerPropertySetPanel_liner
            // 
            this.motionControllerPropertySetPanel_liner.Dock = DockStyle.Fill;
            this.motionControllerPropertySetPanel_liner.Name = "motionControllerPropertySetPanel_liner";
            // 
            // propertyGrid_other
            // 
            this.propertyGrid_other.Dock = DockStyle.Fill;
            this.propertyGrid_other.Name = "propertyGrid_other";
            this.propertyGrid_other.ToolbarVisible = false;
            // 
            // MotionParamSetForm
            // 
            this.ClientSize = new Size(900, 600);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "MotionParamSetForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_8", "参数配置");
            this.flowLayoutPanel1.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// 用卡的设置对象重建三个页面的内容
        /// </summary>
        private void RefreshData()
        {
            // Every rebuild creates new DynProperty keys, so old pairs are cleared first;
            // otherwise ApplyOtherValues would also copy stale grid values back.
            _OtherItems.Clear();
            MotionControllerSetBase set = _Motion == null ? null : _Motion.MotionControllerSet;
            if (set == null)
            {
                // With no settings object, all four actions are turned off and the panels and grid
                // are left as they were.
                button_upload.Enabled = button_download.Enabled = button_import.Enabled = button_export.Enabled = false;
                return;
            }

            List<MotionControllerSetBase.SetItem> setitems = GetSetItems(set);
            List<PropertyItem> axisitems = new List<PropertyItem>();
            List<PropertyItem> lineritems = new List<PropertyItem>();
            DynPropertyManager others = new DynPropertyManager();
            foreach (MotionControllerSetBase.SetItem setitem in setitems)
            {
                if (setitem.Type == MotionControllerSetTypes.Axis)
                {
                    axisitems.Add(ToPropertyItem(setitem));
                }
                else if (setitem.Type == MotionControllerSetTypes.Liner)
                {
                    lineritems.Add(ToPropertyItem(setitem));
                }
                else if (setitem.Type == MotionControllerSetTypes.Other)
                {
                    // GetSetItems drops items with a null Value, so GetType is safe here; the grid
                    // entry is typed by the value's runtime type and starts with the current
                    // value.
                    DynProperty dyn = new DynProperty(setitem.Name, setitem.DisplayName, setitem.CategoryName, setitem.Value.GetType(), setitem.Value);
                    _OtherItems.Add(dyn, setitem);
                    others.Add(dyn);
                }
            }

            // One column per axis, named by MotionContext; an AxisNum of 0 gives a panel with no
            // columns.
            string[] axisnames = new string[set.AxisNum];
            for (int i = 0; i < axisnames.Length; i++)
            {
                axisnames[i] = MotionContext.GetAxisName(i);
            }
            motionControllerPropertySetPanel_axis.Motion = _Motion;
            motionControllerPropertySetPanel_axis.ColumnNames = axisnames;
            motionControllerPropertySetPanel_axis.EditObject = axisitems;

            string[] linernames = new string[set.CoordinateNum];
            for (int i = 0; i < linernames.Length; i++)
            {
                // Coordinate systems are numbered from 0, e.g. CoordinateNum 2 gives columns for
                // 坐标系0 and 坐标系1.
                linernames[i] = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_9", "坐标系{0}"), i);
            }
            motionControllerPropertySetPanel_liner.Motion = _Motion;
            motionControllerPropertySetPanel_liner.ColumnNames = linernames;
            motionControllerPropertySetPanel_liner.EditObject = lineritems;

            // Edits made here stay in the DynProperty objects until ApplyOtherValues copies them
            // into the SetItems.
            propertyGrid_other.SelectedObject = others;
        }

        /// <summary>
        /// 设置对象中启用且有值的设置项，按分类顺序、再按显示顺序排列
        /// </summary>
        private static List<MotionControllerSetBase.SetItem> GetSetItems(MotionControllerSetBase set)
        {
            List<MotionControllerSetBase.SetItem> items = new List<MotionControllerSetBase.SetItem>();
            // Only non-indexed public instance properties declared exactly as SetItem are taken;
            // disabled items and items without a value are skipped.
            foreach (PropertyInfo pi in set.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (pi.PropertyType != typeof(MotionControllerSetBase.SetItem) || pi.GetIndexParameters().Length > 0)
                    continue;
                MotionControllerSetBase.SetItem item = pi.GetValue(set, null) as MotionControllerSetBase.SetItem;
                if (item != null && item.Enabled && item.Value != null)
                    items.Add(item);
            }

            // 分类按其中最小的CategoryOrder排，相同时按出现的先后
            List<string> categories = new List<string>();
            // categories keeps the order in which each category first appears, and categoryorders
            // keeps the smallest CategoryOrder seen in it. For example, items X/5, Y/1, X/0 give X
            // a key of 0 and Y a key of 1, so every X item sorts before every Y item.
            Dictionary<string, double> categoryorders = new Dictionary<string, double>();
            foreach (MotionControllerSetBase.SetItem item in items)
            {
                // A null category is merged with the empty-string category, both here and in the
                // comparer.
                string category = item.CategoryName ?? "";
                if (!categoryorders.ContainsKey(category))
                {
                    categories.Add(category);
                    categoryorders[category] = item.CategoryOrder;
                }
                else
                {
                    categoryorders[category] = Math.Min(categoryorders[category], item.CategoryOrder);
                }
            }

            List<MotionControllerSetBase.SetItem> sorted = new List<MotionControllerSetBase.SetItem>(items);
            // Compares by category key, then first appearance, then DisplayOrder, then position in
            // items. The last key makes the order fully determined even though List.Sort is not
            // stable and GetProperties does not promise a fixed order.
            sorted.Sort(delegate(MotionControllerSetBase.SetItem a, MotionControllerSetBase.SetItem b)
            {
                string ca = a.CategoryName ?? "";
                string cb = b.CategoryName ?? "";
                int c = categoryorders[ca].CompareTo(categoryorders[cb]);
                if (c == 0)
                    c = categories.IndexOf(ca).CompareTo(categories.IndexOf(cb));
                if (c == 0)
                    c = a.DisplayOrder.CompareTo(b.DisplayOrder);
                if (c == 0)
                    c = items.IndexOf(a).CompareTo(items.IndexOf(b));
                return c;
            });
            return sorted;
        }

        /// <summary>
        /// 设置项转成表格的属性项；值是同一个数组，表格中的修改直接写进设置项
        /// </summary>
        private static PropertyItem ToPropertyItem(MotionControllerSetBase.SetItem setitem)
        {
            PropertyItem item = new PropertyItem();
            item.CategoryName = setitem.CategoryName;
            item.DisplayName = setitem.DisplayName;
            // Same reference as the SetItem's value, so edits in the panel change the settings
            // object directly.
            item.Value = setitem.Value;
            item.EditType = ToEditType(setitem.EditType);
            // Edit types that ToEditType maps to None become read-only.
            item.IsReadOnly = item.EditType == PropertyEditTypes.None;
            // IOIn and IOOut also map to Int, so they receive Min and Max limits too.
            if (item.EditType == PropertyEditTypes.Int || item.EditType == PropertyEditTypes.Double)
            {
                item.MinValue = setitem.Min;
                item.MaxValue = setitem.Max;
            }
            return item;
        }

        private static PropertyEditTypes ToEditType(MotionControllerSetEditTypes edittype)
        {
            // Maps each setting edit type to a panel editor. IOIn and IOOut are edited as plain
            // integers, and EncodeMode and PositionSource map to editors with shorter names.
            switch (edittype)
            {
                case MotionControllerSetEditTypes.Bool:
                    return PropertyEditTypes.Bool;
                case MotionControllerSetEditTypes.Int:
                case MotionControllerSetEditTypes.IOIn:
                case MotionControllerSetEditTypes.IOOut:
                    return PropertyEditTypes.Int;
                case MotionControllerSetEditTypes.Double:
                    return PropertyEditTypes.Double;
                case MotionControllerSetEditTypes.Direction:
                    return PropertyEditTypes.Direction;
                case MotionControllerSetEditTypes.HomeMode:
                    return PropertyEditTypes.HomeMode;
                case MotionControllerSetEditTypes.HomeModeEx:
                    return PropertyEditTypes.HomeModeEx;
                case MotionControllerSetEditTypes.PulseMode:
                    return PropertyEditTypes.PulseMode;
                case MotionControllerSetEditTypes.EncodeMode:
                    return PropertyEditTypes.EncExMode;
                case MotionControllerSetEditTypes.HandMode:
                    return PropertyEditTypes.HandMode;
                case MotionControllerSetEditTypes.HomeSpeedMode:
                    return PropertyEditTypes.HomeSpeedMode;
                case MotionControllerSetEditTypes.IOLogic:
                    return PropertyEditTypes.IOLogic;
                case MotionControllerSetEditTypes.StopMode:
                    return PropertyEditTypes.StopMode;
                case MotionControllerSetEditTypes.PositionSource:
                    return PropertyEditTypes.PosSrc;
                case MotionControllerSetEditTypes.ELEnableType:
                    return PropertyEditTypes.ELEnableType;
                case MotionControllerSetEditTypes.ELLogicType:
                    return PropertyEditTypes.ELLogicType;
                case MotionControllerSetEditTypes.ELStopType:
                    return PropertyEditTypes.ELStopType;
            }
            // IO映射等只显示
            return PropertyEditTypes.None;
        }

        /// <summary>
        /// 把属性表中修改的其他参数写回设置项
        /// </summary>
        private void ApplyOtherValues()
        {
            // Copies every grid value back, changed or not, so the SetItems match what the grid
            // shows.
            foreach (KeyValuePair<DynProperty, MotionControllerSetBase.SetItem> pair in _OtherItems)
            {
                pair.Value.Value = pair.Key.Value;
            }
        }

        private void button_upload_Click(object sender, EventArgs e)
        {
            // RefreshData runs whatever the result, rebuilding the grid from the SetItems; grid
            // edits not yet applied are dropped.
            MotionControllerResult res = _Motion.UploadSetting(_Motion.MotionControllerSet);
            RefreshData();
            if (res == MotionControllerResult.Success)
                FormHelper.ShowUploadSuccessDialog();
            else if (res == MotionControllerResult.NoSupport)
                FormHelper.ShowUnsupportDialog();
            else
                FormHelper.ShowUploadFailedDialog();
        }

        private void button_download_Click(object sender, EventArgs e)
        {
            // Grid edits must be written into the SetItems before the settings object goes to the
            // card. The panels need no step here because they already share values.
            ApplyOtherValues();
            MotionControllerResult res = _Motion.DownloadSetting(_Motion.MotionControllerSet);
            if (res == MotionControllerResult.Success)
                FormHelper.ShowDownloadSuccessDialog();
            else if (res == MotionControllerResult.NoSupport)
                FormHelper.ShowUnsupportDialog();
            else
                FormHelper.ShowDownloadFailedDialog();
        }

        private void button_import_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                // The import and export dialogs use the same localized filter string, INI files
                // first.
                dlg.Filter = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_10", "参数文件(*.ini)|*.ini|所有文件(*.*)|*.*");
                if (dlg.ShowDialog(this) != DialogResult.OK)
                    return;
                ImportIni(dlg.FileName);
            }
        }

        private void button_export_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog dlg = new SaveFileDialog())
            {
                dlg.Filter = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionParamSetForm_10", "参数文件(*.ini)|*.ini|所有文件(*.*)|*.*");
                // Suggested name for the saved file.
                dlg.FileName = "motioncontroller.ini";
                if (dlg.ShowDialog(this) != DialogResult.OK)
                    return;
                ExportIni(dlg.FileName);
            }
        }

        /// <summary>
        /// 从INI文件读入设置(还未下载到卡)
        /// </summary>
        public void ImportIni(string path)
        {
            // A failed load is reported as a message only. RefreshData still runs afterwards and
            // rebuilds the tabs from whatever the settings object then holds.
            try
            {
                _Motion.MotionControllerSet.LoadIni(path);
            }
            catch (Exception ex)
            {
                FormHelper.ShowErrorMessage(ex.Message);
            }
            RefreshData();
        }

        /// <summary>
        /// 把表格中的设置写入INI文件
        /// </summary>
        public void ExportIni(string path)
        {
            // Unlike ImportIni there is no exception handling here, so SaveIni failures reach the
            // caller.
            ApplyOtherValues();
            _Motion.MotionControllerSet.SaveIni(path);
        }
    }
}
