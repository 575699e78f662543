/*
 * Blocks the mouse wheel on a drop-down list and widens the drop-down part so the longest item
 * fits. WndProc swallows wheel messages before the base control sees them. OnDropDown calls
 * AutoSizeComboBoxItem each time the list opens, so the width follows the current items.
 */
using System;
using System.Drawing; //用于绘图的基本数据类型。命名空间中提供了字体、画笔、大小等

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 屏蔽鼠标滚轮并自动调整下拉框宽度的下拉条
    /// </summary>
    public class ComboBoxEx : System.Windows.Forms.ComboBox
    {
        //在WndProc()事件中拦截消息
        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            const int WM_MOUSEWHEEL = 0x20A; //鼠标滚轮的消息ID
            // The wheel message is dropped without calling the base handler, so the base ComboBox
            // never acts on it.
            if (m.Msg == WM_MOUSEWHEEL) //忽略鼠标滚轮
            {
            }
            else
            {
                base.WndProc(ref m);
            }
        }

        /// <summary>
        /// 当下拉框列表下拉时的事件
        /// </summary>
        protected override void OnDropDown(EventArgs e)
        {
            base.OnDropDown(e);
            // Runs after the base handler on every opening, so items added since the last opening
            // are measured too.
            this.AutoSizeComboBoxItem(this);
        }

        /// <summary>
        /// 自动调整下拉框的宽度
        /// </summary>
        /// <param name="sender">ComboBox</param>
        private void AutoSizeComboBoxItem(object sender)
        {
            if (sender is System.Windows.Forms.ComboBox)
            {
                Graphics gg = Graphics.FromHwnd((sender as System.Windows.Forms.ComboBox).Handle);
                //定义新的字符串格式，用于指定显示文本的格式化大小
                StringFormat mystringformat = new StringFormat(StringFormat.GenericTypographic);

                int i = 0;
                // Padding added to each measured width; DropDownWidth only grows in this loop, it
                // is never reduced.
                int extra = 4;
                if ((sender as System.Windows.Forms.ComboBox).MaxDropDownItems < (sender as System.Windows.Forms.ComboBox).Items.Count)
                {
                    extra = extra + 18; //18为滚动条所占的宽度
                }

                while (i < (sender as System.Windows.Forms.ComboBox).Items.Count) //处理每个条目
                {
                    //关于Graphics.MeasureString方法的详细解释请查看msdn
                    SizeF size = gg.MeasureString((sender as System.Windows.Forms.ComboBox).Items[i].ToString(),
                        (sender as System.Windows.Forms.ComboBox).Font,
                        500,
                        mystringformat);

                    // Example: DropDownWidth 100, more items than MaxDropDownItems so extra is 22,
                    // text 90.3 wide: 90.3 > 78, so the width becomes 90 + 22 = 112 and later
                    // items are compared with 90.
                    if ((size.Width) > (sender as System.Windows.Forms.ComboBox).DropDownWidth - extra)
                    {
                        (sender as System.Windows.Forms.ComboBox).DropDownWidth = Convert.ToInt32(size.Width) + extra;
                    }

                    i++;
                }

                //释放变量
                gg.Dispose();
                mystringformat.Dispose();
            }
        }
    }
}
