/*
 * Tests that the curve, path and trace windows record what a simulated pulse card does while it
 * moves. Each test takes the connected card with model id 0x3800, rescanning if needed. It sets a
 * profile on the axes it uses and zeroes their positions, then starts the window's capture and
 * issues a move. It waits until the axes stop, stops the capture and checks either the series held
 * by the panel's drawer or the pixels the drawer painted. The "SimulatedCards" collection makes
 * these tests run one after another with the other tests that rescan or reset the same cards.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using DY.Drawing;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;
using Xunit;

namespace Forms.Tests
{
    /// <summary>
    /// The curve, path and trace windows sampling the simulated pulse card (0x3800).
    /// </summary>
    [Collection("SimulatedCards")]
    public class CurveTests
    {
        /// <summary>
        /// The pulse card, scanning again when no connected one is at hand (another test may have
        /// closed the cards).
        /// </summary>
        private static MotionControllerBase OpenCard()
        {
            // The manager is shared through MotionControllerContext, so a card that an earlier
            // test closed is still listed but reports IsConnected false.
            MotionControllerManager manager = MotionControllerContext.Manager;
            MotionControllerBase card = FindCard(manager);
            // A missing card and a disconnected card are handled the same way: Init rescans and
            // the search runs once more.
            if (card == null || !card.IsConnected)
            {
                manager.Init();
                card = FindCard(manager);
            }
            // Fails here when no connected 0x3800 card exists even after the rescan, instead of
            // failing later on a null card.
            Assert.True(card != null && card.IsConnected);
            return card;
        }

        private static MotionControllerBase FindCard(MotionControllerManager manager)
        {
            // Returns the first listed card whose model id is 0x3800, or null when none is listed.
            for (int i = 0; i < manager.Items.Count; i++)
            {
                if (manager.Items[i].ControllerFeature.ModelId == 0x3800)
                    return manager.Items[i];
            }
            return null;
        }

        /// <summary>
        /// Gives every listed axis the same profile (speed 10000, acceleration and deceleration
        /// 0.05) and zeroes both its command and encoder position. The curves therefore start at 0,
        /// and the speed test can look for the 10000 plateau.
        /// </summary>
        private static void Prepare(MotionControllerBase motion, params int[] axes)
        {
            foreach (int axis in axes)
            {
                MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
                profile.Speed = 10000;
                profile.Acc = 0.05;
                profile.Dec = 0.05;
                Assert.Equal(MotionControllerResult.Success, motion.SetMoveProfile(axis, profile));
                Assert.Equal(MotionControllerResult.Success, motion.SetPosition(axis, 0));
                motion.SetEncoderPosition(axis, 0);
            }
        }

        private static void WaitStopped(MotionControllerBase motion, params int[] axes)
        {
            // A single deadline covers all axes, so the limit is 10 seconds in total rather than
            // 10 seconds per axis.
            DateTime end = DateTime.Now.AddSeconds(10);
            foreach (int axis in axes)
            {
                // Starting at true makes each axis wait at least one 20 ms sleep and one IsMoving
                // poll before it can count as stopped.
                bool moving = true;
                while (moving && DateTime.Now < end)
                {
                    Thread.Sleep(20);
                    motion.IsMoving(axis, ref moving);
                }
                // Reached with moving still true only when the deadline passed first.
                Assert.False(moving);
            }
            // Leaves 50 ms after the last axis stops before the caller stops the capture.
            Thread.Sleep(50);
        }

        private static T Find<T>(Form form, string name) where T : Control
        {
            // Searches the whole control tree by name and takes the first match. A name that does
            // not exist throws IndexOutOfRangeException, and a control of another type throws
            // InvalidCastException.
            return (T)form.Controls.Find(name, true)[0];
        }

        private static int CountPixels(Image image, Color color)
        {
            // Copies the image into a Bitmap so GetPixel can read it. Each pixel is compared by
            // its full ARGB value, so the alpha channel must match as well.
            Bitmap bitmap = new Bitmap(image);
            int count = 0;
            for (int x = 0; x < bitmap.Width; x++)
                for (int y = 0; y < bitmap.Height; y++)
                    if (bitmap.GetPixel(x, y).ToArgb() == color.ToArgb())
                        count++;
            return count;
        }

        [Fact]
        public void PositionCurveFollowsAPointMove()
        {
            MotionControllerBase motion = OpenCard();
            Prepare(motion, 0);
            // The capture starts before PMove, so the first sample is taken at position 0.
            using (MotionCurvePositionForm form = new MotionCurvePositionForm())
            {
                form.Motion = motion;
                form.Start();
                Assert.Equal(MotionControllerResult.Success, motion.PMove(0, 2000, true));
                WaitStopped(motion, 0);
                form.Stop();

                // Series 0 holds axis 0's position and is named "P0".
                MotionCurveDrawer.DataItem p0 = Find<MotionCurvePanel>(form, "motionCurvePanel1").Drawer.Datas[0];
                Assert.Equal("P0", p0.Name);
                List<PointF> points = p0.Points;
                Assert.Equal(0, points[0].Y, 3);
                Assert.Equal(2000, points[points.Count - 1].Y, 3);
                // A point strictly between 100 and 1900 proves that samples were taken during the
                // move, not only at its start and end.
                Assert.Contains(points, p => p.Y > 100 && p.Y < 1900);
                // X (time) must rise strictly. Y may only stay level or rise, because the single
                // move goes from 0 up to 2000.
                for (int i = 1; i < points.Count; i++)
                {
                    Assert.True(points[i].X > points[i - 1].X);
                    Assert.True(points[i].Y >= points[i - 1].Y);
                }
            }
        }

        [Fact]
        public void SpeedCurveShowsTheSpeedAndTheDAOutput()
        {
            MotionControllerBase motion = OpenCard();
            Prepare(motion, 1);
            // The DA output is set to 2.5 before the capture starts, so every DA sample should
            // read 2.5.
            motion.DASetOutput(0, 2.5);
            using (MotionCurveSpeedForm form = new MotionCurveSpeedForm())
            {
                form.Motion = motion;
                form.DAEnabled = true;
                form.Start();
                Assert.Equal(MotionControllerResult.Success, motion.PMove(1, 3000, true));
                WaitStopped(motion, 1);
                form.Stop();

                MotionCurveDrawer drawer = Find<MotionCurvePanel>(form, "motionCurvePanel1").Drawer;
                // Series 1 is axis 1's speed. It must reach the profile speed of 10000 within 1,
                // and the last sample must be 0 because the axis has stopped.
                MotionCurveDrawer.DataItem v1 = drawer.Datas[1];
                Assert.Contains(v1.Points, p => Math.Abs(p.Y - 10000) < 1);
                Assert.Equal(0, v1.Points[v1.Points.Count - 1].Y, 3);
                // The DA series follow one series per axis, so DA0 sits at index AxisNum. For
                // example, with 8 axes the axis series are 0 to 7 and DA0 is 8.
                MotionCurveDrawer.DataItem da0 = drawer.Datas[motion.AxisFeature.AxisNum];
                Assert.Equal("DA0", da0.Name);
                Assert.NotEmpty(da0.Points);
                Assert.All(da0.Points, p => Assert.Equal(2.5, p.Y, 3));
            }
        }

        [Fact]
        public void PathCurveShowsTheLine()
        {
            MotionControllerBase motion = OpenCard();
            MotionConfig config = MotionContext.Config;
            Prepare(motion, config.PathAxisX, config.PathAxisY);
            using (MotionCurvePathForm form = new MotionCurvePathForm())
            {
                form.Motion = motion;
                form.Show();
                form.Start();
                // Profile mode is set before LinerBegin. The straight line goes to the absolute
                // point (1000, 500) on the two path axes from the settings.
                motion.LinerMode = LinerModes.Profile;
                MotionControllerBase.LinerLine line = new MotionControllerBase.LinerLine();
                line.Axis.Add(config.PathAxisX);
                line.Pos.Add(1000);
                line.Axis.Add(config.PathAxisY);
                line.Pos.Add(500);
                line.IsAbs = true;
                Assert.Equal(MotionControllerResult.Success, motion.LinerBegin(0, new int[] { config.PathAxisX, config.PathAxisY }));
                motion.LinerAdd(line);
                motion.LinerEnd(0);
                // Both path axes must stop before the capture ends, because the line moves them
                // together.
                WaitStopped(motion, config.PathAxisX, config.PathAxisY);
                form.Stop();

                MotionPathViewDrawer drawer = Find<MotionPathPanel>(form, "motionPathPanel1").Drawer;
                // Draw paints the captured path into BackCanvas. The test then counts pixels of
                // the configured path colour and needs more than 20 of them.
                drawer.Draw();
                Assert.True(CountPixels(drawer.BackCanvas, config.CurvePathColor) > 20);
            }
        }

        [Fact]
        public void TraceFileRecordsAndUploadsTheMove()
        {
            MotionControllerBase motion = OpenCard();
            Prepare(motion, 2);
            using (MotionTraceFileForm form = new MotionTraceFileForm())
            {
                form.Motion = motion;
                form.Start();
                Assert.Equal(MotionControllerResult.Success, motion.PMove(2, 1500, true));
                WaitStopped(motion, 2);
                form.Stop();

                MotionCurveDrawer drawer = Find<MotionCurvePanel>(form, "motionCurvePanel1").Drawer;
                // The P2 series is found by name instead of by index.
                MotionCurveDrawer.DataItem p2 = drawer.Datas.Find(d => d.Name == "P2");
                Assert.True(p2.Points.Count > 10);
                // With precision 1, both values are rounded to one decimal place, so the last
                // sample must round to 1500.0.
                Assert.Equal(1500, p2.Points[p2.Points.Count - 1].Y, 1);
                // A point between 100 and 1400 proves that samples were recorded during the move.
                Assert.Contains(p2.Points, p => p.Y > 100 && p.Y < 1400);
            }
        }

        [Fact]
        public void CurveSettingsHideAndShowSeries()
        {
            MotionControllerBase motion = OpenCard();
            using (MotionCurvePositionForm form = new MotionCurvePositionForm())
            {
                form.Motion = motion;
                form.Show();
                MotionCurveDrawer drawer = Find<MotionCurvePanel>(form, "motionCurvePanel1").Drawer;
                form.Start();
                Thread.Sleep(100);
                form.Stop();
                // Series 0 is drawn in the configured curve colour 0. A single pixel of that
                // colour shows that it was painted.
                Color color = MotionContext.Config.GetCurveColor(0);
                Assert.True(CountPixels(drawer.BackCanvas, color) > 0);

                // Unticking every box must disable all series and also repaint BackCanvas, which
                // must then hold no pixel of that colour.
                SetCurves(drawer, false);
                Assert.All(drawer.Datas, d => Assert.False(d.Enabled));
                Assert.Equal(0, CountPixels(drawer.BackCanvas, color));

                // The next capture keeps the choice.
                form.Start();
                form.Stop();
                Assert.All(drawer.Datas, d => Assert.False(d.Enabled));

                // Ticking the boxes again brings the colour back onto the canvas.
                SetCurves(drawer, true);
                Assert.True(CountPixels(drawer.BackCanvas, color) > 0);
            }
        }

        /// <summary>
        /// Ticks or clears every box of the settings dialog and presses OK.
        /// </summary>
        private static void SetCurves(MotionCurveDrawer drawer, bool enabled)
        {
            // Show is needed because Button.PerformClick only raises Click while the button can be
            // selected, which requires it to be visible and enabled.
            using (MotionCurveSetForm set = new MotionCurveSetForm(drawer))
            {
                set.Show();
                // Every control in flowLayoutPanel1 is cast to CheckBox, so any control of another
                // kind there would throw.
                foreach (Control ctl in Find<FlowLayoutPanel>(set, "flowLayoutPanel1").Controls)
                {
                    ((CheckBox)ctl).Checked = enabled;
                }
                Find<Button>(set, "button_ok").PerformClick();
            }
        }
    }
}
