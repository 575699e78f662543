/*
 * Dialog that shows one checkbox per axis from a bool array and, on OK, writes the checks back
 * into that same array. Callers set AxisSelected before showing it and keep their own reference,
 * so they see the result without reading the property again. Cancel leaves the array untouched.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 运动轴选择
    /// </summary>
    public class MotionTestSelectAxisForm : Form
    {
        /// <summary>
        /// Starts empty so OK before any assignment writes nothing.
        /// </summary>
        private bool[] _AxisSelected = new bool[0];

        private CheckedListBox checkedListBox_axis;
        private Button button_all;
        private Button button_none;
        private Button button_ok;
        private Button button_cancel;

        /// <summary>
        /// 初始化
        /// </summary>
        public MotionTestSelectAxisForm()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.checkedListBox_axis = new CheckedListBox();
            this.checkedListBox_axis.Name = "checkedListBox_axis";
            this.button_all = new Button();
            this.button_all.Name = "button_all";
            this.button_none = new Button();
            this.button_none.Name = "button_none";
            this.button_ok = new Button();
            this.button_ok.Name = "button_ok";
            this.button_cancel = new Button();
            this.button_cancel.Name = "button_cancel";
            this.SuspendLayout();

            this.checkedListBox_axis.CheckOnClick = true;
            this.checkedListBox_axis.Location = new Point(12, 12);
            this.checkedListBox_axis.Size = new Size(200, 260);

            this.button_all.Location = new Point(224, 12);
            this.button_all.Size = new Size(75, 25);
            this.button_all.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSelectAxisForm_2", "全选");
            this.button_all.Click += new EventHandler(this.button_all_Click);

            this.button_none.Location = new Point(224, 43);
            this.button_none.Size = new Size(75, 25);
            this.button_none.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSelectAxisForm_3", "全不选");
            this.button_none.Click += new EventHandler(this.button_none_Click);

            this.button_ok.Location = new Point(224, 216);
            this.button_ok.Size = new Size(75, 25);
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSelectAxisForm_4", "确定");
            this.button_ok.Click += new EventHandler(this.button_ok_Click);

            this.button_cancel.DialogResult = DialogResult.Cancel;
            this.button_cancel.Location = new Point(224, 247);
            this.button_cancel.Size = new Size(75, 25);
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSelectAxisForm_5", "取消");

            this.AcceptButton = this.button_ok;
            this.CancelButton = this.button_cancel;
            this.ClientSize = new Size(311, 284);
            this.Controls.Add(this.checkedListBox_axis);
            this.Controls.Add(this.button_all);
            this.Controls.Add(this.button_none);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.button_cancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestSelectAxisForm_1", "运动轴选择");
            this.ResumeLayout(false);
        }

        /// <summary>
        /// 获取或设置各轴的选择状态，确定时写回同一个数组
        /// </summary>
        public bool[] AxisSelected
        {
            get { return _AxisSelected; }
            set
            {
                // A null array becomes empty and the list shows no axes.
                _AxisSelected = value ?? new bool[0];
                checkedListBox_axis.Items.Clear();
                for (int i = 0; i < _AxisSelected.Length; i++)
                {
                    checkedListBox_axis.Items.Add(MotionContext.GetAxisName(i), _AxisSelected[i]);
                }
            }
        }

        private void button_all_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < checkedListBox_axis.Items.Count; i++)
            {
                checkedListBox_axis.SetItemChecked(i, true);
            }
        }

        private void button_none_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < checkedListBox_axis.Items.Count; i++)
            {
                checkedListBox_axis.SetItemChecked(i, false);
            }
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            // Item count equals the array length because the setter added one item per element.
            for (int i = 0; i < _AxisSelected.Length; i++)
            {
                _AxisSelected[i] = checkedListBox_axis.GetItemChecked(i);
            }
            // DialogResult OK tells ShowDialog callers to apply the changed array.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
    }
}
