/*
 * Static helpers for the motion forms, none of which keep state. ShowResultDialog turns a
 * controller result into message text and passes it to ShowDialog. The other helpers format
 * doubles and hex strings, parse decimal or hex text into integers, and build NumericUpDown fields
 * and label rows for dialog tables.
 */
using System;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using DY.Core.Forms;

namespace Evmenex.DMCMotion.Forms
{
    public static class MotionFormUtil
    {
        public static void ShowResultDialog(MotionControllerResult res)
        {
            string msg = "";
            // Any result not listed leaves msg empty, and the dialog is still shown.
            switch (res)
            {
                case MotionControllerResult.Success:
                    msg = "当前操作成功!";
                    break;
                case MotionControllerResult.Fail:
                    msg = "当前操作失败!";
                    break;
                case MotionControllerResult.Disconnect:
                    msg = "当前未连接控制卡!";
                    break;
                case MotionControllerResult.NotSupported:
                    msg = "当前功能不支持!";
                    break;
                default:
                    break;
            }

            ShowDialog(msg);
        }

        public static void ShowDialog(string msg)
        {
            MessageBoxEx.ShowSystemMessage(msg);
        }

        /// <summary>
        /// 数值转字符串
        /// </summary>
        /// <param name="v"></param>
        /// <returns></returns>
        public static string ValueToString(double v)
        {
            if (v == 0)
                return "0";

            // Values of 1 or more keep at most two decimals, so 3.14159 shows as "3.14". Values
            // below 1, negatives included, fall through to the magnitude checks.
            if (v >= 1)
            {
                return v.ToString("0.##");
            }

            double absV = Math.Abs(v);
            //10的负4次方，保留4个小数点
            if (absV >= 1E-4)
            {
                // For example, 0.00012345 shows as "0.0001". Smaller magnitudes such as 0.0000123
                // go to the scientific form "1.23E-5".
                return v.ToString("0.####");
            }

            //小数-科学记数法
            return v.ToString("0.##E0");
        }

        /// <summary>
        /// 字符串转数值
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        public static int IntFromString(string num)
        {
            if (num == null)
                return 0;

            int val;
            // Hex is recognised by a 0x or 16# prefix. The prefix is stripped and the rest is
            // parsed as hex digits, so "0x1F" gives 31. Unparsable text returns 0, the same as
            // null.
            if (num.StartsWith("0x", StringComparison.CurrentCultureIgnoreCase) || num.StartsWith("16#", StringComparison.CurrentCultureIgnoreCase))
            {
                num = num.Replace("0x", "");
                num = num.Replace("0X", "");
                num = num.Replace("16#", "");
                if (int.TryParse(num, System.Globalization.NumberStyles.AllowHexSpecifier, null, out val))
                {
                    return val;
                }
            }
            else
            {
                if (int.TryParse(num, out val))
                {
                    return val;
                }
            }
            return 0;
        }

        /// <summary>
        /// digits is the minimum width, padded with zeros, so (255, 4) gives "0x00FF".
        /// </summary>
        public static string IntToHexString(int num, int digits)
        {
            //拼接
            return string.Format("0x{0:X" + digits + "}", num);
        }

        public static string IntToHexStringNoPrefix(int num, int digits)
        {
            return string.Format("{0:X" + digits + "}", num);
        }

        //位置值显示格式
        public static string PositionToString(double p)
        {
            // Rounds to three decimals, half away from zero, using the truncated fourth decimal
            // digit. For 1.23456, v1 = 12345 and v2 = 12340, so v3 = 5; num goes from 1234 to
            // 1235, giving "1.235".
            long v1 = (long)(p * 10000);
            long v2 = (long)(p * 1000) * 10;

            long v3 = v1 - v2;

            long num = (long)(p * 1000);
            if (v3 >= 5)
            {
                num++;
            }
            else if (v3 <= -5)
            {
                // For -1.2346, v3 = -6, so num goes from -1234 to -1235.
                num--;
            }

            return ((double)num / 1000).ToString("0.###");
        }

        /// <summary>
        /// 对话框用的数值框：给定小数位和下限，上限100000000
        /// </summary>
        public static NumericUpDown NewNumeric(int decimals, decimal min)
        {
            NumericUpDown n = new NumericUpDown();
            n.DecimalPlaces = decimals;
            n.Minimum = min;
            n.Maximum = 100000000;
            n.Width = 150;
            return n;
        }

        /// <summary>
        /// 在两列的表格中加一行(标签、控件)，两者一同显示或隐藏
        /// </summary>
        public static void AddRow(TableLayoutPanel table, string text, Control control, bool visible)
        {
            Label label = new Label();
            label.Text = text;
            label.AutoSize = true;
            label.Anchor = AnchorStyles.Left;
            label.Visible = visible;
            control.Visible = visible;
            // The label is added before the control so that, in a two-column table, it takes the
            // left cell of the row.
            table.Controls.Add(label);
            table.Controls.Add(control);
        }
    }
}
