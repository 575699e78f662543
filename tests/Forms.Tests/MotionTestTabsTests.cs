/*
 * Drives the motion test window end to end against the simulated cards. Each test opens the main
 * window, picks a card by model id, opens the test window and brings one tab to the front. It then
 * invokes that tab's private click handlers by reflection and checks the card's state through the
 * controller API. The _Main field is shared so that Dispose can close a window left open by a
 * failed assert, and Close also rescans the cards for the next test. Modal dialogs are answered by
 * a timer that is armed before the handler that opens them. Waits pump messages in loops that have
 * timeouts, so UI timers and the tabs' handlers keep running while the axes move.
 */
using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Forms;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;
using Xunit;

namespace Forms.Tests
{
    /// <summary>
    /// The motion test window (opened with the main window's motion-test button) and the jobs of
    /// its tabs, run through the tabs' own handlers against the simulated cards.
    /// </summary>
    [Collection("SimulatedCards")]
    public class MotionTestTabsTests : IDisposable
    {
        // The main window of the running test, closed by Dispose even when the test fails.
        private MainForm _Main;

        /// <summary>
        /// xUnit builds a new instance of the class for each test, so this runs before every test;
        /// raising the minimum only affects how fast the pool adds threads when all of its threads
        /// are busy.
        /// </summary>
        public MotionTestTabsTests()
        {
            // The tabs and the card model hand their waits to pool threads (run, liner feed,
            // curve stop); give the pool room so one test's waits don't hold up the next.
            ThreadPool.SetMinThreads(32, 32);
        }

        #region helpers

        /// <summary>
        /// Includes non-public members so that Call, Get and the key handler lookup can reach
        /// private handlers, fields and protected methods; Static is left out, so only instance
        /// members are found.
        /// </summary>
        private const BindingFlags All = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

        /// <summary>
        /// Shows the main window, selects the card of the model, clicks the motion-test button and
        /// brings the tab of type T to the front.
        /// </summary>
        private T OpenTab<T>(int modelid, out MainForm main, out MotionControllerBase motion) where T : MotionTestTabFormBase
        {
            // The log window would stay open after the main window (see Close).
            if (Evmenex.DMCMotion.Core.MotionContext.Config != null)
                Evmenex.DMCMotion.Core.MotionContext.Config.OutputFormShow = false;
            // Storing the window in _Main before any assert can fail lets Dispose close it if the
            // rest of the setup throws.
            main = _Main = new MainForm();
            main.Show();
            // The device list is searched at any depth of the window's controls, and its items
            // carry the controller objects in their Tag.
            ListView list = Find<ListView>(main, "listView_dev");
            MainForm m = main;
            // Out parameters can't be used inside a lambda, which is why the window is copied to m
            // for the wait; the wait asks for listed items and an enabled refresh button at once.
            WaitFor(() => list.Items.Count > 0 && Find<Button>(m, "button_refresh").Enabled);
            motion = null;
            // The loop has no break, so when several listed cards share the model id, each is
            // selected and the last one is the one returned.
            foreach (ListViewItem item in list.Items)
            {
                if (((MotionControllerBase)item.Tag).ControllerFeature.ModelId == modelid)
                {
                    item.Selected = true;
                    motion = (MotionControllerBase)item.Tag;
                }
            }
            // Fails the test here when no listed card has the model id, before the motion-test
            // button is clicked for a card that isn't there.
            Assert.NotNull(motion);
            // PerformClick raises the button's Click as a user would, and the window it opens is
            // read back through main.MotionTestForm.
            Find<Button>(main, "button_motiontest").PerformClick();
            MotionTestForm test = main.MotionTestForm;
            // Lets the freshly shown test window handle its pending messages before its tab list
            // is walked.
            Application.DoEvents();
            foreach (MotionTestTabFormBase tab in test.Tabs)
            {
                if (tab is T)
                {
                    // Bringing a tab to the front is what loads it; the assert below checks both
                    // the load and the front position.
                    test.CurrentTab = tab;
                    Application.DoEvents();
                    Assert.True(tab.IsTabLoaded && tab.IsCurrentTab);
                    return (T)tab;
                }
            }
            // Reached when the test window built no tab of type T for this card, so a card lacking
            // a function fails loudly instead of returning null.
            throw new InvalidOperationException(typeof(T).Name + " is not a tab of this card");
        }

        /// <summary>
        /// Closes the test window (the tabs save their settings) and the main window, then scans
        /// again so later tests find connected cards.
        /// </summary>
        private void Close(MainForm main)
        {
            // Cleared first, so that Dispose won't try to close the same window again if anything
            // below throws.
            _Main = null;
            // The test window is closed before the main window, so the tabs store their settings
            // while their owner still exists.
            if (main.MotionTestForm != null)
                main.MotionTestForm.Close();
            main.Close();
            main.Dispose();
            // The log window the main window opened outlives it (in the program the process ends).
            for (int i = Application.OpenForms.Count - 1; i >= 0; i--)
            {
                if (Application.OpenForms[i] is MotionOutputForm)
                    Application.OpenForms[i].Close();
            }
            // Rescans the cards; HasCard and the next OpenTab then find the manager filled again.
            MotionControllerContext.Manager.Init();
        }

        /// <summary>
        /// xUnit calls this after every test, passed or failed; _Main is still set only when the
        /// test ended before its own Close.
        /// </summary>
        public void Dispose()
        {
            if (_Main != null)
                Close(_Main);
        }

