/*
 * Shows live analog input readings for every AD channel of the motion controller, both as a table
 * of latest values and as curves over a rolling 10-second window. On load a background thread
 * polls all channels about every 100 ms, appends time-stamped samples to one collection per
 * channel, trims samples older than 10 seconds, and marshals a redraw onto the UI thread. The
 * redraw copies a cached background bitmap of axes, grid and labels, built by DrawADImage and
 * rebuilt on resize, and draws each channel's line over it. Tab activation toggles a pause flag,
 * pausing also clears the samples, and closing the tab clears the running flag so the loop exits.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// AD测试窗体。
    /// </summary>
    public partial class MotionTestADForm : MotionTestTabFormBase
    {
        #region 属性

        /// <summary>
        /// 获取页签标题文本。
        /// </summary>
        public override string TabText
        {
            get { return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestADForm_1", "AD测试"); }
        }

        #endregion

        /// <summary>
        /// Holds two columns, Channel text and Vin double, with one row per AD channel; the grid
        /// binds to it and each redraw writes a channel's newest value into row i.
        /// </summary>
        private DataTable _TableVin = new DataTable();
        /// <summary>
        /// Holds one collection per AD channel, indexed by channel number; each collection is also
        /// the lock object guarding itself between the polling thread and Pause.
        /// </summary>
        private List<SampleCollection> _SampleCurves = new List<SampleCollection>();
        private Thread _ThreadAD = null;
        /// <summary>
        /// Set by RunThreadAD before the thread starts and cleared by StopThreadAD or when the loop
        /// returns; the loop checks it on every pass, so clearing it ends the thread within one
        /// sleep of at most about 1 s.
        /// </summary>
        private bool _IsThreadRunning = false;
        private bool _IsThreadPausing = false;
        /// <summary>
        /// Pixel margins between the bitmap edge and the plot area, horizontally and vertically.
        /// </summary>
        private float _EdgeH = 30;
        private float _EdgeV = 30;
        private float _PlotWidth = 400;
        private float _PlotHeight = 300;
        /// <summary>
        /// Pixels per second horizontally and pixels per unit vertically; DrawADImage recomputes
        /// both from the plot size.
        /// </summary>
        private float _ScaleH = 10;
        private float _ScaleV = 10;
        /// <summary>
        /// Pixel position of time 0 and value 0: the left edge of the plot, centred vertically.
        /// </summary>
        private PointF _POrigin = new PointF();
        /// <summary>
        /// Cached background bitmap; each redraw copies it, and the picture box shows it directly
        /// after Pause or a resize, so replacing the box image must never dispose it.
        /// </summary>
        private Image _BackImage = null;

        public MotionTestADForm(MotionControllerBase motion)
            : base(motion)
        {
            InitializeComponent();

            // Both setup steps read Motion.ADFeature, so without a controller the table and curve
            // list stay empty.
            if (Motion != null)
            {
                InitTableVin();
                InitListCurve();
            }
        }

        private void InitTableVin()
        {
            if (Motion.ADFeature.Num <= 0) return;

            DataTable tb = _TableVin;
            tb.Columns.Clear();

            DataGridView dgv = dataGridView_Vin;
            dgv.AutoGenerateColumns = false;

            DataColumn dc;

            dc = new DataColumn("Channel", typeof(string));
            tb.Columns.Add(dc);

            dc = new DataColumn("Vin", typeof(double));
            tb.Columns.Add(dc);

            int channelNum = Motion.ADFeature.Num;

            // Row order must match channel numbers because the redraw looks up Rows[i] for channel
            // i.
            for (int i = 0; i < channelNum; i++)
            {
                DataRow newRow = tb.NewRow();
                newRow["Channel"] = string.Format("AD {0}", i);
                newRow["Vin"] = 0.0;
                tb.Rows.Add(newRow);
            }
            dgv.DataSource = tb;
        }

        private void InitListCurve()
        {
            if (Motion == null || Motion.ADFeature.Num <= 0) return;

            // One collection per channel; the sampling loop walks _SampleCurves.Count while
            // indexing the per-channel reading array, so the two counts must agree.
            for (int i = 0; i < Motion.ADFeature.Num; i++)
            {
                _SampleCurves.Add(new SampleCollection());
            }
        }

        private void RunThreadAD()
        {
            if (Motion == null || Motion.ADFeature.Num <= 0) return;
            // Prevents a second polling thread while one is still running.
            if (_IsThreadRunning) return;

            _IsThreadRunning = true;
            _ThreadAD = new Thread(() =>
            {
                Thread.Sleep(100);

                RefreshAD();

                // Reset once the loop returns, so RunThreadAD can start a new thread later.
                _IsThreadRunning = false;
            });
            _ThreadAD.IsBackground = true;
            _ThreadAD.Start();
        }

        private void StopThreadAD()
        {
            // Only clears the flag; the thread is not joined and exits on its next check.
            _IsThreadRunning = false;
        }

        private void RefreshAD()
        {
            // Each pass checks conditions in this order: disposed or stopped exits; a frozen
            // manager waits 100 ms; a missing or disconnected controller waits 1 s; pausing waits
            // 1 s; otherwise it samples, redraws and waits 100 ms.
            int channel = Motion.ADFeature.Num;

            MethodInvoker invoker = null;

            while (true)
            {
                if (this.IsDisposed || _IsThreadRunning == false)
                {
                    return;
                }
                else if (MotionControllerContext.Manager.IsFreeze == true)
                {
                    Thread.Sleep(100);
                }
                else if (Motion == null || Motion.IsConnected == false)
                {
                    Thread.Sleep(1000);
                }
                else if (_IsThreadPausing == true)
                {
                    Thread.Sleep(1000);
                }
                else
                {
                    // One timestamp shared by all channels in this pass, so their curves line up
                    // on the time axis.
                    DateTime dt = DateTime.Now;

                    double[] vin = new double[channel];

                    for (int i = 0; i < channel; i++)
                    {
                        Motion.ADGetInput(i, ref vin[i]);
                    }

                    for (int i = 0; i < _SampleCurves.Count; i++)
                    {
                        SampleItem item = new SampleItem();
                        item.DT = dt;
                        item.Value = vin[i];

                        lock (_SampleCurves[i])
                        {
                            _SampleCurves[i].Add(item);

                            // Samples are appended in time order, so the oldest sits at index 0;
                            // drop from the front while it is more than 10 s older than this pass.
                            // Example: at dt 10.1 s a sample from 0.0 s is 10.1 s old and removed,
                            // one from 0.1 s is exactly 10.0 s old and kept, and the loop stops.
                            while (_SampleCurves[i].Count > 0)
                            {
                                TimeSpan ts = dt - _SampleCurves[i][0].DT;
                                if (ts.TotalSeconds > 10)
                                {
                                    _SampleCurves[i].RemoveAt(0);
                                }
                                else
                                {
                                    break;
                                }
                            }
                        }
                    }

                    try
                    {
                        // Built once and reused; it reads fields when it runs, so it always uses
                        // the current samples, scales and background.
                        if (invoker == null) invoker = new MethodInvoker(() =>
                        {
                            // Drawing on a copy keeps the cached background unmodified for the
                            // next pass.
                            Image image = new Bitmap(_BackImage);
                            Graphics g = Graphics.FromImage(image);
                            g.SmoothingMode = SmoothingMode.AntiAlias;

                            for (int i = 0; i < channel; i++)
                            {
                                int count = _SampleCurves[i].Count;
                                // Ends the channel loop at the first channel with no samples, so
                                // later channels are neither updated nor drawn in that pass.
                                if (count <= 0) break;

                                DataRow row = _TableVin.Rows[i];
                                row["Vin"] = _SampleCurves[i][count - 1].Value;

                                if (image != null)
                                {
                                    List<PointF> ps = new List<PointF>();
                                    for (int j = 0; j < count; j++)
                                    {
                                        // x comes from the time since the oldest kept sample and y
                                        // rises from the axis. Example: ScaleH 40 and a sample 2.5
                                        // s after the first gives x = origin.X + 100; ScaleV 10
                                        // and value 3 gives y 30 px above the axis.
                                        float x = _POrigin.X + (float)(_SampleCurves[i][j].DT - _SampleCurves[i][0].DT).TotalSeconds * _ScaleH;
                                        float y = _POrigin.Y - (float)_SampleCurves[i][j].Value * _ScaleV;
                                        ps.Add(new PointF(x, y));
                                    }

                                    // A line is drawn only once a channel has at least three
                                    // points.
                                    if (ps.Count > 2)
                                    {
                                        Color color = MotionContext.Config.GetCurveColor(i);
                                        using (Pen pen = new Pen(color, 1))
                                        {
                                            g.DrawLines(pen, ps.ToArray());
                                        }
                                    }
                                }
                            }

                            g.Dispose();
                            // Swaps in the new frame, then disposes the previous one unless it is
                            // the shared background.
                            Image oldImage = pictureBox_AD.Image;
                            pictureBox_AD.Image = image;
                            if (oldImage != null && oldImage != _BackImage) oldImage.Dispose();
                        });
                        // Invoke runs the redraw on the UI thread and blocks until it finishes;
                        // any exception from it is swallowed and the loop continues to its sleep.
                        this.Invoke(invoker);
                    }
                    catch (Exception)
                    {
                    }

                    Thread.Sleep(100);
                }
            }
        }

        /// <summary>
        /// 恢复。
        /// </summary>
        private void Resume()
        {
            _IsThreadPausing = false;
        }

        /// <summary>
        /// 暂停。
        /// </summary>
        private void Pause()
        {
            _IsThreadPausing = true;
            // Clearing under each collection's lock keeps it from interleaving with an append from
            // the polling thread.
            for (int i = 0; i < _SampleCurves.Count; i++)
            {
                lock (_SampleCurves[i])
                {
                    _SampleCurves[i].Clear();
                }
            }
            // Shows the blank background while paused.
            pictureBox_AD.Image = _BackImage;
        }

        /// <summary>
        /// 关闭。
        /// </summary>
        private void Stop()
        {
            _IsThreadPausing = false;
            StopThreadAD();
        }

        /// <summary>
        /// 在页签激活或关闭时处理。
        /// </summary>
        protected override void OnCurrentTabChanged()
        {
            // The tab becoming current resumes sampling; any other change pauses it and clears the
            // curves.
            if (IsCurrentTab)
            {
                Resume();
            }
            else
            {
                Pause();
            }
        }

        protected override void OnTabClose()
        {
            Stop();
        }

        private void MotionTestADForm_Load(object sender, EventArgs e)
        {
            RunThreadAD();

            // The initial background also sets the origin and scales that the redraw needs.
            pictureBox_AD.Image = DrawADImage(pictureBox_AD.Width, pictureBox_AD.Height, pictureBox_AD.BackColor);
        }

        /// <summary>
        /// Fills the background, recomputes origin, plot size and scales, draws axes, grid, axis
        /// labels and a colour legend, and caches the result in _BackImage; a zero or negative size
        /// yields null and clears the cache.
        /// </summary>
        private Image DrawADImage(int width, int height, Color backColor)
        {
            if (width <= 0 || height <= 0)
            {
                _BackImage = null;
                return null;
            }

            Bitmap image = new Bitmap(width, height);
            Graphics g = Graphics.FromImage(image);
            g.FillRectangle(new SolidBrush(backColor), new Rectangle(0, 0, width, height));

            _POrigin = new PointF(_EdgeH, _EdgeV + (pictureBox_AD.Height - _EdgeV * 2) / 2);
            _PlotWidth = width - _EdgeH * 2;
            _PlotHeight = height - _EdgeV * 2;
            // The width spans 10 seconds and the height 30 units, ±15. Example: a 460×360 box with
            // 30 px margins gives a 400×300 plot, ScaleH 40 px/s and ScaleV 10 px per unit.
            _ScaleH = _PlotWidth / 10;
            _ScaleV = _PlotHeight / 30;

            g.DrawLine(new Pen(Color.Black, 1), _POrigin, new PointF(_POrigin.X + _PlotWidth, _POrigin.Y));
            g.DrawLine(new Pen(Color.Black, 1), new PointF(_POrigin.X, _EdgeV), new PointF(_POrigin.X, _EdgeV + _PlotHeight));

            // One dark grey line per unit, 15 above and 15 below the zero axis.
            for (int i = 0; i < 15; i++)
            {
                g.DrawLine(new Pen(Color.DarkGray, 1), new PointF(_POrigin.X, _POrigin.Y + _ScaleV * (i + 1)), new PointF(_POrigin.X + _PlotWidth, _POrigin.Y + _ScaleV * (i + 1)));
                g.DrawLine(new Pen(Color.DarkGray, 1), new PointF(_POrigin.X, _POrigin.Y - _ScaleV * (i + 1)), new PointF(_POrigin.X + _PlotWidth, _POrigin.Y - _ScaleV * (i + 1)));
            }

            // One light grey vertical line per second, ten in all.
            for (int i = 0; i < 10; i++)
            {
                g.DrawLine(new Pen(Color.LightGray, 1), new PointF(_POrigin.X + _ScaleH * (i + 1), _EdgeV), new PointF(_POrigin.X + _ScaleH * (i + 1), _EdgeV + _PlotHeight));
            }

            Font font = new Font("宋体", 9);
            SolidBrush brush = new SolidBrush(Color.Blue);

            string text = "0";
            SizeF sizeText = g.MeasureString(text, font);
            PointF pointText = new PointF(_POrigin.X - sizeText.Width, _POrigin.Y - sizeText.Height / 2);
            g.DrawString(text, font, brush, pointText);

            // Value labels sit right-aligned just left of the vertical axis, centred on each grid
            // line.
            for (int i = 0; i < 15; i++)
            {
                text = (i + 1).ToString();
                sizeText = g.MeasureString(text, font);
                pointText = new PointF(_POrigin.X - sizeText.Width, _POrigin.Y - sizeText.Height / 2 - (i + 1) * _ScaleV);
                g.DrawString(text, font, brush, pointText);

                text = (-(i + 1)).ToString();
                sizeText = g.MeasureString(text, font);
                pointText = new PointF(_POrigin.X - sizeText.Width, _POrigin.Y - sizeText.Height / 2 + (i + 1) * _ScaleV);
                g.DrawString(text, font, brush, pointText);
            }

            // Time labels 1.0 to 10.0 are centred under the vertical grid lines, 5 px below the
            // plot.
            for (int i = 0; i < 10; i++)
            {
                text = string.Format("{0:0.0}", i + 1);
                sizeText = g.MeasureString(text, font);
                pointText = new PointF(_POrigin.X - sizeText.Width / 2 + (i + 1) * _ScaleH, _EdgeV + _PlotHeight + 5);
                g.DrawString(text, font, brush, pointText);
            }

            if (Motion != null)
            {
                // Legend entries stack at the top right, each in the same colour its channel's
                // curve uses.
                for (int i = 0; i < Motion.ADFeature.Num; i++)
                {
                    text = string.Format("AD{0}", i);
                    sizeText = g.MeasureString(text, this.Font);
                    Color color = MotionContext.Config.GetCurveColor(i);
                    g.DrawString(text, this.Font, new SolidBrush(color), new PointF(width - sizeText.Width, _EdgeV + i * (sizeText.Height + 5)));
                }
            }

            this._BackImage = image;

            return image;
        }

        private void pictureBox_AD_SizeChanged(object sender, EventArgs e)
        {
            // Rebuilding on resize keeps the scales and origin in step with the new size; the next
            // redraw copies the new background.
            pictureBox_AD.Image = DrawADImage(pictureBox_AD.Width, pictureBox_AD.Height, pictureBox_AD.BackColor);
        }

        /// <summary>
        /// Typed wrapper over CollectionBase's list; Count, Clear and RemoveAt come from the base
        /// class.
        /// </summary>
        protected class SampleCollection : CollectionBase
        {
            public SampleItem this[int index]
            {
                get { return InnerList[index] as SampleItem; }
            }
            public void Add(SampleItem item)
            {
                InnerList.Add(item);
            }
            public void Remove(SampleItem item)
            {
                InnerList.Remove(item);
            }
            public int IndexOf(SampleItem item)
            {
                return InnerList.IndexOf(item);
            }
        }

        /// <summary>
        /// One reading: its timestamp and value; DT starts as the creation time and the polling
        /// loop overwrites it with the pass timestamp.
        /// </summary>
        protected class SampleItem
        {
            private DateTime _DT = DateTime.Now;
            public DateTime DT
            {
                get { return _DT; }
                set { _DT = value; }
            }

            private double _Value = 0.0;
            public double Value
            {
                get { return _Value; }
                set { _Value = value; }
            }
        }
    }
}
