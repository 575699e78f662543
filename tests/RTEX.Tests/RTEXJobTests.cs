/*
 * Tests the RTEX windows on the simulated RTEX card. They cover the configuration window's
 * topology and cycle lists, the configuration download, the servo parameter window and the bus log
 * reader. RTEXMotion scans once and caches the card whose RTEX feature is enabled. Each window is
 * built directly on that card, and Field reaches its private controls by reflection. RTEXContext's
 * configuration, form and events are static, so what one test leaves there is seen by the next.
 * WaitFor pumps the message loop during long jobs, and AnswerSaveDialog fills in the managed save
 * dialog so the log save can finish.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.RTEX;
using Evmenex.DMCMotion.RTEX.Controls;
using Evmenex.DMCMotion.RTEX.Env;
using Xunit;

namespace RTEX.Tests
{
    /// <summary>
    /// The user jobs of the RTEX part on the simulated RTEX card (0x23032). RTEXContext is static,
    /// so all tests share one class and run one after another.
    /// </summary>
    public class RTEXJobTests
    {
        /// <summary>
        /// Static, so one scan serves every test of the class.
        /// </summary>
        static MotionControllerBase _Motion;

        static MotionControllerBase RTEXMotion()
        {
            // The scan runs only on first use. The loop does not stop at a match, so it keeps the
            // last card with RTEX enabled.
            if (_Motion == null)
            {
                MotionControllerContext.Manager.Init();
                for (int i = 0; i < MotionControllerContext.Manager.Items.Count; i++)
                {
                    if (MotionControllerContext.Manager.Items[i].RTEXFeature.Enabled)
                        _Motion = MotionControllerContext.Manager.Items[i];
                }
            }
            Assert.NotNull(_Motion);
            return _Motion;
        }

        static T Field<T>(object owner, string name)
        {
            // Looks the field up on the object's runtime type, by exact name. A wrong name makes
            // GetField return null, and the call then throws NullReferenceException.
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        static RTEXConfigForm OpenConfigForm()
        {
            RTEXConfigForm form = new RTEXConfigForm(RTEXMotion());
            form.Show();
            // DoEvents lets the window's load work run before the test reads it.
            Application.DoEvents();
            return form;
        }

        static void WaitFor(Func<bool> done)
        {
            DateTime end = DateTime.Now.AddSeconds(10);
            // Unlike the Forms helper, this loop ends at the timeout, and the final assert decides
            // the result.
            while (!done() && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            Assert.True(done());
        }

        [Fact]
        public void OpenConfig_ShowsScannedSlavesInTopology_AndSelectsClickedSlave()
        {
            MotionControllerBase motion = RTEXMotion();
            ushort[] info = null;
            // The scan's entry 1 is used below as the MacId of the second slave.
            Assert.Equal(MotionControllerResult.Success, motion.RTEXScan(0, ref info));
            Assert.True(info.Length >= 2);
            // A slave already in the configuration keeps its settings when the scan finds it again.
            RTEXContext.Config.Device.Slaves.Clear();
            // The slave is added in Module mode, so the window must keep that mode after it
            // rescans.
            RTEXContext.Config.Device.Slaves.Add(new RTEXDeviceSlave { MacId = info[1], Mode = RTEXDeviceSlave.SlaveModes.Module });

            using (RTEXConfigForm form = OpenConfigForm())
            {
                // The simulated bus has two drives.
                Assert.Equal(2, RTEXContext.Config.Device.Slaves.Count);
                MasterConfigControl master = Field<MasterConfigControl>(form, "masterConfigControl1");
                TopFigureControl top = Field<TopFigureControl>(master, "topFigureControl1");
                Assert.Equal(motion.Name, top.NodeRoot.Text);
                Assert.Equal(2, top.NodeRoot.Nodes.Count);
                RTEXDeviceSlave slave = (RTEXDeviceSlave)top.NodeRoot.Nodes[1].Tag;
                Assert.Equal(info[1], slave.MacId);
                Assert.Equal(RTEXDeviceSlave.SlaveModes.Module, slave.Mode);
                Assert.NotEmpty(slave.DevName);
                // The node text is the index in brackets followed by the device name.
                Assert.Equal("[1]" + slave.DevName, top.NodeRoot.Nodes[1].Text);

                // A click on the second slave's picture selects that slave.
                Rectangle b = (Rectangle)typeof(TopFigureControl.TopNodeItem).GetProperty("Bounds", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(top.NodeRoot.Nodes[1]);
                Point p = new Point(b.Left + b.Width / 2 + top.AutoScrollPosition.X, b.Top + 10 + top.AutoScrollPosition.Y);
                // MouseDown gives the point, and the Click that follows is what selects the node,
                // as a real click would.
                typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(top, new object[] { new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0) });
                typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(top, new object[] { EventArgs.Empty });
                Assert.Same(top.NodeRoot.Nodes[1].Tag, Field<PropertyGrid>(form, "propertyGrid1").SelectedObject);
            }
        }

        [Fact]
        public void ChooseCyclePair_WritesBothTimesAndMirrorsTheOtherList()
        {
            using (RTEXConfigForm form = OpenConfigForm())
            {
                MasterConfigControl master = Field<MasterConfigControl>(form, "masterConfigControl1");
                ComboBox cycle = Field<ComboBox>(master, "comboBox_cycle");
                // Entry 5 is the pair 1ms/2ms, stored as 1000 and 2000. The second list follows to
                // the same index.
                cycle.SelectedIndex = 5;
                Assert.Equal("1ms/2ms", cycle.SelectedItem.ToString());
                Assert.Equal(1000, RTEXContext.Config.Device.CycleTime);
                Assert.Equal(2000, RTEXContext.Config.Device.CycleCmdTime);
                Assert.Equal(5, Field<ComboBox>(master, "comboBox_cycletime").SelectedIndex);
            }
        }

        [Fact]
        public void DownloadConfig_AsksToCloseFormsThenToReset_AndReadsBack()
        {
            MotionControllerBase motion = RTEXMotion();
            List<string> calls = new List<string>();
            EventHandler before = (s, e) => calls.Add("before");
            EventHandler reset = (s, e) => calls.Add("reset");
            RTEXContext.ConfigDownloadBefore += before;
            RTEXContext.SystemReset += reset;
            try
            {
                RTEXConfigForm form = OpenConfigForm();
                MasterConfigControl master = Field<MasterConfigControl>(form, "masterConfigControl1");
                // Entry 3 is the pair 0.5ms/1ms, which is read back below as 500 and 1000.
                Field<ComboBox>(master, "comboBox_cycle").SelectedIndex = 3;
                Field<ToolStripButton>(form, "toolStripButton_download").PerformClick();

                // Both events fire in this order. The download also disposes the form and clears
                // RTEXContext.ConfigForm, so the form is not disposed again here.
                Assert.Equal(new[] { "before", "reset" }, calls);
                Assert.True(form.IsDisposed);
                Assert.Null(RTEXContext.ConfigForm);
            }
            finally
            {
                RTEXContext.ConfigDownloadBefore -= before;
                RTEXContext.SystemReset -= reset;
            }

            uint time = 0, cmdtime = 0;
            motion.RTEXGetCycle(0, ref time, ref cmdtime);
            Assert.Equal(500u, time);
            Assert.Equal(1000u, cmdtime);
            string ini = null;
            Assert.Equal(MotionControllerResult.Success, motion.RTEXUploadSettings(ref ini));
            // The simulated RTEX card's two drives.
            Assert.StartsWith("[RTEX]\r\nCycleTime=500\r\nCycleCmdTime=1000\r\nSlaveNum=2\r\n", ini);
            // The configuration file is saved with the new command cycle too.
            Assert.Equal(1000, RTEXConfig.Load(RTEXContext.ConfigPath).Device.CycleCmdTime);

            using (RTEXConfigForm form = OpenConfigForm())
            {
                MasterConfigControl master = Field<MasterConfigControl>(form, "masterConfigControl1");
                // A new window shows the downloaded cycle in its text box and selects the same
                // list entry.
                Assert.Equal("0.5ms/1ms", Field<TextBox>(master, "textBox_cycle").Text);
                Assert.Equal(3, Field<ComboBox>(master, "comboBox_cycle").SelectedIndex);
            }
        }

        [Fact]
        public void ServoParameters_ReadWriteAttrEepromAndDriveReset()
        {
            MotionControllerBase motion = RTEXMotion();
            using (RTEXServSetForm form = new RTEXServSetForm(motion))
            {
                form.Show();
                // Axis 1, index 0x1000, subindex 2.
                Field<NumericUpDown>(form, "numericUpDown_axis").Value = 1;
                Field<NumericUpDown>(form, "numericUpDown_index").Value = 0x1000;
                Field<NumericUpDown>(form, "numericUpDown_subindex").Value = 2;
                NumericUpDown value = Field<NumericUpDown>(form, "numericUpDown_value");
                Button read = Field<Button>(form, "button_read");
                Button write = Field<Button>(form, "button_write");

                value.Value = -1234;
                write.PerformClick();
                // After the write, the EEPROM write stores -1234, so the drive reset below
                // restores it.
                Field<Button>(form, "button_write_eeprom").PerformClick();
                value.Value = 0;
                read.PerformClick();
                Assert.Equal(-1234m, value.Value);

                // An unsaved write is lost when the drive resets; the EEPROM value comes back.
                value.Value = 77;
                write.PerformClick();
                Field<Button>(form, "button_driverreset").PerformClick();
                read.PerformClick();
                Assert.Equal(-1234m, value.Value);

                // The simulated drive's parameters are readable and writable: attributes 3.
                Field<Button>(form, "button_read_attr").PerformClick();
                Assert.Equal(3m, value.Value);
            }
        }

        [Fact]
        public void BusLog_StartWithTrigger_PollsUntilEnd_SavesLogAndChecksBytes()
        {
            // Opening and closing the configuration window fills RTEXContext's slave list, which
            // the log form reads for its node list.
            OpenConfigForm().Close();
            Assert.NotEmpty(RTEXContext.Config.Device.Slaves);
            string dir = Path.Combine(Path.GetTempPath(), "rtex-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "log.txt");
            using (RTEXLogReaderForm form = new RTEXLogReaderForm(RTEXMotion()))
            {
                form.Show();
                Application.DoEvents();
                // The first node id is 0. SelectedItem is a boxed int, and Assert.Equal compares
                // it as an object.
                Assert.Equal(0, Field<ComboBox>(form, "comboBox_nodeid").SelectedItem);
                Field<CheckBox>(form, "checkBox_stopcondition").Checked = true;
                Field<TextBox>(form, "textBox_maskdata").Text = "0x00";
                Field<TextBox>(form, "textBox_conditiondata").Text = "0";
                // The trigger is switched on with a stop count of 3, so the run ends on its own,
                // and WaitFor waits for that.
                Field<TextBox>(form, "textBox_stopcount").Text = "3";
                Button start = Field<Button>(form, "button_start");
                start.PerformClick();
                // While the log runs, the button reads STOP and groupBox2 is disabled.
                Assert.Equal("STOP", start.Text);
                Assert.False(Field<GroupBox>(form, "groupBox2").Enabled);
                WaitFor(() => start.Text == "START");
                Assert.True(Field<GroupBox>(form, "groupBox2").Enabled);

                // The save dialog is answered from a timer on the UI thread.
                Timer timer = new Timer { Interval = 200 };
                timer.Tick += (s, e) => AnswerSaveDialog(file, timer);
                timer.Start();
                Field<Button>(form, "button_savelog").PerformClick();
                // PerformClick returns only after the dialog has closed and the file is written.
                timer.Dispose();
                string[] lines = File.ReadAllLines(file);
                Assert.NotEmpty(lines);
                foreach (string line in lines)
                {
                    // Each line is " RX:" with 16 hex bytes each followed by a comma, then " TX:"
                    // with 16 more.
                    Assert.Matches("^ RX:([0-9A-F]{2},){16} TX:([0-9A-F]{2},){16}$", line);
                }

                // The check fills one text box per byte, from RX_0 to TX_15, with two hex digits
                // each.
                Field<Button>(form, "button_check").PerformClick();
                Assert.Matches("^[0-9A-F]{2}$", Field<TextBox>(form, "textBox_RX_0").Text);
                Assert.Matches("^[0-9A-F]{2}$", Field<TextBox>(form, "textBox_TX_15").Text);
            }
            // The temporary folder is removed only after the form is disposed.
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// Types the file name into the open save dialog (Mono's managed file dialog) and presses Save.
        /// </summary>
        static void AnswerSaveDialog(string file, Timer timer)
        {
            foreach (Form f in Application.OpenForms)
            {
                // A managed dialog's form keeps its FileDialog in the private field "owner", and
                // forms without that field are skipped.
                FieldInfo owner = f.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance);
                FileDialog dialog = owner == null ? null : owner.GetValue(f) as FileDialog;
                if (dialog != null)
                {
                    // The timer stops before the Save click, so no later tick can touch the dialog
                    // again.
                    timer.Stop();
                    BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Instance;
                    // Into the file's folder first: the one the dialog starts in may be gone (Mono keeps the last one used).
                    typeof(FileDialog).GetMethod("SetFileAndDirectory", flags).Invoke(dialog, new object[] { file });
                    ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog)).Text = file;
                    ((Button)typeof(FileDialog).GetField("openSaveButton", flags).GetValue(dialog)).PerformClick();
                    return;
                }
            }
        }
    }
}
