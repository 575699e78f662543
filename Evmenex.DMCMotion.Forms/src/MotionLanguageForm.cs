/*
 * Lets the user choose between Chinese and English. On load the radio buttons mirror
 * MotionContext.IsLanguageCN, and OK writes the matching culture name into MotionContext.Config
 * and saves it before closing with DialogResult.OK.
 */
using System;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 语言选择窗口
    /// </summary>
    public partial class MotionLanguageForm : Form
    {
        public MotionLanguageForm()
        {
            InitializeComponent();
            this.groupBox1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionLanguageForm_1", "语言");
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionLanguageForm_2", "重启软件后生效.");
            this.button_ok.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionLanguageForm_3", "确定");
            this.button_cancel.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionLanguageForm_4", "取消");
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionLanguageForm_5", "语言设置");
        }

        private void MotionLanguageForm_Load(object sender, EventArgs e)
        {
            radioButton_cn.Checked = MotionContext.IsLanguageCN;
            radioButton_en.Checked = !MotionContext.IsLanguageCN;
        }

        /// <summary>
        /// 保存语言, 重启软件后生效
        /// </summary>
        private void button_ok_Click(object sender, EventArgs e)
        {
            // Anything other than English being checked saves zh-CN.
            MotionContext.Config.CultureName = radioButton_en.Checked ? "en-US" : "zh-CN";
            MotionContext.Config.Save();
            // DialogResult is set before Close so the caller of ShowDialog can tell a saved choice
            // from a cancel.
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
