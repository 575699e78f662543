/*
 * Base for curve windows that read a card on a background thread and redraw periodically. Start
 * stops any earlier run, clears the curves, takes a first sample on the calling thread, then
 * starts a thread that samples about every 10 ms and calls DrawCurves at most once per 100 ms.
 * Stop clears the flag and joins that thread, which takes a last sample and draws before it exits.
 * Subclasses fill in InitCurves, ClearCurves, Sample and DrawCurves. Apart from that first call,
 * Sample and DrawCurves run on the sampling thread. Changing the card or closing the form stops
 * sampling.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 曲线窗口基类：在 Start 与 Stop 之间周期读取控制卡并绘制
    /// </summary>
    public class MotionCurveFormBase : Form
    {
        /// <summary>
        /// 采样周期(ms)
        /// </summary>
        private const int SampleIntervalMs = 10;

        /// <summary>
        /// 刷新周期(ms)
        /// </summary>
        private const int DrawIntervalMs = 100;

        private MotionControllerBase _Motion = null;
        private Thread _Thread = null;
        /// <summary>
        /// Volatile so the sampling loop sees Stop clearing the flag without a cached read.
        /// </summary>
        private volatile bool _IsRunning = false;

        /// <summary>
        /// 工具按钮区
        /// </summary>
        protected FlowLayoutPanel ToolPanel = new FlowLayoutPanel();

        /// <summary>
        /// 运动控制卡，换卡时重建曲线
        /// </summary>
        public MotionControllerBase Motion
        {
            get { return _Motion; }
            set
            {
                // Assigning the same card does nothing. A different card stops sampling first, so
                // the old thread has ended before the curves are rebuilt; sampling is not
                // restarted.
                if (_Motion != value)
                {
                    Stop();
                    _Motion = value;
                    InitCurves();
                }
            }
        }

        public MotionCurveFormBase()
        {
            this.ToolPanel.Dock = DockStyle.Top;
            this.ToolPanel.AutoSize = true;
            this.ToolPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.ToolPanel);

            this.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Size = new Size(320, 260);
            this.FormClosed += new FormClosedEventHandler(MotionCurveFormBase_FormClosed);
        }

        /// <summary>
        /// 增加一个工具按钮
        /// </summary>
        protected Button AddToolButton(string text, EventHandler click)
        {
            Button button = new Button();
            button.AutoSize = true;
            button.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button.Text = text;
            button.Click += click;
            this.ToolPanel.Controls.Add(button);
            return button;
        }

        /// <summary>
        /// 开始采样，已在采样时从头开始
        /// </summary>
        public virtual void Start()
        {
            // Joining any earlier thread here ensures there is never more than one sampling
            // thread.
            Stop();

            MotionControllerBase motion = _Motion;
            // With no connected card it returns stopped, and the old curves stay as they were.
            if (motion == null || !motion.IsConnected)
                return;

            ClearCurves();
            // The first sample is taken here, so the curves start where the card is when started.
            Sample(motion, 0);
            _IsRunning = true;
            // The thread reads the captured local card, not _Motion.
            _Thread = new Thread(() => RunSample(motion));
            // A background thread does not keep the process alive at exit.
            _Thread.IsBackground = true;
            _Thread.Start();
        }

        /// <summary>
        /// 停止采样，返回时最后的采样已绘制
        /// </summary>
        public virtual void Stop()
        {
            _IsRunning = false;
            if (_Thread != null)
            {
                // Blocks until the loop sees the flag, which can take one sleep plus the final
                // sample and DrawCurves.
                _Thread.Join();
                _Thread = null;
            }
        }

        /// <summary>
        /// 按当前控制卡建立曲线
        /// </summary>
        protected virtual void InitCurves()
        {
        }

        /// <summary>
        /// 清除上次的采样
        /// </summary>
        protected virtual void ClearCurves()
        {
        }

        /// <summary>
        /// 读取一次控制卡并追加采样点
        /// </summary>
        /// <param name="motion">运动控制卡</param>
        /// <param name="time">从开始起的时间(s)</param>
        protected virtual void Sample(MotionControllerBase motion, double time)
        {
        }

        /// <summary>
        /// 重绘曲线
        /// </summary>
        protected virtual void DrawCurves()
        {
        }

        /// <summary>
        /// 采样线程
        /// </summary>
        private void RunSample(MotionControllerBase motion)
        {
            // Times are seconds from the start of this thread; the sample taken in Start used 0.
            Stopwatch sw = Stopwatch.StartNew();
            long lastDraw = 0;
            // Waits one interval first, so the second sample follows the one taken in Start.
            Thread.Sleep(SampleIntervalMs);
            while (_IsRunning && !this.IsDisposed)
            {
                // The manager is frozen while the cards are reset.
                if (MotionControllerContext.Manager.IsFreeze || !motion.IsConnected)
                {
                    // While frozen or disconnected, nothing is sampled or drawn and the state is
                    // polled every 100 ms, but the clock keeps running, which leaves a time gap.
                    Thread.Sleep(100);
                    continue;
                }

                Sample(motion, sw.Elapsed.TotalSeconds);
                // Example: with a 10 ms sleep plus reading time, roughly every ninth or tenth
                // sample triggers a redraw.
                if (sw.ElapsedMilliseconds - lastDraw >= DrawIntervalMs)
                {
                    lastDraw = sw.ElapsedMilliseconds;
                    DrawCurves();
                }
                Thread.Sleep(SampleIntervalMs);
            }
            // One more sample, so the curves end where the card is when stopped.
            if (motion.IsConnected)
            {
                Sample(motion, sw.Elapsed.TotalSeconds);
            }
            DrawCurves();
        }

        private void MotionCurveFormBase_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Ends the thread when the window closes, so it stops touching the form.
            Stop();
        }
    }

    /// <summary>
    /// 二维曲线窗口基类：曲线面板和设置按钮
    /// </summary>
    public class MotionCurve2DFormBase : MotionCurveFormBase
    {
        /// <summary>
        /// 曲线面板
        /// </summary>
        protected MotionCurvePanel CurvePanel = new MotionCurvePanel();

        public MotionCurve2DFormBase()
        {
            this.CurvePanel.Name = "motionCurvePanel1";
            this.CurvePanel.Dock = DockStyle.Fill;
            this.Controls.Add(this.CurvePanel);
            // Docking is laid out in reverse z-order, so bringing the Fill panel to the front lets
            // it take the space left below the top-docked tool panel.
            this.CurvePanel.BringToFront();

            AddToolButton(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionCurveFormBase_1", "设置"), new EventHandler(button_set_Click));
        }

        protected override void ClearCurves()
        {
            this.CurvePanel.Drawer.ClearPoints();
        }

        protected override void DrawCurves()
        {
            this.CurvePanel.Drawer.Draw();
        }

        private void button_set_Click(object sender, EventArgs e)
        {
            // The settings dialog gets the live drawer, so its changes apply to this panel.
            MotionCurveSetForm form = new MotionCurveSetForm(this.CurvePanel.Drawer);
            form.ShowDialog(this);
        }
    }
}
