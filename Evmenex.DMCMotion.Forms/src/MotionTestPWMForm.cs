/*
 * Shows a tab that reads, edits and writes the PWM output of a motion controller, and draws a
 * two-period preview of the wave. When the tab loads, the controller's enable flag and the
 * selected channel's duty cycle and frequency are read into private fields and then pushed into
 * the controls. After that, control events update only those fields and redraw the preview.
 * Nothing reaches the controller until the Set button is clicked, which sends the fields. The
 * config is loaded at construction and saved when the tab closes.
 */
using System;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;

using DY.Core.Configs;

using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    public partial class MotionTestPWMForm : MotionTestTabFormBase
    {
        public override string TabText
        {
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestPWMForm_1", "PWM测试"); }
        }

        /// <summary>
        /// PWM 配置
        /// </summary>
        [Serializable]
        public class PWMConfig : ConfigBase
        {
            /// <summary>
            /// 保存配置
            /// </summary>
            /// <returns></returns>
            public override bool Save()
            {
                return this.Save(MotionContext.GetSetPath("pwm.config"));
            }

            public static PWMConfig Load()
            {
                // Anything ConfigBase.Load returns that is not a PWMConfig, including null, is
                // replaced by a new default config, so callers never get null.
                PWMConfig config = ConfigBase.Load(MotionContext.GetSetPath("pwm.config")) as PWMConfig;
                if (config == null)
                {
                    config = new PWMConfig();
                }

                return config;
            }
        }

        #region 私有成员

        private PWMConfig _Config = null;
        /// <summary>
        /// Working copies of what the controls show; button_set sends these fields, not the
        /// controls' own values.
        /// </summary>
        private bool _PwmEnable = false;
        private int _PwmNo = 0;
        private double _PwmDutyCycle = 0;
        private double _PwmFreq = 0;
        /// <summary>
        /// True only while InitUi fills the channel list, so the SelectedIndexChanged it triggers
        /// does not read the controller.
        /// </summary>
        private bool _IsInit=false;
        #endregion

        public MotionTestPWMForm(MotionControllerBase motion)
            : base(motion)
        {
            InitializeComponent();

            // The config is loaded even without a controller, so OnTabClose never works on a null
            // _Config; InitUi needs Motion because it reads PWMFeature.Num.
            _Config = PWMConfig.Load();

            if (this.Motion != null)
            {
                this.InitUi();
            }
        }

        private void InitUi()
        {
            this._IsInit = true;
            // One item per channel; with zero channels the list stays empty and nothing is
            // selected, and _PwmNo stays 0 because the handler is suppressed.
            int cnt = this.Motion.PWMFeature.Num;
            this.comboBox_PwmChannel.Items.Clear();
            for (int i = 0; i < cnt; i++)
            {
                this.comboBox_PwmChannel.Items.Add(string.Format("PWM {0}", i));
            }
            if (this.comboBox_PwmChannel.Items.Count > 0)
            {
                this.comboBox_PwmChannel.SelectedIndex = 0;
            }
            _IsInit = false;
        }

        /// <summary>
        /// 获取PWM配置信息
        /// </summary>
        private void GetPwmSetting()
        {
            // Without a controller or with no channels, the fields and controls keep their current
            // values.
            if (this.Motion == null || this.Motion.PWMFeature.Num <= 0) return;
            this.Motion.PWMGetEnable(ref _PwmEnable);
            this.checkBox_PwmEnable.Checked = _PwmEnable;
            this.Motion.PWMGetOutput(_PwmNo, ref _PwmDutyCycle, ref _PwmFreq);
            // Setting the control raises ValueChanged when the value differs, which moves the
            // track bar and rounds the field down to hundredths: a read value of 0.257 becomes
            // track bar 25 and _PwmDutyCycle 0.25.
            this.numericUpDown_PwmDutyCycle.Value = (decimal)_PwmDutyCycle;
            this.numericUpDown_Frequency.Value =(decimal)_PwmFreq;
        }

        private void MotionTestPWMForm_Load(object sender, EventArgs e)
        {}
        private void MotionTestPWMForm_FormClosed(object sender, FormClosedEventArgs e)
        {}

        #region 标签页事件
        protected override void OnTabLoad()
        {
            // Drawn explicitly here because the ValueChanged handlers do not fire when the values
            // read equal the current ones, or when nothing is read.
            this.GetPwmSetting();
            this.DrawPwmImage(_PwmDutyCycle, _PwmFreq);
        }

        protected override void OnTabClose()
        {
            if (this.Motion != null)
            {
                this._Config.Save();
            }
        }

        #endregion

        #region PWM 设置

        private void checkBox_PwmEnable_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chk = sender as CheckBox;
            // Only records the choice; GetPwmSetting also lands here when it sets Checked, which
            // keeps the field in step with the controller.
            this._PwmEnable = chk.Checked;
        }

        private void comboBox_PwmChannel_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_IsInit) return;
            ComboBox comboBox = sender as ComboBox;
            // Selecting a channel reloads that channel's duty and frequency from the controller,
            // which overwrites unsent edits made for the previous channel.
            this._PwmNo = comboBox.SelectedIndex;
            this.GetPwmSetting();
        }

        private void numericUpDown_PwmDutyCycle_ValueChanged(object sender, EventArgs e)
        {
            NumericUpDown upDown = sender as NumericUpDown;
            //修改滑块
            this.trackBar_PwmDutyCycle.Value = (int)(upDown.Value * 100);
            // Duty 0..1 maps to track bar 0..100, and the field is read back from the track bar:
            // 0.37 gives 37 and 0.37, while 0.375 gives 37 and 0.37.
            this._PwmDutyCycle = trackBar_PwmDutyCycle.Value / 100.0;
            this.DrawPwmImage(_PwmDutyCycle, _PwmFreq);
        }

        private void trackBar_PwmDutyCycle_Scroll(object sender, EventArgs e)
        {
            // Only user scrolling raises Scroll, so setting the track bar from the numeric handler
            // does not loop back; 37 becomes 0.37, and the numeric ValueChanged then updates the
            // field and redraws.
            TrackBar trackBar = sender as TrackBar;
            //修改P数值
            this.numericUpDown_PwmDutyCycle.Value = (decimal)trackBar.Value / 100;
        }

        private void numericUpDown_Frequency_ValueChanged(object sender, EventArgs e)
        {
            NumericUpDown upDown = sender as NumericUpDown;
            // The preview labels treat this value as per second and show 1000/frequency as
            // milliseconds.
            this._PwmFreq =(double) upDown.Value ;
            this.DrawPwmImage(_PwmDutyCycle, _PwmFreq);
        }

        private void button_set_Click(object sender, EventArgs e)
        {
            if (this.Motion == null || this.Motion.PWMFeature.Num <= 0) return;
            // Enable is sent without a channel number, then the duty and frequency go to the
            // selected channel.
            this.Motion.PWMSetEnable(this._PwmEnable);
            this.Motion.PWMSetOutput(_PwmNo, _PwmDutyCycle, _PwmFreq);
        }

        /// <summary>
        /// 绘制PWM图形
        /// </summary>
        /// <param name="duty">占空比</param>
        /// <param name="frequency">频率</param>
        private void DrawPwmImage(double duty, double frequency)
        {
            Pen redPen = new Pen(Color.Red, 1);
            redPen.CustomEndCap = new AdjustableArrowCap(5, 5);
            Pen bluePen = new Pen(Color.Blue, 1);


            int w = this.pictureBox_Pwm.Width;
            int h = this.pictureBox_Pwm.Height;

            // Fixed pixel layout: the axes meet at (30, h-60), one period is 250 px wide and the
            // high level sits 250 px above the baseline, whatever the picture box size.
            int padding = 30;
            int bottom_padding = 60;
            int period_pixel = 250;
            int full_pixel = 250;

            Color color = this.pictureBox_Pwm.BackColor;

            // A collapsed picture box yields no image, because Bitmap needs a positive width and
            // height.
            if (w <= 0 || h <= 0) return;
            Bitmap bitmap = new Bitmap(w, h);
            Graphics graphics = Graphics.FromImage(bitmap);
            graphics.SmoothingMode = SmoothingMode.AntiAlias;

            graphics.FillRectangle(new SolidBrush(color), new Rectangle(0, 0, w, h));

            Point start = new Point(padding, h - bottom_padding);
            graphics.DrawLine(redPen, start, new Point(w - padding, start.Y));
            graphics.DrawLine(redPen, start, new Point(start.X, bottom_padding));

            if (frequency != 0)
            {
                //绘制PWM波形
                if (duty == 0)
                {
                    Point p1 = start;
                    Point p2 = new Point(period_pixel * 2 + p1.X, start.Y);
                    graphics.DrawLine(bluePen, p1, p2);
                }
                else if (duty == 1)
                {
                    Point p1 = new Point(start.X, start.Y - full_pixel);
                    Point p2 = new Point(period_pixel * 2 + p1.X, start.Y - full_pixel);
                    graphics.DrawLine(bluePen, p1, p2);
                }
                else
                {
                    // Two periods drawn as a 9-point step line that rises at each period start and
                    // falls after duty of the period. For duty 0.4 the rises are at x=30 and
                    // x=280, the falls at x=130 and x=380, and the line ends at x=530.
                    Point[] data = new Point[9]{   
                            start,
                            new Point( start.X,start.Y - full_pixel),
                            new Point((int)( start.X + period_pixel * duty ) ,start.Y - full_pixel),
                            new Point((int)( start.X + period_pixel * duty ),start.Y),
                            new Point( start.X + period_pixel,start.Y),
                            new Point( start.X + period_pixel,start.Y - full_pixel),
                            new Point((int)( start.X + period_pixel + period_pixel *duty ),start.Y - full_pixel),
                            new Point((int)( start.X + period_pixel + period_pixel *duty ),start.Y),
                            new Point( start.X + period_pixel * 2,start.Y)                           
                       };
                    graphics.DrawLines(bluePen, data);
                }
            }

            //绘制时间轴信息
            Font font = new Font("宋体", 9);
            SolidBrush brush = new SolidBrush(Color.Blue);
            graphics.DrawString("ms(T)", font, brush, new Point(w - padding, start.Y + 5));
           
            // Period in milliseconds: 1000 Hz gives labels 1(1T) and 2(2T), and 3 Hz gives
            // 333.3(1T) and 666.7(2T). At 0 the division yields infinity, but the numbers are left
            // out of the labels.
            double period =1000/frequency;
            string f1 = string.Format("{0}(1T)", frequency == 0 ? null : period.ToString("0.#"));
            SizeF s1 = graphics.MeasureString(f1, font);
            // Each label is centred under its period boundary, at x=280 and x=530.
            PointF p1xt = new PointF(start.X + period_pixel - s1.Width / 2, start.Y + 5);
            graphics.DrawString(f1, font, brush, p1xt);

            string f2 = string.Format("{0}(2T)", frequency == 0 ? null : (period *2).ToString("0.#"));
            SizeF s2 = graphics.MeasureString(f2, font);
            PointF p2xt = new PointF(start.X + period_pixel * 2 - s2.Width / 2, start.Y + 5);
            graphics.DrawString(f2, font, brush, p2xt);
           

            this.pictureBox_Pwm.Image = bitmap;
        }

        private void pictureBox_Pwm_SizeChanged(object sender, EventArgs e)
        {
            // Redraws so the axes follow the new height and width.
            this.DrawPwmImage(_PwmDutyCycle, _PwmFreq);
        }

        #endregion
    }
}
