/*
 * Loads the shared MotionContext.Config into a three-tab settings dialog and writes it back only
 * when OK is pressed. The tabs are a colour grid, numeric boxes for the path axes and the output
 * size, and a names grid. Load and OK rely on the same layout. Colour grid rows 0 to 8 are the
 * fixed named colours and every later row is one curve colour. Names grid row i is the item with
 * Index i. A colour lives only in its cell's style, which AddColorRow sets, a double-click
 * replaces, and GetColor reads back. Cancel closes without touching the config.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 系统设置窗口
    /// </summary>
    public partial class SetForm : Form
    {
        /// <summary>
        /// 曲线颜色行数
        /// </summary>
        private const int CurveColorNum = 16;

        /// <summary>
        /// 名称行数
        /// </summary>
        private const int NameNum = 64;

        /// <summary>
        /// Each caption is looked up by its key, with the Chinese text as the fallback.
        /// </summary>
        public SetForm()
        {
            InitializeComponent();
            this.tabPage_color.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_11", "曲线颜色");
            this.Column_item.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_12", "项目");
            this.Column_color.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_13", "颜色(双击修改)");
            this.tabPage_other.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_14", "轨迹/输出");
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_15", "轨迹X轴:");
            this.label2.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_16", "轨迹Y轴:");
            this.label3.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_17", "轨迹Z轴:");
            this.label4.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_18", "消息输出大小(K):");
            this.tabPage_name.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_19", "名称");
            this.Column_index.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_20", "序号");
            this.Column_axis.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_21", "轴名称");
            this.Column_in.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_22", "输入IO名称");
            this.Column_out.HeaderText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_23", "输出IO名称");
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_24", "确定");
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_25", "取消");
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_26", "系统设置");
        }

        private void SetForm_Load(object sender, EventArgs e)
        {
            // The nine rows added next must stay in this order, because button_ok_Click reads them
            // back by position as rows 0 to 8. Inserting or moving a row would shift every later
            // colour into the wrong setting.
            MotionConfig config = MotionContext.Config;

            //曲线颜色
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_1", "背景颜色"), config.CurveBackColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_2", "网格颜色"), config.CurveGridColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_3", "前景颜色"), config.CurveForeColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_4", "零线颜色"), config.CurveZeroColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_5", "轨迹颜色"), config.CurvePathColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_6", "反馈轨迹颜色"), config.CurveFeedbackPathColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_7", "理论轨迹颜色"), config.CurveTheoryPathColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_8", "坐标轴颜色"), config.CurveAxisColor);
            AddColorRow(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_9", "捕获颜色"), config.CurveCaptureColor);
            // At least 16 curve rows are shown, and more if the config already holds more. With 3
            // stored colours there are 16 rows, and after OK CurveColors holds 16. With 20 stored
            // there are 20 rows.
            int num = Math.Max(CurveColorNum, config.CurveColors.Count);
            for (int i = 0; i < num; i++)
            {
                // Curve labels count from 0, so the first curve row is curve 0 and sits at grid
                // row 9.
                AddColorRow(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.SetForm_10", "曲线{0}颜色"), i), config.GetCurveColor(i));
            }

            //轨迹轴
            numericUpDown_pathx.Value = config.PathAxisX;
            numericUpDown_pathy.Value = config.PathAxisY;
            numericUpDown_pathz.Value = config.PathAxisZ;
            //输出窗口大小
            numericUpDown_outputsize.Value = Math.Max(numericUpDown_outputsize.Minimum, Math.Min(numericUpDown_outputsize.Maximum, config.OutputMaxSizeK));

            //名称
            for (int i = 0; i < NameNum; i++)
            {
                // Always 64 rows, one per index. Each row shows the axis, input and output names
                // stored under that index, with empty text where the index has no name.
                dataGridView_names.Rows.Add(i, GetName(config.AxisNames, i), GetName(config.IOInNames, i), GetName(config.IOOutNames, i));
            }
        }

        /// <summary>
        /// The text column is left empty and the colour is carried only by the cell style.
        /// SelectionBackColor is set as well so a selected cell still shows its colour rather than
        /// the highlight.
        /// </summary>
        private void AddColorRow(string name, Color color)
        {
            int row = dataGridView_colors.Rows.Add(name, "");
            dataGridView_colors.Rows[row].Cells[1].Style.BackColor = color;
            dataGridView_colors.Rows[row].Cells[1].Style.SelectionBackColor = color;
        }

        private Color GetColor(int row)
        {
            // Reads the colour back from the style, which is its only store.
            return dataGridView_colors.Rows[row].Cells[1].Style.BackColor;
        }

        private static string GetName(MotionConfig.NameCollection names, int index)
        {
            // Finds the item by its stored Index, not by its position in the collection. A missing
            // index gives empty text.
            MotionConfig.NameItem item = names.GetItemByIndex(index);
            return item == null ? "" : item.Name;
        }

        /// <summary>
        /// 从表格列读回名称, 只保存非空的名称
        /// </summary>
        private void SaveNames(MotionConfig.NameCollection names, int column)
        {
            // The collection is rebuilt from scratch, so a name cleared in the grid is dropped.
            // For example, row 5 holding "  X1 " is stored as Index 5 with Name "X1", and a blank
            // row 6 stores nothing.
            names.Clear();
            for (int i = 0; i < dataGridView_names.Rows.Count; i++)
            {
                // A cell that was never edited can have a null Value.
                object v = dataGridView_names.Rows[i].Cells[column].Value;
                string name = v == null ? "" : v.ToString().Trim();
                if (name.Length > 0)
                {
                    names.Add(new MotionConfig.NameItem() { Index = i, Name = name });
                }
            }
        }

        /// <summary>
        /// 双击颜色单元格选择颜色
        /// </summary>
        private void dataGridView_colors_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // Ignores the header row (index -1) and double-clicks on the item-name column.
            if (e.RowIndex < 0 || e.ColumnIndex != 1) return;
            ColorDialog dlg = new ColorDialog();
            // The dialog opens on the cell's current colour.
            dlg.Color = GetColor(e.RowIndex);
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                // Updates both style colours, as AddColorRow does, so the cell keeps its colour
                // while selected.
                dataGridView_colors.Rows[e.RowIndex].Cells[1].Style.BackColor = dlg.Color;
                dataGridView_colors.Rows[e.RowIndex].Cells[1].Style.SelectionBackColor = dlg.Color;
            }
        }

        /// <summary>
        /// 保存设置
        /// </summary>
        private void button_ok_Click(object sender, EventArgs e)
        {
            // Commits an edit that is still in progress, so the text being typed is in the cell
            // when SaveNames reads it.
            dataGridView_names.EndEdit();
            MotionConfig config = MotionContext.Config;

            // Indices 0 to 8 mirror the order of the AddColorRow calls in SetForm_Load.
            config.CurveBackColor = GetColor(0);
            config.CurveGridColor = GetColor(1);
            config.CurveForeColor = GetColor(2);
            config.CurveZeroColor = GetColor(3);
            config.CurvePathColor = GetColor(4);
            config.CurveFeedbackPathColor = GetColor(5);
            config.CurveTheoryPathColor = GetColor(6);
            config.CurveAxisColor = GetColor(7);
            config.CurveCaptureColor = GetColor(8);
            // Rebuilt from grid row 9 onward, so afterwards the list holds exactly the rows shown,
            // which is the row count minus 9.
            config.CurveColors.Clear();
            for (int i = 9; i < dataGridView_colors.Rows.Count; i++)
            {
                config.CurveColors.Add(GetColor(i));
            }

            // The decimal values are cast to int, which drops any fractional part.
            config.PathAxisX = (int)numericUpDown_pathx.Value;
            config.PathAxisY = (int)numericUpDown_pathy.Value;
            config.PathAxisZ = (int)numericUpDown_pathz.Value;
            config.OutputMaxSizeK = (int)numericUpDown_outputsize.Value;

            SaveNames(config.AxisNames, 1);
            SaveNames(config.IOInNames, 2);
            SaveNames(config.IOOutNames, 3);

            // Save runs only after every field has been assigned.
            config.Save();

            // Lets a caller of ShowDialog tell a saved dialog apart from a cancelled one.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