        /// <summary>
        /// Controls.Find with true searches all nested children; [0] throws when no control has the
        /// name, and the cast throws when the control has another type.
        /// </summary>
        private static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true)[0];
        }

        /// <summary>Runs an event handler of a form the way its control would.</summary>
        private static void Call(object form, string handler)
        {
            // The handler is looked up by name alone, so it must be a single, non-overloaded
            // instance method of the form's type or its bases.
            MethodInfo method = form.GetType().GetMethod(handler, All);
            // Handlers taking (sender, e) receive a null sender and EventArgs.Empty, so they run
            // as if raised with no source control; exceptions they throw reach the test wrapped by
            // Invoke.
            method.Invoke(form, method.GetParameters().Length == 0 ? null : new object[] { null, EventArgs.Empty });
        }

        private static object Get(object owner, string name)
        {
            Type type = owner.GetType();
            // Fields are tried first, then properties of the same name; when neither exists,
            // GetProperty returns null and the call throws.
            FieldInfo field = type.GetField(name, All);
            return field != null ? field.GetValue(owner) : type.GetProperty(name, All).GetValue(owner, null);
        }

        /// <summary>A row of a tab's per-axis grid, e.g. Row(tab, "_AxisProfiles", "TargetPos").</summary>
        private static PropertyItem Row(object tab, string data, string row)
        {
            // Two lookups: first the tab's grid data object by name, then the named row member on
            // it, cast to the PropertyItem that holds one value per axis.
            return (PropertyItem)Get(Get(tab, data), row);
        }

        /// <summary>Handles the next modal dialog of type T (it runs inside ShowDialog's loop).</summary>
        private static void OnDialog<T>(Action<T> handle) where T : Form
        {
            // A Windows Forms timer ticks on the UI thread; ShowDialog runs its own message loop,
            // so the tick fires while the handler that opened the dialog is still blocked. For
            // that reason it must be armed before the call that shows the dialog.
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
            timer.Interval = 50;
            // Every 50 ms the open forms are searched for a shown dialog of type T; forms of that
            // type that exist but aren't visible yet are passed over.
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms)
                {
                    if (form is T && form.Visible)
                    {
                        // The timer is stopped and disposed before the callback runs, so the
                        // callback runs only once even when handle itself pumps messages or opens
                        // other dialogs.
                        timer.Stop();
                        timer.Dispose();
                        handle((T)form);
                        return;
                    }
                }
            };
            timer.Start();
        }

        private static void WaitFor(Func<bool> condition, int seconds = 20)
        {
            // The condition is checked before the clock, so a condition that already holds returns
            // at once; the default limit is 20 seconds.
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!condition())
            {
                // Fails the test with "timed out" once the limit passes while the condition still
                // doesn't hold.
                Assert.True(DateTime.Now < end, "timed out");
                // DoEvents on each pass runs the UI timers and handlers that the condition often
                // depends on; the 20 ms sleep keeps the loop from spinning.
                Application.DoEvents();
                Thread.Sleep(20);
            }
        }

        /// <summary>Waits while the window keeps handling its messages.</summary>
        private static void Pump(int ms)
        {
            // Unlike WaitFor there is no condition: the full time always passes, giving background
            // work and UI timers a chance to change something that the test then checks has not
            // changed.
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        private static double Pos(MotionControllerBase motion, int axis)
        {
            double pos = 0;
            // The result code is asserted here, while Speed and Moving ignore theirs: a failed
            // call leaves 0 or false, and WaitStopped counts false as stopped.
            Assert.Equal(MotionControllerResult.Success, motion.GetPosition(axis, ref pos));
            return pos;
        }

        private static double Speed(MotionControllerBase motion, int axis)
        {
            double v = 0;
            motion.GetSpeed(axis, ref v);
            return v;
        }

        private static bool Moving(MotionControllerBase motion, int axis)
        {
            bool moving = false;
            motion.IsMoving(axis, ref moving);
            return moving;
        }

        private static void WaitStopped(MotionControllerBase motion, params int[] axes)
        {
            // TrueForAll checks every listed axis on each pass; with no axes given it holds at
            // once.
            WaitFor(() => Array.TrueForAll(axes, a => !Moving(motion, a)));
        }

        /// <summary>
        /// Selects this axis alone (a tab keeps its selection between openings) and clears the
        /// repeat flags of the single-axis grid.
        /// </summary>
        private static void SelectOnly(object tab, string data, int axis)
        {
            // The selection row's value is an array of flags, one per axis; it is cleared and set
            // in place, and nothing is written back through SetValue.
            bool[] selected = (bool[])Row(tab, data, "SelectedAxis").Value;
            Array.Clear(selected, 0, selected.Length);
            // An axis number beyond the array's length throws here.
            selected[axis] = true;
            // Only the single-axis grid is given this step, so the other tabs' data need no
            // MoveRepeat row; the clear uses the selection's length, so both rows must have the
            // same size.
            if (tab is MotionTestSingleAxisForm)
                Array.Clear((bool[])Row(tab, data, "MoveRepeat").Value, 0, selected.Length);
        }

        /// <summary>Selects one axis of the single-axis grid with a target and a quick profile.</summary>
        private static void SingleAxisRow(MotionTestSingleAxisForm tab, int axis, double target)
        {
            // With velocity 10000 and acceleration and deceleration times of 0.01, a move of a few
            // hundred units finishes well inside WaitFor's 20 seconds.
            SelectOnly(tab, "_AxisProfiles", axis);
            Row(tab, "_AxisProfiles", "TargetPos").SetValue(axis, target);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(axis, 10000d);
            Row(tab, "_AxisProfiles", "AccTime").SetValue(axis, 0.01);
            Row(tab, "_AxisProfiles", "DecTime").SetValue(axis, 0.01);
        }

        #endregion

        [Fact]
        public void TestWindowHostsTheTabsTheCardOffers()
        {
            MainForm main;
            MotionControllerBase motion;
            // A card of model 0x3800 is used; the two Ex tabs checked below do appear for 0x23032
            // in later tests.
            OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            MotionTestForm test = main.MotionTestForm;
            TabControl tabs = Find<TabControl>(test, "tabControl1");
            // One tab page per hosted tab, in order, so that page 0 belongs to Tabs[0], the
            // single-axis tab whose title is compared below.
            Assert.Equal(test.Tabs.Count, tabs.TabPages.Count);
            Assert.Equal("单轴测试", tabs.TabPages[0].Text);
            Assert.DoesNotContain(test.Tabs, t => t is MotionTestHighCompareExForm);
            Assert.DoesNotContain(test.Tabs, t => t is MotionTestHighLatchExForm);
            // Only the tab in front has been loaded; switching loads the next one.
            Assert.False(test.Tabs[1].IsTabLoaded);
            // Setting CurrentTab loads the tab without any message pumping, which is why the
            // asserts can follow at once.
            test.CurrentTab = test.Tabs[1];
            Assert.True(test.Tabs[1].IsTabLoaded && test.Tabs[1].IsCurrentTab);
            Assert.False(test.Tabs[0].IsCurrentTab);
            Close(main);
        }

        [Fact]
        public void SingleAxisPointMoveRelativeAbsoluteAndZero()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            // Mode index 0 is the point move; index 1 is used as jog and 2 as home in the tests
            // that follow.
            Find<ComboBox>(tab, "comboBox_MoveMode").SelectedIndex = 0;
            SingleAxisRow(tab, 1, 300);
            // Zeroing first gives relative legs a known start: two runs of 300 go 0, 300, 600, as
            // the assert checks.
            Call(tab, "button_ZeroPos_Click");
            Assert.Equal(0, Pos(motion, 1));

            // Index 0 of the position mode is relative here, as the 600 after two runs of 300
            // shows; index 1 is absolute.
            Find<ComboBox>(tab, "comboBox_PosMode").SelectedIndex = 0;
            Call(tab, "button_Run_Click");
            WaitStopped(motion, 1);
            Call(tab, "button_Run_Click");
            WaitStopped(motion, 1);
            // The precision argument compares to three decimal places, so small rounding in the
            // simulated motion passes.
            Assert.Equal(600, Pos(motion, 1), 3);

            Find<ComboBox>(tab, "comboBox_PosMode").SelectedIndex = 1;
            Row(tab, "_AxisProfiles", "TargetPos").SetValue(1, 100d);
            Call(tab, "button_Run_Click");
            WaitStopped(motion, 1);
            Assert.Equal(100, Pos(motion, 1), 3);
            // The same absolute move again has no length, and ends where the axis stands.
            Call(tab, "button_Run_Click");
            WaitStopped(motion, 1);
            Assert.Equal(100, Pos(motion, 1), 3);
            Close(main);
        }

        [Fact]
        public void SingleAxisRepeatMoveRunsBackAndForthUntilStopped()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            Find<ComboBox>(tab, "comboBox_MoveMode").SelectedIndex = 0;
            // Absolute mode, so a repeat goes to the target and back: 0 to 200, then 200 to 0,
            // then out again.
            Find<ComboBox>(tab, "comboBox_PosMode").SelectedIndex = 1;
            SingleAxisRow(tab, 2, 200);
            Row(tab, "_AxisProfiles", "MoveRepeat").SetValue(2, true);
            motion.SetPosition(2, 0);
            Call(tab, "button_Run_Click");
            // Each wait sees one leg: past 199.9 at the target, below 0.1 back at the start, then
            // over 100 on the next outward leg.
            WaitFor(() => Pos(motion, 2) > 199.9);
            WaitFor(() => Pos(motion, 2) < 0.1);
            WaitFor(() => Pos(motion, 2) > 100);
            // Stopped mid-leg on purpose, so a repeat that started another leg after the stop
            // would still show as moving after the pause below.
            Call(tab, "button_Stop_Click");
            WaitStopped(motion, 2);
            // Gives any pending repeat wait time to start a leg before the assert checks that the
            // axis has stayed still.
            Pump(300);
            Assert.False(Moving(motion, 2));

            // Relative legs on two axes: axis 3 turns back on its own, though axis 2 starts legs meanwhile.
            Find<ComboBox>(tab, "comboBox_PosMode").SelectedIndex = 0;
            // Added with SetValue and not SelectOnly, so axis 2 stays selected and keeps its
            // repeat flag; both axes now run relative legs.
            Row(tab, "_AxisProfiles", "SelectedAxis").SetValue(3, true);
            Row(tab, "_AxisProfiles", "TargetPos").SetValue(3, 2000d);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(3, 10000d);
            Row(tab, "_AxisProfiles", "MoveRepeat").SetValue(3, true);
            motion.SetPosition(3, 0);
            Call(tab, "button_Run_Click");
            // The relative legs of +2000 and then -2000 take axis 3 from 0 to 2000 and back,
            // twice.
            WaitFor(() => Pos(motion, 3) > 1999.9);
            WaitFor(() => Pos(motion, 3) < 0.1);
            WaitFor(() => Pos(motion, 3) > 1999.9);
            WaitFor(() => Pos(motion, 3) < 0.1);
            Call(tab, "button_Stop_Click");
            WaitStopped(motion, 3);
            Close(main);
        }

        [Fact]
        public void SingleAxisJogChangeSpeedTargetAndEmergencyStop()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            // Jog mode: the axis runs in the MoveDir direction until it is stopped, and the target
            // position of 0 plays no part.
            Find<ComboBox>(tab, "comboBox_MoveMode").SelectedIndex = 1;
            SingleAxisRow(tab, 3, 0);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(3, 1000d);
            // MoveDir true makes the position grow, which the wait for start + 10 checks.
            Row(tab, "_AxisProfiles", "MoveDir").SetValue(3, true);
            double start = Pos(motion, 3);
            Call(tab, "button_Run_Click");
            WaitFor(() => Pos(motion, 3) > start + 10);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(3, 3000d);
            // The changed speed is taken from the grid row; the wait accepts anything over 2000,
            // so the axis need not reach 3000 before the stop.
            Call(tab, "button_ChangeSpeed_Click");
            WaitFor(() => { double v = 0; motion.GetSpeed(3, ref v); return v > 2000; });
            Call(tab, "button_Stop_Click");
            WaitStopped(motion, 3);

            // Jog mode is picked again before the second run, which is then ended by the emergency
            // stop instead of the normal stop.
            Find<ComboBox>(tab, "comboBox_MoveMode").SelectedIndex = 1;
            Call(tab, "button_Run_Click");
            WaitFor(() => Moving(motion, 3));
            Call(tab, "button_EmgStop_Click");
            WaitStopped(motion, 3);
            Close(main);
        }

        [Fact]
        public void SingleAxisChangeTargetWhileMoving()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            // A point move whose target is changed while it runs ends at the new target.
            Find<ComboBox>(tab, "comboBox_MoveMode").SelectedIndex = 0;
            Find<ComboBox>(tab, "comboBox_PosMode").SelectedIndex = 1;
            // A far target at the slow velocity of 1000 keeps the move running long enough to
            // change its target.
            SingleAxisRow(tab, 3, 100000);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(3, 1000d);
            Call(tab, "button_Run_Click");
            // The new target is 50 past where the axis is at the moment of reading, so it lies
            // ahead of a move heading toward 100000.
            Row(tab, "_AxisProfiles", "TargetPos").SetValue(3, Pos(motion, 3) + 50);
            Call(tab, "button_ChangePos_Click");
            // The target is read back from the grid after the change, so the assert compares
            // against exactly the value the grid holds.
            double target = (double)Row(tab, "_AxisProfiles", "TargetPos").GetValue(3);
            WaitStopped(motion, 3);
            Assert.Equal(target, Pos(motion, 3), 3);
            Close(main);
        }

        [Fact]
        public void SingleAxisHomeMoveEndsAtTheOrigin()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            // Starts the axis 500 away from 0, so the home move has to travel before it ends.
            motion.SetPosition(4, 500);
            Find<ComboBox>(tab, "comboBox_MoveMode").SelectedIndex = 2;
            SelectOnly(tab, "_AxisProfiles", 4);
            // Home mode uses the start and target velocities of the axis row; the 5 second limit
            // on the wait below is shorter than the default.
            Row(tab, "_AxisProfiles", "StartVel").SetValue(4, 500d);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(4, 5000d);
            Call(tab, "button_Run_Click");
            WaitFor(() => Math.Abs(Pos(motion, 4)) < 0.001, 5);
            WaitStopped(motion, 4);
            Assert.Equal(0, Pos(motion, 4), 3);
            Close(main);
        }

        [Fact]
        public void SingleAxisServoOnOffForOneAndAllAxes()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            // Reads the servo-on output bit of an axis, asserting that the read itself succeeds.
            Func<int, bool> servo = axis =>
            {
                bool on = false;
                Assert.Equal(MotionControllerResult.Success, motion.ReadAxisIOOut(axis, MotionControllerAxisIOOutStatusTypes.SEVON, ref on));
                return on;
            };
            // Axes 0 and 5 stand in for every axis when checking the all-axes buttons.
            Call(tab, "button_sevoff_all_Click");
            Assert.False(servo(0) || servo(5));
            SelectOnly(tab, "_AxisProfiles", 5);
            // The single-axis buttons act only on the selected axis, which is why axis 0 stays off
            // after axis 5 is switched on.
            Call(tab, "button_sevon_Click");
            Assert.True(servo(5));
            Assert.False(servo(0));
            Call(tab, "button_sevoff_Click");
            Assert.False(servo(5));
            Call(tab, "button_sevon_all_Click");
            Assert.True(servo(0) && servo(5));
            Close(main);
        }

        [Fact]
        public void SingleAxisBatchSetAndSelectAxesWriteEverySelectedAxis()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            Find<ComboBox>(tab, "comboBox_MoveMode").SelectedIndex = 0;
            // Ticks only items 6 and 7 and confirms, so the tab's selection should become exactly
            // those two axes of its eight.
            OnDialog<MotionTestSelectAxisForm>(f =>
            {
                CheckedListBox axes = Find<CheckedListBox>(f, "checkedListBox_axis");
                for (int i = 0; i < axes.Items.Count; i++) axes.SetItemChecked(i, i == 6 || i == 7);
                Call(f, "button_ok_Click");
            });
            // The menu handler opens the select-axis dialog modally; the timer armed above answers
            // it inside that call.
            Call(tab, "toolStripMenuItem_selectaxis_Click");
            bool[] selected = (bool[])Row(tab, "_AxisProfiles", "SelectedAxis").Value;
            Assert.Equal(new[] { false, false, false, false, false, false, true, true }, selected);

            // The right-clicked value cell (axis 7's target) is in edit mode, untouched, when the batch values come.
            DataGridView grid = Find<MotionControllerPropertySetPanel>(tab, "motionControllerPropertySetPanel1").DataGridView;
            foreach (DataGridViewRow row in grid.Rows)
                if (row.Tag == Row(tab, "_AxisProfiles", "TargetPos")) grid.CurrentCell = row.Cells[8];
            Assert.True(grid.IsCurrentCellInEditMode);
            // The batch dialog writes position 123, speed 4321 and the repeat flag to the selected
            // axes 6 and 7.
            OnDialog<MotionTestSingleAxisMutiSetForm>(f =>
            {
                Find<NumericUpDown>(f, "numericUpDown_pos").Value = 123;
                Find<NumericUpDown>(f, "numericUpDown_speed").Value = 4321;
                Find<CheckBox>(f, "checkBox_repeat").Checked = true;
                Call(f, "button_ok_Click");
            });
            Call(tab, "toolStripMenuItem_mutiset_Click");
            foreach (int axis in new[] { 6, 7 })
            {
                Assert.Equal(123d, Row(tab, "_AxisProfiles", "TargetPos").GetValue(axis));
                Assert.Equal(4321d, Row(tab, "_AxisProfiles", "TargetVel").GetValue(axis));
                Assert.Equal(true, Row(tab, "_AxisProfiles", "MoveRepeat").GetValue(axis));
            }
            // Axis 5 was not selected, so its target keeps the 0 it had before the batch set.
            Assert.Equal(0d, Row(tab, "_AxisProfiles", "TargetPos").GetValue(5));
            Close(main);
        }

        [Fact]
        public void SingleAxisGantryGearSetReachesTheCardAndIsKept()
        {
            MainForm main;
            MotionControllerBase motion;
            // Model 0x3032 is used for the gear test.
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3032, out main, out motion);
            OnDialog<MotionTestGearEditForm>(f =>
            {
                // The dialog's data rows are reached through its _Data object by reflection, the
                // same way the tabs' rows are.
                PropertyItem check = (PropertyItem)Get(Get(f, "_Data"), "Checked");
                // Axis 1 is marked, its gear enabled and its master set to axis 0, so the card
                // should report axis 1 following axis 0.
                check.SetValue(1, true);
                ((PropertyItem)Get(Get(f, "_Data"), "GearEnabled")).SetValue(1, true);
                ((PropertyItem)Get(Get(f, "_Data"), "GearMaster")).SetValue(1, 0);
                Call(f, "button_ok_Click");
            });
            Call(tab, "button_gear_set_Click");
            bool enabled = false;
            int master = -1;
            Assert.Equal(MotionControllerResult.Success, motion.GearGetFollowProfile(1, ref enabled, ref master));
            Assert.True(enabled);
            Assert.Equal(0, master);
            // The test window keeps the gear settings of the dialog, here the mark on axis 1.
            Assert.True(main.MotionTestForm.GearConfig.Checked[1]);
            // Turns the gear back off on the card, so later tests on this card start with axis 1
            // unfollowed.
            motion.GearSetFollowProfile(1, false, 0);
            Close(main);
        }

        [Fact]
        public void SingleAxisSettingsAreSavedOnCloseAndLoadedOnOpen()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisForm tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            // The millisecond makes the value differ between runs (4567 to 5566), so a value saved
            // by an earlier run can't pass the check.
            double target = 4567 + DateTime.Now.Millisecond;
            Row(tab, "_AxisProfiles", "TargetPos").SetValue(7, target);
            Find<ComboBox>(tab, "comboBox_StopMode").SelectedIndex = 1;
            // Closing saves the tab's settings; the reopened tab below must load them back.
            Close(main);

            tab = OpenTab<MotionTestSingleAxisForm>(0x3800, out main, out motion);
            Assert.Equal(target, Row(tab, "_AxisProfiles", "TargetPos").GetValue(7));
            Assert.Equal(1, Find<ComboBox>(tab, "comboBox_StopMode").SelectedIndex);
            // Puts the stop mode back to index 0 before closing, so the saved setting returns to
            // what later tests expect.
            Find<ComboBox>(tab, "comboBox_StopMode").SelectedIndex = 0;
            Close(main);
        }

        private static void SelectLinerType(MotionTestMutiAxisForm tab, LinerTypes type)
        {
            // Items are matched by their LinerType member through reflection; the loop has no
            // break, so the last match wins, and with no match the selection stays as it was.
            ComboBox combo = Find<ComboBox>(tab, "comboBox_linermode");
            for (int i = 0; i < combo.Items.Count; i++)
            {
                if ((LinerTypes)Get(combo.Items[i], "LinerType") == type)
                    combo.SelectedIndex = i;
            }
        }

        [Fact]
        public void MultiAxisLineArcStopAndZero()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestMutiAxisForm tab = OpenTab<MotionTestMutiAxisForm>(0x3800, out main, out motion);
            // Zeroing makes the line's end points absolute: from (0, 0) the line ends at (100,
            // 200).
            Call(tab, "button_zero_Click");
            SelectOnly(tab, "_Data", 0);
            Row(tab, "_Data", "SelectedAxis").SetValue(1, true);
            Find<ComboBox>(tab, "comboBox_posmode").SelectedIndex = 0;
            Find<NumericUpDown>(tab, "numericUpDown_speed").Value = 5000;
            SelectLinerType(tab, LinerTypes.Line);
            Row(tab, "_Data", "EndPos").SetValue(0, 100d);
            Row(tab, "_Data", "EndPos").SetValue(1, 200d);
            Call(tab, "button_run_Click");
            // Waits for both axes to reach the end point.
            WaitFor(() => Pos(motion, 0) > 99.999 && Pos(motion, 1) > 199.999);

            // Half a circle around (50, 200), clockwise, ends at (0, 200).
            WaitStopped(motion, 0, 1);
            SelectLinerType(tab, LinerTypes.ArcCenter);
            Find<ComboBox>(tab, "comboBox_dir").SelectedIndex = 0;
            // The end x is set to 0 while y keeps 200 from the line; as the asserts show, the arc
            // ends at the absolute point (0, 200).
            Row(tab, "_Data", "EndPos").SetValue(0, 0d);
            // For the ArcCenter type, MidPos holds the center, (50, 200); from (100, 200) that is
            // a radius of 50.
            Row(tab, "_Data", "MidPos").SetValue(0, 50d);
            Row(tab, "_Data", "MidPos").SetValue(1, 200d);
            Call(tab, "button_run_Click");
            WaitFor(() => Math.Abs(Pos(motion, 0)) < 0.001, 5);
            WaitStopped(motion, 0, 1);
            Assert.Equal(0, Pos(motion, 0), 3);
            Assert.Equal(200, Pos(motion, 1), 3);

            SelectLinerType(tab, LinerTypes.Line);
            // A slow speed toward a far end point, so the stop lands long before the target.
            Find<NumericUpDown>(tab, "numericUpDown_speed").Value = 100;
            Row(tab, "_Data", "EndPos").SetValue(0, 100000d);
            Call(tab, "button_run_Click");
            WaitFor(() => Moving(motion, 0), 5);
            // Stop mode index 1 is picked before the stop click, and the tab reads it when
            // stopping.
            Find<ComboBox>(tab, "comboBox_stopmode").SelectedIndex = 1;
            Call(tab, "button_stop_Click");
            WaitStopped(motion, 0, 1);
            // At a speed of 100 the axis can't pass 1000 before the stop, so this shows that the
            // stop really cut the move short.
            Assert.True(Pos(motion, 0) < 1000);
            // Zeroing also resets axis 1, which the line left at 200.
            Call(tab, "button_zero_Click");
            Assert.Equal(0, Pos(motion, 0));
            Assert.Equal(0, Pos(motion, 1));
            Close(main);
        }

        /// <summary>Adds a segment through the tab's add menu and the edit dialog.</summary>
        private static void AddSegment(MotionTestContinuousForm tab, Action<MotionTestContinuousEditForm> fill)
        {
            // The edit dialog is answered inside the add menu's handler; fill sets its controls
            // before the OK handler reads them.
            OnDialog<MotionTestContinuousEditForm>(f =>
            {
                fill(f);
                Call(f, "button_ok_Click");
            });
            Call(tab, "toolStripMenuItem_data_add_Click");
        }

        private static void LineTo(MotionTestContinuousEditForm f, double x, double y)
        {
            // Segment type index 0 is a line, and position mode index 1 is absolute: segments to
            // (100, 50) and then (0, 80) end at (0, 80).
            Find<ComboBox>(f, "comboBox_type").SelectedIndex = 0;
            Find<ComboBox>(f, "comboBox_posmode").SelectedIndex = 1;
            DataGridView axes = Find<DataGridView>(f, "dataGridView_axis");
            // Grid rows 0 and 1 are axes 0 and 1; cell 0 marks the axis as taking part and cell 2
            // holds its end position.
            axes.Rows[0].Cells[0].Value = true;
            axes.Rows[0].Cells[2].Value = x;
            axes.Rows[1].Cells[0].Value = true;
            axes.Rows[1].Cells[2].Value = y;
        }

        /// <summary>
        /// Static but passed the test instance, because OpenTab is an instance method that records
        /// the window in _Main.
        /// </summary>
        private static MotionTestContinuousForm OpenContinuous(out MainForm main, out MotionControllerBase motion, MotionTestTabsTests test)
        {
            MotionTestContinuousForm tab = test.OpenTab<MotionTestContinuousForm>(0x3800, out main, out motion);
            ((MotionTestContinuousForm.ContinuousConfig)Get(tab, "_Config")).Items.Clear();
            Call(tab, "button_zero_Click");
            return tab;
        }

        [Fact]
        public void ContinuousTableOfSegmentsWithAnOutputAction()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestContinuousForm tab = OpenContinuous(out main, out motion, this);
            // Output 5 starts off, so the on state read after the run can only come from the
            // action segment.
            motion.WriteIOOut(5, false);
            AddSegment(tab, f => LineTo(f, 100, 50));
            AddSegment(tab, f =>
            {
                // Type index 5 is the action segment; action index 2 is pinned to the output
                // action by the text assert.
                Find<ComboBox>(f, "comboBox_type").SelectedIndex = 5;
                ComboBox action = Find<ComboBox>(f, "comboBox_action");
                action.SelectedIndex = 2;
                Assert.Equal("IO输出", action.Text);
                Find<NumericUpDown>(f, "numericUpDown_outputio").Value = 5;
                Find<CheckBox>(f, "checkBox_outputstate").Checked = true;
            });
            AddSegment(tab, f => LineTo(f, 0, 80));
            // One table row per added segment: line, output action, line.
            Assert.Equal(3, Find<DataGridView>(tab, "dataGridView1").Rows.Count);

            Call(tab, "button_run_Click");
            // The run has ended at the last segment's point (0, 80), so the output action between
            // the lines has been passed.
            WaitFor(() => Pos(motion, 0) < 0.001 && Pos(motion, 1) > 79.999);
            bool on = false;
            Assert.Equal(MotionControllerResult.Success, motion.ReadIOOut(5, ref on));
            Assert.True(on);
            Close(main);
        }

        [Fact]
        public void ContinuousSpeedRatioPauseAndStop()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestContinuousForm tab = OpenContinuous(out main, out motion, this);
            Find<NumericUpDown>(tab, "numericUpDown_speed").Value = 1000;
            // One long segment at speed 1000 gives time to change the ratio and pause well before
            // its end.
            AddSegment(tab, f => LineTo(f, 100000, 0));
            Call(tab, "button_run_Click");
            WaitFor(() => Pos(motion, 0) > 10);
            // A ratio of 50 should bring the speed from 1000 to about 500; the wait accepts
            // anything under 600 within two seconds.
            Find<NumericUpDown>(tab, "numericUpDown_ChangeSpeed").Value = 50;
            WaitFor(() => Speed(motion, 0) < 600, 2);
            Call(tab, "button_pause_Click");
            WaitFor(() => Speed(motion, 0) == 0);
            double paused = Pos(motion, 0);
            // After 200 ms of pumped messages the position must not have moved, so the pause holds
            // rather than just slowing down.
            Pump(200);
            Assert.Equal(paused, Pos(motion, 0));
            Call(tab, "button_stop_Click");
            WaitStopped(motion, 0);
            // Stop from pause keeps the axis where it paused.
            Assert.Equal(paused, Pos(motion, 0));
            // The ratio goes back to 100 before the window closes.
            Find<NumericUpDown>(tab, "numericUpDown_ChangeSpeed").Value = 100;
            Close(main);
        }

        [Fact]
        public void ContinuousRunAfterPauseRunsTheListAgain()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestContinuousForm tab = OpenContinuous(out main, out motion, this);
            Find<NumericUpDown>(tab, "numericUpDown_speed").Value = 1000;
            AddSegment(tab, f => LineTo(f, 300, 0));
            Call(tab, "button_run_Click");
            // The run has handed its list over and closed it.
            WaitFor(() => Pos(motion, 0) > 10 && !(bool)Get(motion, "IsLinerBegin"));
            Call(tab, "button_pause_Click");
            WaitFor(() => Speed(motion, 0) == 0);
            // The run click after the pause starts the list again, and the wait checks that the
            // single segment's end at 300 is reached.
            Call(tab, "button_run_Click");
            WaitFor(() => Pos(motion, 0) > 299.999);
            WaitStopped(motion, 0);
            Close(main);
        }

        [Fact]
        public void PVTTableRunsWithAPreview()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestPVTForm tab = OpenTab<MotionTestPVTForm>(0x3800, out main, out motion);
            Call(tab, "button_zero_Click");
            FlowLayoutPanel axes = Find<FlowLayoutPanel>(tab, "flowLayoutPanel1");
            // Only axis 0's check box is ticked, so the table has one position column, Axis0_Pos.
            for (int i = 0; i < axes.Controls.Count; i++)
                ((CheckBox)axes.Controls[i]).Checked = i == 0;
            Find<ComboBox>(tab, "comboBox_mode").SelectedIndex = 0;
            Call(tab, "button_clear_Click");
            System.Data.DataTable table = (System.Data.DataTable)Get(tab, "_Table");
            // Each pair is a time and a position: 0 at 0, 20 at 0.1, 60 at 0.2, and 100 at 0.3.
            double[,] points = { { 0, 0 }, { 0.1, 20 }, { 0.2, 60 }, { 0.3, 100 } };
            for (int k = 0; k < points.GetLength(0); k++)
            {
                System.Data.DataRow row = table.NewRow();
                foreach (System.Data.DataColumn col in table.Columns)
                    row[col] = col.DataType == typeof(int) ? (object)(k + 1) : 0d;
                row["Time"] = points[k, 0];
                row["Axis0_Pos"] = points[k, 1];
                table.Rows.Add(row);
            }
            // The tab handles table edits after a delay; the flag is clear once that handling is
            // done, and then the preview and the run see the new rows.
            WaitFor(() => !(bool)Get(tab, "_IsDataDelayChanged"));
            Call(tab, "PVTView");
            PVTCurveViewControl preview = Find<PVTCurveViewControl>(tab, "pvtCurveViewControl1");
            // The preview curve must hold more than two points and end at the last table point,
            // time 0.3 and position 100.
            Assert.True(preview.GetData(0).Count > 2);
            Assert.Equal(100, preview.GetData(0)[preview.GetData(0).Count - 1].Y, 3);
            Assert.Equal(0.3, preview.GetData(0)[preview.GetData(0).Count - 1].X, 3);

            Call(tab, "button_run_Click");
            // The run ends at the table's last position of 100, with five seconds allowed.
            WaitFor(() => Pos(motion, 0) > 99.999, 5);
            WaitStopped(motion, 0);
            Assert.Equal(100, Pos(motion, 0), 3);
            Close(main);
        }

        [Fact]
        public void PVTRowAddedInTheGridGetsItsDefaultsAndRuns()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestPVTForm tab = OpenTab<MotionTestPVTForm>(0x3800, out main, out motion);
            FlowLayoutPanel axes = Find<FlowLayoutPanel>(tab, "flowLayoutPanel1");
            for (int i = 0; i < axes.Controls.Count; i++)
                ((CheckBox)axes.Controls[i]).Checked = i == 0;
            Call(tab, "button_clear_Click");
            System.Data.DataTable table = (System.Data.DataTable)Get(tab, "_Table");
            WaitFor(() => !(bool)Get(tab, "_IsDataDelayChanged"));
            // A value typed into the grid's new row, as a click and keys do, adds a table row
            // that gets the defaults in its other cells.
            DataGridView grid = Find<DataGridView>(tab, "dataGridView1");
            // Typing into the new row turns it into a table row; its Time and other cells receive
            // defaults instead of DBNull.
            TypeIntoNewRow(grid, "500");
            Assert.Single(table.Rows);
            WaitFor(() => !(bool)Get(tab, "_IsDataDelayChanged"));
            foreach (System.Data.DataRow row in table.Rows)
                Assert.DoesNotContain(DBNull.Value, row.ItemArray);
            Assert.Equal(0d, table.Rows[0]["Time"]);
            // A new row left untouched is dropped again; entered twice, it adds one row.
            grid.CurrentCell = grid.Rows[grid.NewRowIndex].Cells["Axis0_Pos"];
            grid.CurrentCell = grid.Rows[grid.NewRowIndex].Cells["Axis0_Pos"];
            Assert.Equal(2, table.Rows.Count);
            // Leaving the untouched added row drops it, which leaves only the typed row of 500.
            grid.CurrentCell = grid.Rows[0].Cells["Axis0_Pos"];
            Assert.Single(table.Rows);
            // Three rows and an untouched added one selected by their headers, the current one
            // among them, and the Delete key: all four go, and the current cell stays on the row
            // that is left. The next value typed into the new row adds a row again.
            for (int i = 1; i <= 3; i++)
                TypeIntoNewRow(grid, (i * 1000).ToString());
            // After three typed rows, rows 0 to 3 hold values and row 4 is the new row entered
            // below; rows 1 to 4 are then selected.
            WaitFor(() => !(bool)Get(tab, "_IsDataDelayChanged"));
            grid.CurrentCell = grid.Rows[grid.NewRowIndex].Cells["Axis0_Pos"];
            for (int i = 1; i <= 4; i++)
                grid.Rows[i].Selected = true;
            // OnKeyDown is protected on Control; invoking it through typeof(Control) still runs
            // the grid's override, since the method is virtual.
            typeof(Control).GetMethod("OnKeyDown", All).Invoke(grid, new object[] { new KeyEventArgs(Keys.Delete) });
            Assert.Single(table.Rows);
            // The current cell has moved to row 0, the only row left.
            Assert.Equal(0, grid.CurrentCell.RowIndex);
            TypeIntoNewRow(grid, "4000");
            Assert.Equal(2, table.Rows.Count);
            // A time typed at once in the row before it, whose time is not filled in yet, is taken.
            grid.CurrentCell = grid.Rows[0].Cells["Time"];
            grid.BeginEdit(true);
            grid.EditingControl.Text = "0";
            // EndEdit returns true when the edit is committed, meaning that the grid took the
            // typed time.
            Assert.True(grid.EndEdit());
            Assert.Equal(500d, table.Rows[0]["Axis0_Pos"]);
            Assert.Equal(4000d, table.Rows[1]["Axis0_Pos"]);
            Call(tab, "button_run_Click");
            // The run button is disabled right after the run click, without waiting for the
            // motion.
            Assert.False(Find<Button>(tab, "button_run").Enabled);
            // Closing the window with an untouched added row saves only the typed rows.
            grid.CurrentCell = grid.Rows[grid.NewRowIndex].Cells["Axis0_Pos"];
            Close(main);
            // The config still belongs to the closed tab and holds the two typed rows that it
            // saved.
            Assert.Equal(2, ((MotionTestPVTForm.PVTConfig)Get(tab, "_Config")).Datas.Count);
        }

        private static void TypeIntoNewRow(DataGridView grid, string text)
        {
            // Uses the Axis0_Pos cell of the grid's new row; the column exists only while axis 0
            // is ticked.
            grid.CurrentCell = grid.Rows[grid.NewRowIndex].Cells["Axis0_Pos"];
            // BeginEdit(true) selects the cell's text, the new text replaces it, and EndEdit
            // commits it, which adds the table row; EndEdit's result is not checked here.
            grid.BeginEdit(true);
            grid.EditingControl.Text = text;
            grid.EndEdit();
        }

        private static bool HasCard(int modelid)
        {
            MotionControllerManager manager = MotionControllerContext.Manager;
            // Scans only when the manager holds no cards yet, for example when no earlier test has
            // opened and closed a window.
            if (manager.Items.Count == 0)
                manager.Init();
            for (int i = 0; i < manager.Items.Count; i++)
            {
                if (manager.Items[i].ControllerFeature.ModelId == modelid)
                    return true;
            }
            return false;
        }

        [Fact]
        public void PWMOutputIsSetAndReadBack()
        {
            // Only a card with PWM outputs (the simulated 0x5400) has this tab.
            Assert.True(HasCard(0x5400));
            MainForm main;
            MotionControllerBase motion;
            MotionTestPWMForm tab = OpenTab<MotionTestPWMForm>(0x5400, out main, out motion);
            // Channel 1 is set, so the read below checks the second channel rather than whatever
            // channel 0 holds.
            Find<ComboBox>(tab, "comboBox_PwmChannel").SelectedIndex = 1;
            Find<CheckBox>(tab, "checkBox_PwmEnable").Checked = true;
            Find<NumericUpDown>(tab, "numericUpDown_Frequency").Value = 2000;
            Find<NumericUpDown>(tab, "numericUpDown_PwmDutyCycle").Value = 0.25m;
            Call(tab, "button_set_Click");
            bool enabled = false;
            double duty = 0, freq = 0;
            Assert.Equal(MotionControllerResult.Success, motion.PWMGetEnable(ref enabled));
            Assert.Equal(MotionControllerResult.Success, motion.PWMGetOutput(1, ref duty, ref freq));
            Assert.True(enabled);
            Assert.Equal(0.25, duty, 6);
            Assert.Equal(2000, freq, 6);

            // Selecting the channel again reads the card's values back into the tab.
            Find<ComboBox>(tab, "comboBox_PwmChannel").SelectedIndex = 0;
            // Switching away and back raises the channel change, which loads the card's values for
            // channel 1 into the controls.
            Find<ComboBox>(tab, "comboBox_PwmChannel").SelectedIndex = 1;
            Assert.Equal(2000, Find<NumericUpDown>(tab, "numericUpDown_Frequency").Value);
            Close(main);
        }

        [Fact]
        public void ADReadingsAreShownPerChannel()
        {
            // Only a card with AD inputs (the simulated 0x5400) has this tab.
            Assert.True(HasCard(0x5400));
            MainForm main;
            MotionControllerBase motion;
            // The simulated card reads these volts at its first two analog inputs.
            Environment.SetEnvironmentVariable("LTDMC_SIM_AD", "1.5,-2.25");
            try
            {
                MotionTestADForm tab = OpenTab<MotionTestADForm>(0x5400, out main, out motion);
                DataGridView grid = Find<DataGridView>(tab, "dataGridView_Vin");
                // The 0x5400 has eight analog inputs.
                Assert.Equal(8, grid.Rows.Count);
                // Equals(object, object) compares boxed doubles by value, so the cells must hold
                // double values and not text.
                WaitFor(() => Equals(grid.Rows[0].Cells[1].Value, 1.5) && Equals(grid.Rows[1].Cells[1].Value, -2.25));
            }
            finally
            {
                // Cleared in finally, so later tests see no preset voltages even when an assert
                // above fails.
                Environment.SetEnvironmentVariable("LTDMC_SIM_AD", null);
            }
            // Runs only when the try block passed; after a failure the window is left for Dispose
            // to close.
            Close(main);
        }

        [Fact]
        public void HighLatchConfigureRunReadAndReset()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestHighLatchForm tab = OpenTab<MotionTestHighLatchForm>(0x3800, out main, out motion);
            Call(tab, "button_ZeroPos_Click");
            Assert.Equal(0, Pos(motion, 0));
            // The latch is configured for axis 0 before the run, with the settings the tab holds.
            Call(tab, "button_Config_Click");
            SelectOnly(tab, "_AxisProfiles", 0);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(0, 100000d);
            Row(tab, "_AxisProfiles", "MoveDir").SetValue(0, true);
            Call(tab, "button_Run_Click");
            // A fast run in the positive direction past 25000 gives the latch room to catch more
            // than once.
            WaitFor(() => Pos(motion, 0) > 25000);
            Call(tab, "button_Stop_Click");
            WaitStopped(motion, 0);
            int flag = 0;
            Assert.Equal(MotionControllerResult.Success, motion.LatchGetFlag(0, ref flag));
            // The flag counts latched values; at least two are expected, and the tab's value table
            // is filled later, which is why the rows are waited for.
            Assert.True(flag >= 2);
            System.Data.DataTable values = (System.Data.DataTable)Get(tab, "_LatchValueTable");
            WaitFor(() => values.Rows.Count >= 2);

            // Reset clears both the card's latch count and the tab's table at once, with no wait
            // needed.
            Call(tab, "button_Reset_Click");
            Assert.Equal(MotionControllerResult.Success, motion.LatchGetFlag(0, ref flag));
            Assert.Equal(0, flag);
            Assert.Equal(0, values.Rows.Count);
            // A run after the reset numbers its rows from 1 again.
            Call(tab, "button_Run_Click");
            WaitFor(() => values.Rows.Count >= 4);
            Call(tab, "button_Stop_Click");
            WaitStopped(motion, 0);
            for (int i = 0; i < values.Rows.Count; i++)
                Assert.Equal((i + 1).ToString(), Convert.ToString(values.Rows[i]["Id"]));
            Close(main);

            // On the EtherCAT card latch 0 serves axes 0-3, so axis 1 is set up from latch 0.
            tab = OpenTab<MotionTestHighLatchForm>(0x3032, out main, out motion);
            bool[] logics = (bool[])Row(tab, "_LatchProfiles", "LatchLogic").Value;
            // Axis 1 is given the opposite logic of axis 0 before configuring.
            logics[1] = !logics[0];
            Call(tab, "button_Config_Click");
            // Starts from axis 1's own logic, so a read that leaves the value untouched fails the
            // assert against axis 0's logic.
            bool logic = logics[1];
            Assert.Equal(MotionControllerResult.Success, motion.LatchGetLTCMode(1, ref logic));
            Assert.Equal(logics[0], logic);
            Close(main);
        }

        [Fact]
        public void HighLatchExConfiguresTheEncodersAndZeroes()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestHighLatchExForm tab = OpenTab<MotionTestHighLatchExForm>(0x23032, out main, out motion);
            // Model 0x23032 has extra encoders; the tab works only on those.
            Assert.True(motion.EncoderFeature.EncExNum > 0);
            PropertyItem encmode = (PropertyItem)Get(Get(tab, "_EncProfiles"), "EncMode");
            // Whichever of ABx4 and PulseDir is not set already is picked, so the config is seen
            // to change the mode.
            EncodeModes chosen = (EncodeModes)encmode.GetValue(0) == EncodeModes.ABx4 ? EncodeModes.PulseDir : EncodeModes.ABx4;
            encmode.SetValue(0, chosen);
            Call(tab, "button_Config_Click");
            // EncodeModes.Null makes a read that writes nothing fail the comparison.
            EncodeModes mode = EncodeModes.Null;
            Assert.Equal(MotionControllerResult.Success, motion.GetEncoderModeEx(0, ref mode));
            Assert.Equal(chosen, mode);
            // CW/CCW, which has no code for these encoders, is refused and leaves the mode as it was.
            Assert.Equal(MotionControllerResult.NoSupport, motion.SetEncoderModeEx(0, EncodeModes.CWCCW));
            motion.GetEncoderModeEx(0, ref mode);
            Assert.Equal(chosen, mode);

            // A nonzero encoder value, so the zero click is seen to act; pos starts at -1 for the
            // same reason.
            motion.SetEncoderPositionEx(0, 1234);
            Call(tab, "button_zero_pos_Click");
            int pos = -1;
            Assert.Equal(MotionControllerResult.Success, motion.GetEncoderPositionEx(0, ref pos));
            Assert.Equal(0, pos);
            Close(main);
        }

        [Fact]
        public void HomeLatchRunLatchesAndLocatesTheOrigin()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestHomeLatchForm tab = OpenTab<MotionTestHomeLatchForm>(0x3800, out main, out motion);
            SelectOnly(tab, "_AxisProfiles", 2);
            // The origin latch is enabled in the grid for axis 2, then configured and reset, so
            // the flag read below comes from this run only.
            Row(tab, "_AxisProfiles", "OrgLatchEnable").SetValue(2, true);
            Call(tab, "button_Config_Click");
            Call(tab, "button_Reset_Click");
            // The run from -2000 past +2000 in the positive direction is expected to trip the
            // origin latch, as the flag assert checks.
            motion.SetPosition(2, -2000);
            Row(tab, "_AxisProfiles", "TargetVel").SetValue(2, 10000d);
            Row(tab, "_AxisProfiles", "MoveDir").SetValue(2, true);
            Call(tab, "button_Run_Click");
            WaitFor(() => Pos(motion, 2) > 2000);
            Call(tab, "button_Stop_Click");
            WaitStopped(motion, 2);
            bool latched = false;
            Assert.Equal(MotionControllerResult.Success, motion.HomeLatchGetFlag(2, ref latched));
            Assert.True(latched);

            // NaN makes a failed read show up as a timed-out wait, since no position is within
            // 0.001 of NaN.
            double value = double.NaN;
            motion.HomeLatchGetValue(2, ref value);
            // Locating the origin moves the axis to the latched value, within five seconds.
            Call(tab, "button_LocateOrigin_Click");
            WaitFor(() => Math.Abs(Pos(motion, 2) - value) < 0.001, 5);
            WaitStopped(motion, 2);
            Assert.Equal(value, Pos(motion, 2), 3);
            Close(main);
        }

        [Fact]
        public void SingleAxisCompareRunsOverThePointTable()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestSingleAxisCompareForm tab = OpenTab<MotionTestSingleAxisCompareForm>(0x3800, out main, out motion);
            // Index 1 of the axis list is the axis that the runned count, the remaining count and
            // the position checks below use.
            Find<ComboBox>(tab, "comboBox_CmpAxisNo").SelectedIndex = 1;
            ((CompareCollection)Get(tab, "_Items")).Clear();
            // The handler's name starts with a capital B, unlike the other tabs' ZeroPos handlers.
            Call(tab, "Button_ZeroPos_Click");
            // Each point gets its own iteration variable, so each dialog callback, which runs
            // during the menu click, enters 100, 200 or 300 in turn.
            foreach (int point in new[] { 100, 200, 300 })
            {
                OnDialog<MotionControllerAddCmpPointForm>(f =>
                {
                    Find<NumericUpDown>(f, "numericUpDown_pos").Value = point;
                    Find<NumericUpDown>(f, "numericUpDown_param").Value = 3;
                    Call(f, "button_ok_Click");
                });
                Call(tab, "toolStripMenuItem_cmp_add_Click");
            }
            Assert.Equal(3, Find<DataGridView>(tab, "dataGridView_CmpPoints").Rows.Count);
            // Cell 2 of the third row shows the position as text with three decimals.
            Assert.Equal("300.000", Find<DataGridView>(tab, "dataGridView_CmpPoints").Rows[2].Cells[2].Value);

            Find<NumericUpDown>(tab, "numericUpDown_TargetVel").Value = 5000;
            Call(tab, "button_Run_Click");
            int runned = 0;
            // Waits until all three compare points have fired, then checks that the axis ends at
            // the last one and that none remain.
            WaitFor(() => motion.CompareGetRunnedCount(1, ref runned) == MotionControllerResult.Success && runned == 3);
            WaitStopped(motion, 1);
            Assert.Equal(300, Pos(motion, 1), 3);
            int remain = -1;
            motion.CompareGetRemainCount(1, ref remain);
            Assert.Equal(0, remain);
            Close(main);
        }

        [Fact]
        public void HighCompareTableLinearAndPin()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestHighCompareExForm tab = OpenTab<MotionTestHighCompareExForm>(0x23032, out main, out motion);
            Find<ComboBox>(tab, "comboBox_hcmp").SelectedIndex = 0;
            Find<ComboBox>(tab, "comboBox_enc").SelectedIndex = 0;
            ComboBox mode = Find<ComboBox>(tab, "comboBox_mode");
            // Finds the list index of an item by its Mode member through reflection; -1 when no
            // item has it, which clears the selection.
            Func<CompareHModes, int> index = m =>
            {
                for (int i = 0; i < mode.Items.Count; i++)
                    if ((CompareHModes)Get(mode.Items[i], "Mode") == m) return i;
                return -1;
            };
            mode.SelectedIndex = index(CompareHModes.PointTable);
            System.Data.DataTable table = (System.Data.DataTable)Get(tab, "_Table");
            table.Rows.Clear();
            foreach (double pos in new[] { 10d, 20d, 30d })
                table.Rows.Add(table.Rows.Count + 1, pos);
            Call(tab, "button_download_Click");
            int remain = 0, runned = 0;
            double current = 0;
            Assert.Equal(MotionControllerResult.Success, motion.CompareHGetState(0, ref remain, ref current, ref runned));
            Assert.Equal(3, remain);
            // Starts from ExtCompare, so a read that writes nothing fails against PointTable.
            CompareHModes set = CompareHModes.ExtCompare;
            motion.CompareHGetMode(0, ref set);
            Assert.Equal(CompareHModes.PointTable, set);

            mode.SelectedIndex = index(CompareHModes.PointLiner);
            // The linear mode takes an increment of 5 and a count of 7 from these controls when
            // downloading.
            Find<NumericUpDown>(tab, "numericUpDown_linerinc").Value = 5;
            Find<NumericUpDown>(tab, "numericUpDown_linernum").Value = 7;
            Call(tab, "button_download_Click");
            double inc = 0;
            int count = 0;
            Assert.Equal(MotionControllerResult.Success, motion.CompareHGetLiner(0, ref inc, ref count));
            Assert.Equal(5, inc);
            Assert.Equal(7, count);
            // Clearing empties the compare queue, so the remaining count read afterwards is 0.
            Call(tab, "button_clear_Click");
            motion.CompareHGetState(0, ref remain, ref current, ref runned);
            Assert.Equal(0, remain);

            // A click on the output LED flips the compare output.
            bool before = false, after = false;
            motion.CompareHReadPin(0, ref before);
            // Reads the pin before and after the click, so the flip is checked whatever state the
            // pin started in.
            Call(tab, "pictureBox1_Click");
            motion.CompareHReadPin(0, ref after);
            Assert.NotEqual(before, after);
            Close(main);
        }

        [Fact]
        public void ContinuousPWMFollowSettingsReachTheCard()
        {
            // Only a card with PWM outputs (the simulated 0x5400) follows them. (No simulated card
            // offers DA follow: the tab shows it only when the card lists the DA list action.)
            Assert.True(HasCard(0x5400));
            MainForm main;
            MotionControllerBase motion;
            MotionTestContinuousForm tab = OpenTab<MotionTestContinuousForm>(0x5400, out main, out motion);
            OnDialog<MotionTestContinuousPWMEditForm>(f =>
            {
                DataGridView grid = Find<DataGridView>(f, "dataGridView1");
                // Cell 3 of row 0 gets 1500 and cell 5 gets 800; the profile read below checks
                // cell 5's 800 as the channel's follow maximum velocity.
                grid.Rows[0].Cells[3].Value = 1500d;
                // Each follow mode is picked in the cell's open list; the pick lets the grid move on.
                grid.CurrentCell = grid.Rows[0].Cells[4];
                grid.BeginEdit(true);
                ((ComboBox)grid.EditingControl).SelectedIndex = 3;
                grid.CurrentCell = grid.Rows[1].Cells[4];
                // The current cell must have moved to row 1 while row 0's list was still open.
                Assert.Equal(1, grid.CurrentCell.RowIndex);
                grid.BeginEdit(true);
                ((ComboBox)grid.EditingControl).SelectedIndex = 2;
                grid.Rows[0].Cells[5].Value = 800d;
                Find<CheckBox>(f, "checkBox_enable").Checked = true;
                Call(f, "button_ok_Click");
            });
            // The set click opens the PWM edit dialog that the timer armed above answers.
            Call(tab, "button_pwm_set_Click");

            // A run sends the follow settings with the profile; the card reports them back.
            ((MotionTestContinuousForm.ContinuousConfig)Get(tab, "_Config")).Items.Clear();
            AddSegment(tab, f => LineTo(f, 10, 10));
            Call(tab, "button_run_Click");
            // The profile is read once axis 1 nears the end point, by which time the run has sent
            // its settings to the card.
            WaitFor(() => Pos(motion, 1) > 9.999);
            MotionControllerBase.LinerProfile read = new MotionControllerBase.LinerProfile();
            Assert.Equal(MotionControllerResult.Success, motion.GetLinerProfile(0, read));
            Assert.Equal(PWMFollowModes.FollowDuty, read.PWMFollowMode[0]);
            Assert.Equal(PWMFollowModes.NoFollowHigh, read.PWMFollowMode[1]);
            Assert.Equal(800, read.PWMFollowMaxVel[0]);
            Close(main);
        }

        [Fact]
        public void ContinuousTableAndComparePointsAreKeptBetweenOpenings()
        {
            MainForm main;
            MotionControllerBase motion;
            MotionTestContinuousForm tab = OpenContinuous(out main, out motion, this);
            AddSegment(tab, f => LineTo(f, 12, 34));
            MotionTestSingleAxisCompareForm compare = null;
            // The compare tab is taken from the same test window and brought to the front, which
            // loads it before its items are cleared.
            foreach (MotionTestTabFormBase t in main.MotionTestForm.Tabs)
                if (t is MotionTestSingleAxisCompareForm) compare = (MotionTestSingleAxisCompareForm)t;
            main.MotionTestForm.CurrentTab = compare;
            ((CompareCollection)Get(compare, "_Items")).Clear();
            OnDialog<MotionControllerAddCmpPointForm>(f =>
            {
                Find<NumericUpDown>(f, "numericUpDown_pos").Value = 56;
                Call(f, "button_ok_Click");
            });
            // The new point is entered at position 56; other dialog fields keep their defaults.
            Call(compare, "toolStripMenuItem_cmp_add_Click");
            Close(main);

            // Reopens with the compare tab in front; the continuous tab is only looked up in Tabs,
            // not brought to the front.
            compare = OpenTab<MotionTestSingleAxisCompareForm>(0x3800, out main, out motion);
            foreach (MotionTestTabFormBase t in main.MotionTestForm.Tabs)
                if (t is MotionTestContinuousForm) tab = (MotionTestContinuousForm)t;
            MotionTestContinuousForm.ContinuousConfig config = (MotionTestContinuousForm.ContinuousConfig)Get(tab, "_Config");
            Assert.Equal(1, config.Items.Count);
            // The kept segment holds the end point of the line added above, for axes 0 and 1.
            Assert.Equal(new[] { 12d, 34d }, config.Items[0].EndPos);
            CompareCollection items = (CompareCollection)Get(compare, "_Items");
            Assert.Equal(1, items.Count);
            // The kept compare point has position 56 in its first value.
            Assert.Equal(56, items[0].CmpPos[0]);
            Close(main);
        }
    }
}
