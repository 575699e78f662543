using System.Windows.Forms;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 屏蔽鼠标滚轮的数值输入框
    /// </summary>
    public class NumericUpDownEx : NumericUpDown
    {
        /// <summary>
        /// 忽略鼠标滚轮，避免滚动界面时误改数值
        /// </summary>
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            // The base is not called, so the wheel never changes the value.
        }
    }
}
