/*
 * Looks up the description of a controller-card or bus error code and shows it in a read-only box.
 * Both constructors keep the controller. The one taking a code also fills the input and queries at
 * once. The Find button repeats FindCode with the current input and radio choice, and the
 * description box shows the outcome, including when there is no controller.
 */
using System;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 错误码查询窗口
    /// </summary>
    public partial class MotionErrorCodeFindForm : Form
    {
        /// <summary>
        /// Controller used for every lookup; when it is null, FindCode only shows a no-card
        /// message.
        /// </summary>
        private MotionControllerBase _Motion = null;

        public MotionErrorCodeFindForm(MotionControllerBase motion)
        {
            InitializeComponent();
            // These replace the designer texts with localized strings, so they must run after
            // InitializeComponent.
            this.label1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_3", "错误码:");
            this.radioButton_card.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_4", "控制卡");
            this.radioButton_bus.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_5", "总线");
            this.button_find.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_6", "查询");
            this.button_close.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_7", "关闭");
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_8", "错误码查询");
            _Motion = motion;
        }

        /// <summary>
        /// 打开时直接查询指定错误码
        /// </summary>
        public MotionErrorCodeFindForm(MotionControllerBase motion, int code)
            : this(motion)
        {
            // The card radio button is checked by default, so this first lookup goes to the card
            // description.
            textBox_code.Text = code.ToString();
            FindCode();
        }

        /// <summary>
        /// 查询错误码, 卡错误码查GetErrorCodeDescription, 总线错误码查BusGetErrorCodeDescription
        /// </summary>
        private void FindCode()
        {
            if (_Motion == null)
            {
                textBox_description.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_1", "未选择控制卡!");
                return;
            }
            // Accepts decimal or hexadecimal ("0x..."), the way the bus codes are shown.
            int code = MotionFormUtil.IntFromString(textBox_code.Text.Trim());
            // When the bus option is checked, the bus lookup runs; in every other case the card
            // lookup runs.
            string desc = radioButton_bus.Checked ? _Motion.BusGetErrorCodeDescription(code) : _Motion.GetErrorCodeDescription(code);
            // A null or empty description is replaced by a not-found message that names the parsed
            // number rather than the raw input text.
            if (string.IsNullOrEmpty(desc))
            {
                desc = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionErrorCodeFindForm_2", "未找到错误码{0}的描述!"), code);
            }
            textBox_description.Text = desc;
        }

        private void button_find_Click(object sender, EventArgs e)
        {
            FindCode();
        }

        private void button_close_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
