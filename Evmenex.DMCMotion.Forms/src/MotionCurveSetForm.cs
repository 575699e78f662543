/*
 * A dialog that lets the user switch each data series of a MotionCurveDrawer on or off. On load it
 * builds one checkbox per entry of the drawer's Datas, in list order. OK writes each checkbox
 * state back to the entry at the same index and redraws, while Cancel closes without touching the
 * data.
 */
using System;
using System.Windows.Forms;
using Evmenex.DMCMotion.Util;
using Evmenex.DMCMotion.Forms.Controls;
using DY.Drawing;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 运动曲线设置界面
    /// </summary>
    public partial class MotionCurveSetForm : Form
    {
        private MotionCurveDrawer _Drawer = null;

        public MotionCurveSetForm(MotionCurveDrawer drawer)
        {
            InitializeComponent();
            this._Drawer = drawer;
        }

        private void MotionCurveSetForm_Load(object sender, EventArgs e)
        {
            // With no drawer, the panel stays empty and the form keeps its designer height.
            if (this._Drawer != null)
            {
                for (int index = 0; index < this._Drawer.Datas.Count;index++ )
                {
                    ///添加控件
                    MotionCurveDrawer.DataItem data
                        = this._Drawer.Datas[index];
                    System.Windows.Forms.CheckBox ctl = new System.Windows.Forms.CheckBox();
                    ctl.AutoSize = false;
                    ctl.Width = 50;
                    ctl.Text = data.Name;
                    ctl.Checked = data.Enabled;
                    this.flowLayoutPanel1.Controls.Add(ctl);
                }

                ///检测并调整选择区域的大小
                if (this.flowLayoutPanel1.Controls.Count > 0)
                {
                    // The form height becomes the last checkbox's bottom edge plus 100. For
                    // example, a last checkbox ending at 120 gives a form height of 220.
                    Control ctl = this.flowLayoutPanel1.Controls[
                        this.flowLayoutPanel1.Controls.Count - 1];
                    int h = ctl.Bottom + 100;
                    this.Height = h;
                }
            }
        }

        private void button_ok_Click(object sender, EventArgs e)
        {
            if (this._Drawer != null)
            {
                for (int index = 0; index < this._Drawer.Datas.Count; index++)
                {
                    MotionCurveDrawer.DataItem data
                        = this._Drawer.Datas[index];
                    // Checkbox i is matched to Datas[i] by position, so this relies on the panel
                    // holding only the checkboxes added in the load handler, with Datas keeping
                    // the same count and order since then.
                    System.Windows.Forms.CheckBox ctl 
                        = this.flowLayoutPanel1.Controls[index] as System.Windows.Forms.CheckBox;
                    data.Enabled = ctl.Checked;
                }
                this._Drawer.Draw();
            }
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }

        private void button_cancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }
    }
}
