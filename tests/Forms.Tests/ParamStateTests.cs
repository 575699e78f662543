/*
 * Drives the program's windows end to end on the simulated cards. Each test opens the main window
 * through OpenMain, which waits for the card scan and picks the card of one model. The test then
 * opens a child window through the main window's Show methods and sets that window's controls
 * directly. The helpers find controls by name anywhere under a parent and pump the Windows Forms
 * message loop while waiting. They also close message boxes from a timer, so button handlers that
 * show one can return. Every test ends in CloseMain from a finally block, because the cards and
 * the static contexts are shared by the whole collection.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;
using Xunit;

namespace Forms.Tests
{
    /// <summary>
    /// The parameter, state, monitor and EtherCAT debug windows, opened from the main window on the
    /// simulated cards (0x3800 pulse, 0x3032 EtherCAT, 0x23032 RTEX).
    /// </summary>
    [Collection("SimulatedCards")]
    public class ParamStateTests
    {
        /// <summary>
        /// Shows the main window, waits for its card scan and selects the card of the given model.
        /// </summary>
        private static MainForm OpenMain(int modelid, out MotionControllerBase motion)
        {
            // MotionContext is static, so only the first test of the process initialises it and
            // later tests reuse its config.
            if (MotionContext.Config == null)
                MotionContext.Init();
            // no output window: it would listen to every driver call of the process
            MotionContext.Config.OutputFormShow = false;
            // The window starts its card scan itself once it is shown.
            MainForm main = new MainForm();
            main.Show();
            ListView list = Find<ListView>(main, "listView_dev");
            // The list is read only when it has items and the refresh button is enabled again, so
            // the scan has finished before any item is used.
            WaitFor(() => list.Items.Count > 0 && Find<Button>(main, "button_refresh").Enabled);
            motion = null;
            // Each list item carries its controller in Tag. The loop does not stop at a match, so
            // if two cards had this model the last one would be selected and returned.
            foreach (ListViewItem item in list.Items)
            {
                MotionControllerBase m = (MotionControllerBase)item.Tag;
                if (m.ControllerFeature.ModelId == modelid)
                {
                    item.Selected = true;
                    motion = m;
                }
            }
            Assert.NotNull(motion);
            // This checks that selecting the list item is what the main window reports as its
            // card, since its Show methods act on that card.
            Assert.Same(motion, main.GetSelectedMotion());
            return main;
        }

        /// <summary>
        /// Closes the windows the test opened and the main window (which closes the cards), then scans again, so later tests find
        /// connected cards.
        /// </summary>
        private static void CloseMain(MainForm main)
        {
            // A copy is walked because closing a form removes it from Application.OpenForms. Forms
            // whose handle belongs to another thread report InvokeRequired and are left alone.
            foreach (Form form in ToList(Application.OpenForms))
            {
                if (form != main && !form.InvokeRequired)
                    form.Close();
            }
            main.Close();
            main.Dispose();
            // Closing the main window closes the cards, so a new scan connects them again for the
            // next test.
            MotionControllerContext.Manager.Init();
        }

        /// <summary>
        /// Returns the first open form of type T. It throws when none is open, so a Show call that
        /// opened nothing fails the test here.
        /// </summary>
        private static T Opened<T>() where T : Form
        {
            foreach (Form form in Application.OpenForms)
            {
                if (form is T)
                    return (T)form;
            }
            throw new InvalidOperationException(typeof(T).Name + " is not open");
        }

        private static T Find<T>(Control parent, string name) where T : Control
        {
            // Controls.Find with true searches nested containers too. The [0] throws
            // IndexOutOfRangeException when no control has that name.
            return (T)parent.Controls.Find(name, true)[0];
        }

        /// <summary>
        /// Polls every 20 ms and pumps messages in between, so timers and handlers of the open
        /// windows can run. After 20 seconds it fails with "timed out".
        /// </summary>
        private static void WaitFor(Func<bool> condition)
        {
            DateTime end = DateTime.Now.AddSeconds(20);
            while (!condition())
            {
                Assert.True(DateTime.Now < end, "timed out");
                Application.DoEvents();
                Thread.Sleep(20);
            }
        }

        /// <summary>
        /// Pumps messages for a fixed time, giving an open window's refresh timer a chance to
        /// update its grid.
        /// </summary>
        private static void Pump(int ms)
        {
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
        }

        /// <summary>
        /// A mouse click on a control without PerformClick (the output check boxes).
        /// </summary>
        private static void Click(Control control)
        {
            // OnClick is protected, so it is called through reflection. On a CheckBox it toggles
            // Checked and raises the handlers, as a mouse click does.
            typeof(Control).GetMethod("OnClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .Invoke(control, new object[] { EventArgs.Empty });
        }

        /// <summary>
        /// Clicks a button whose handler shows a message box, and closes that box.
        /// </summary>
        private static void ClickAndConfirm(Button button)
        {
            Form owner = button.FindForm();
            // PerformClick blocks while the message box runs its modal loop. That loop still
            // dispatches this UI timer's Tick, which closes every modal form other than the
            // button's own window, so PerformClick returns.
            System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer();
            closer.Interval = 100;
            closer.Tick += (s, e) =>
            {
                // A copy again, since Close changes Application.OpenForms.
                foreach (Form form in new List<Form>(ToList(Application.OpenForms)))
                {
                    if (form.Modal && form != owner)
                        form.Close();
                }
            };
            closer.Start();
            button.PerformClick();
            closer.Stop();
            closer.Dispose();
        }

        private static List<Form> ToList(FormCollection forms)
        {
            List<Form> list = new List<Form>();
            foreach (Form form in forms)
                list.Add(form);
            return list;
        }

        /// <summary>
        /// The grid row that shows the given setting (rows carry a PropertyItem sharing the setting's array).
        /// </summary>
        private static DataGridViewRow RowOf(MotionControllerPropertySetPanel panel, MotionControllerSetBase.SetItem setitem)
        {
            // The comparison is on object references: a row matches when its PropertyItem holds
            // the very array the setting holds, not an equal one.
            foreach (DataGridViewRow row in panel.DataGridView.Rows)
            {
                PropertyItem item = row.Tag as PropertyItem;
                if (item != null && item.Value == setitem.Value)
                    return row;
            }
            throw new InvalidOperationException(setitem.Name + " not shown");
        }

        [Fact]
        public void ParameterChangedDownloadedAndUploadedBack()
        {
            MotionControllerBase motion;
            MainForm main = OpenMain(0x3800, out motion);
            try
            {
                main.ShowParamSetForm();
                MotionParamSetForm form = Opened<MotionParamSetForm>();
                MotionControllerPropertySetPanel panel = Find<MotionControllerPropertySetPanel>(form, "motionControllerPropertySetPanel_axis");
                MotionControllerSetBase.SetItem softel = motion.MotionControllerSet.SetSoftELFWD;
                // This is the last axis. Column 0 holds the item name, so axis n is shown in
                // column n + 1.
                int axis = motion.AxisFeature.AxisNum - 1;
                DataGridViewCell cell = RowOf(panel, softel).Cells[axis + 1];

                // Writing the cell writes through to the setting's array, and the assert reads it
                // back from the setting rather than from the grid.
                cell.Value = "12345";
                Assert.Equal(12345, (double)softel.GetValue(axis));
                // The download writes the settings to the card, so 12345 is now on the card.
                ClickAndConfirm(Find<Button>(form, "button_download"));

                // out of range: clamped to the item's limit
                cell.Value = "5e12";
                // The card still holds 12345, because the clamped value only exists in memory.
                Assert.Equal(1000000000, (double)softel.GetValue(axis));

                // The upload reads the card back into the setting, replacing the clamped value.
                // The row and cell are then looked up again instead of reusing the earlier cell.
                ClickAndConfirm(Find<Button>(form, "button_upload"));
                cell = RowOf(Find<MotionControllerPropertySetPanel>(form, "motionControllerPropertySetPanel_axis"), softel).Cells[axis + 1];
                Assert.Equal("12345", cell.Value);
                Assert.Equal(12345, (double)softel.GetValue(axis));
                form.Close();
            }
            finally
            {
                CloseMain(main);
            }
        }

        [Fact]
        public void ParametersExportedAndImported()
        {
            // A folder with a fresh name per run, so the ini never clashes with another file. The
            // finally block deletes it.
            string dir = Path.Combine(Path.GetTempPath(), "ParamStateTests_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string path = Path.Combine(dir, "motioncontroller.ini");
            MotionControllerBase motion;
            MainForm main = OpenMain(0x3800, out motion);
            try
            {
                main.ShowParamSetForm();
                MotionParamSetForm form = Opened<MotionParamSetForm>();
                MotionControllerPropertySetPanel panel = Find<MotionControllerPropertySetPanel>(form, "motionControllerPropertySetPanel_axis");
                MotionControllerSetBase.SetItem softelrev = motion.MotionControllerSet.SetSoftELREV;
                // Column 2 is axis 1, and the export writes it under the key SOFTELREV2.
                RowOf(panel, softelrev).Cells[2].Value = "-321.25";

                form.ExportIni(path);
                Assert.Contains("SOFTELREV2=-321.25", File.ReadAllText(path));

                // A different value is set first, so the asserts show that the import restored
                // both the setting and the cell.
                RowOf(panel, softelrev).Cells[2].Value = "7";
                form.ImportIni(path);
                Assert.Equal(-321.25, (double)softelrev.GetValue(1));
                Assert.Equal("-321.25", RowOf(panel, softelrev).Cells[2].Value);
                form.Close();
            }
            finally
            {
                CloseMain(main);
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void StateWindowFollowsAMoveAndTogglesAnOutput()
        {
            MotionControllerBase motion;
            MainForm main = OpenMain(0x3800, out motion);
            try
            {
                // The grid has one row per axis, so the row index equals the axis number.
                const int axis = 3;
                MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
                // The speed of 2000 with short ramps keeps the 10000 move running well past the
                // 500 ms pump below, so a position strictly between 0 and 10000 is shown.
                profile.Speed = 2000;
                profile.Acc = 0.05;
                profile.Dec = 0.05;
                Assert.Equal(MotionControllerResult.Success, motion.SetMoveProfile(axis, profile));
                Assert.Equal(MotionControllerResult.Success, motion.SetPosition(axis, 0));

                main.ShowStateForm();
                MotionStateForm form = Opened<MotionStateForm>();
                DataGridView grid = Find<MotionAxisStatePanel>(form, "motionAxisStatePanel1").DataGridView;
                // Gives the window's refresh time to fill the grid before it is read.
                Pump(300);
                Assert.Equal("0", grid.Rows[axis].Cells[1].Value);

                // PMove returns while the axis is still moving, and the pump lets the grid show
                // intermediate positions.
                Assert.Equal(MotionControllerResult.Success, motion.PMove(axis, 10000, true));
                Pump(500);
                double shown = double.Parse((string)grid.Rows[axis].Cells[1].Value);
                Assert.True(shown > 0 && shown < 10000, "position shown while moving: " + shown);
                // The axis is stopped so later tests do not find it moving.
                motion.Stop(axis, false);

                CheckBox out0 = Find<CheckBox>(form, "checkBox_out0");
                bool before = false;
                // The check box must match the card's output 0 when the window opens.
                motion.ReadIOOut(0, ref before);
                Assert.Equal(before, out0.Checked);
                // The click's handler writes the output, so the card and the check box must both
                // flip.
                Click(out0);
                bool after = false;
                motion.ReadIOOut(0, ref after);
                Assert.Equal(!before, after);
                Assert.Equal(after, out0.Checked);
                // A second click puts the output back as it was for later tests.
                Click(out0);
                form.Close();
            }
            finally
            {
                CloseMain(main);
            }
        }

        [Fact]
        public void MonitorWindowShowsTheBusAndClearsItsError()
        {
            MotionControllerBase motion;
            // The simulated RTEX bus (card 2) reports error 0x1A from the main window's scan on.
            Environment.SetEnvironmentVariable("LTDMC_SIM_BUS_ERRORS", "2:0x1A");
            MainForm main = OpenMain(0x23032, out motion);
            // The variable is cleared right after the scan, so later scans in the collection run
            // without it.
            Environment.SetEnvironmentVariable("LTDMC_SIM_BUS_ERRORS", null);
            try
            {
                main.ShowMonitorForm();
                MotionMonitorForm form = Opened<MotionMonitorForm>();
                // The simulated RTEX bus: two drives.
                Assert.Equal("总线轴数：2", Find<Label>(form, "label_axisnum").Text);
                // The label must not hold "--", which shows the window filled it.
                Assert.DoesNotContain("--", Find<Label>(form, "label_consume").Text);

                DataGridView grid = Find<DataGridView>(form, "dataGridView_axis");
                // One grid row for each of the two bus axes given by the label above.
                Assert.Equal(2, grid.Rows.Count);
                Label buserror = Find<Label>(form, "label_buserror");
                // The window shows the code as four hex digits, so 0x1A appears as 0x001A.
                Assert.Equal("总线错误码：0x001A", buserror.Text);
                Find<Button>(form, "button_clearbuserror").PerformClick();
                // The clear button's handler updates the label before PerformClick returns.
                Assert.Equal("总线错误码：0x0000", buserror.Text);
                form.Close();
            }
            finally
            {
                CloseMain(main);
            }
        }

        [Fact]
        public void DebugWindowWritesAndReadsBackAnObjectValue()
        {
            MotionControllerBase motion;
            MainForm main = OpenMain(0x3032, out motion);
            try
            {
                main.ShowDebugForm();
                MotionEtherCATDebugForm form = Opened<MotionEtherCATDebugForm>();
                // Node 1, object 0x607A subindex 0, is written with 4321 through SDO, and the
                // result label must contain the success text.
                Find<NumericUpDown>(form, "numericUpDown_node").Value = 1;
                Find<TextBox>(form, "textBox_index").Text = "0x607A";
                Find<TextBox>(form, "textBox_subindex").Text = "0";
                TextBox value = Find<TextBox>(form, "textBox_value");
                value.Text = "4321";
                Find<Button>(form, "button_sdowrite").PerformClick();
                Assert.Contains("成功", Find<Label>(form, "label_result").Text);

                // The value box is emptied first, so the read must be what fills it with 4321.
                value.Text = "";
                Find<Button>(form, "button_sdoread").PerformClick();
                Assert.Equal("4321", value.Text);
                form.Close();
            }
            finally
            {
                CloseMain(main);
            }
        }
    }
}
