/*
 * Drives the main window's handlers against simulated cards while the window runs on its own
 * thread. MainWindowFixture starts the window on an STA thread inside Application.Run and waits
 * for its Shown event. When the class ends, it closes the forms of that thread and rescans the
 * cards. The tests read private fields and call handlers by reflection, and they do UI work
 * through Invoke on the window's thread. Handlers that open modal dialogs are queued with
 * BeginInvoke, and the dialog is then found in Application.OpenForms. Each test first waits for a
 * finished scan.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms;
using Evmenex.DMCMotion.Motions;
using Xunit;

namespace Forms.Tests
{
    /// <summary>
    /// The main window running on its own UI thread, as the program starts it.
    /// </summary>
    public class MainWindowFixture : IDisposable
    {
        /// <summary>
        /// Assigned on the UI thread. The test thread reads it only after the shown signal has been
        /// set.
        /// </summary>
        public MainForm Form;
        private readonly Thread _Thread;

        public MainWindowFixture()
        {
            // Output windows that earlier tests left open on threads that no longer pump messages would
            // block every driver call (they Invoke on each message): they stop listening.
            Detach(typeof(MotionControllerContext), "MessageOutput");
            Detach(typeof(Evmenex.DMCMotion.EtherCAT.EtherCATContext), "MessageOutput");
            Detach(typeof(Evmenex.DMCMotion.EtherCAT.EtherCATContext), "ErrorOutput");
            // Set either by the Shown event or by the catch block. A failure during start-up
            // therefore ends the 30 second wait at once instead of timing out.
            ManualResetEvent shown = new ManualResetEvent(false);
            Exception error = null;
            _Thread = new Thread(() =>
            {
                try
                {
                    // Init, the settings change and the form construction all run on the new
                    // thread, so that thread owns the form's handle and message loop.
                    MotionContext.Init();
                    // The settings file of the test host is shared: no output window left over from it.
                    MotionContext.Config.OutputFormShow = false;
                    Form = new MainForm();
                    Form.Shown += (s, e) => shown.Set();
                    Application.Run(Form);
                }
                catch (Exception e)
                {
                    error = e;
                    shown.Set();
                }
            });
            // WinForms needs a single-threaded apartment. As a background thread, it cannot keep
            // the test process alive if the window never closes.
            _Thread.SetApartmentState(ApartmentState.STA);
            _Thread.IsBackground = true;
            _Thread.Start();
            Assert.True(shown.WaitOne(30000), "the main window did not show");
            // An exception caught on the UI thread is raised again on the test thread, wrapped, so
            // the fixture fails with the original cause attached.
            if (error != null) throw new InvalidOperationException("main window failed", error);
        }

        private static void Detach(Type type, string name)
        {
            // Reads a private static delegate field by name. When the field is missing or holds no
            // handlers, nothing changes.
            FieldInfo field = type.GetField(name, BindingFlags.Static | BindingFlags.NonPublic);
            Delegate handlers = field == null ? null : (Delegate)field.GetValue(null);
            if (handlers == null) return;
            // Iterates over a snapshot of the invocation list. Delegate.Remove returns a new
            // delegate each time, which is written back to the field once at the end.
            foreach (Delegate handler in handlers.GetInvocationList())
            {
                if (handler.Target is MotionOutputForm) handlers = Delegate.Remove(handlers, handler);
            }
            field.SetValue(null, handlers);
        }

        public void Dispose()
        {
            try
            {
                // The windows of this UI thread close with it (the output window listens to static
                // events: left open, it would wait on a thread that no longer runs).
                Form.Invoke(new MethodInvoker(() =>
                {
                    // ToList copies OpenForms first, because closing a form removes it from that
                    // collection during the loop.
                    foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                    {
                        if (form != Form && !form.InvokeRequired) form.Close();
                    }
                    // Closing the main form ends Application.Run, which lets the thread finish so
                    // Join can return.
                    Form.Close();
                }));
            }
            catch (Exception)
            {
            }
            // Waits at most 5 seconds. If the thread is still running after that, it is a
            // background thread and does not block the process from exiting.
            _Thread.Join(5000);
            // Closing the program closed the cards; the other tests of the collection find them open again.
            MotionControllerContext.Manager.Init();
        }
    }

    /// <summary>
    /// The main window's jobs against the simulated cards (0x3800 pulse, 0x3032 EtherCAT, 0x23032 RTEX).
    /// </summary>
    [Collection("SimulatedCards")]
    public class MainWindowTests : IClassFixture<MainWindowFixture>
    {
        private readonly MainForm _Form;

        public MainWindowTests(MainWindowFixture fixture)
        {
            // xUnit builds a new test class instance for each test, so this wait runs before every
            // test. It requires an enabled refresh button and more than 2 listed cards.
            _Form = fixture.Form;
            // Every job starts from a finished scan.
            WaitFor(() => Get<Button>("button_refresh").Enabled && ListView.Items.Count > 2, 20);
        }

        #region helpers

        private T Ui<T>(Func<T> func)
        {
            // Control.Invoke runs the function on the window's thread and waits for it. Its result
            // comes back as object and is cast here.
            return (T)_Form.Invoke(func);
        }

        private void Ui(Action action)
        {
            _Form.Invoke(action);
        }

        private T Get<T>(string field, object owner = null)
        {
            owner = owner ?? _Form;
            // Reads an instance field, public or not, by name. owner defaults to the main window.
            // Only the reference is read on the test thread. Any use of the control must still go
            // through Ui. A wrong name makes GetField return null and throws
            // NullReferenceException.
            return (T)owner.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);
        }

        private void Call(string method, object owner = null, params object[] args)
        {
            owner = owner ?? _Form;
            // The method is looked up on the test thread but invoked through Ui, so the handler
            // has finished before Call returns.
            MethodInfo mi = owner.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
            Ui(() => { mi.Invoke(owner, args); });
        }

        /// <summary>Runs a handler that opens a modal dialog, without waiting for it.</summary>
        private void Post(string method, params object[] args)
        {
            MethodInfo mi = typeof(MainForm).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
            // BeginInvoke returns at once. A modal dialog opened by the handler runs its own
            // message loop on the UI thread, so later Invoke calls from the test are still
            // processed while the dialog is open.
            _Form.BeginInvoke(new MethodInvoker(() => mi.Invoke(_Form, args)));
        }

        private void Click(string handler)
        {
            // Passes the form as sender and empty event args, the arguments the click handlers are
            // called with here.
            Call(handler, null, _Form, EventArgs.Empty);
        }

        private ListView ListView
        {
            get { return Get<ListView>("listView_dev"); }
        }

        private void WaitFor(Func<bool> condition, int seconds)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            // The condition is evaluated on the UI thread about every 100 ms. For example, 20
            // seconds allow roughly 200 checks before the timeout assertion fails.
            while (!Ui(condition))
            {
                Assert.True(DateTime.Now < end, "timed out");
                Thread.Sleep(100);
            }
        }

        private Form WaitForOpenForm(Func<Form, bool> match)
        {
            Form found = null;
            // found is set inside the condition, so the form that satisfied it is returned. The
            // search covers every open form of the application, whatever thread owns it.
            WaitFor(() => (found = Application.OpenForms.Cast<Form>().FirstOrDefault(match)) != null, 10);
            return found;
        }

        private MotionControllerBase Select(int index)
        {
            // As a click does: only the clicked card stays selected.
            Ui(() =>
            {
                // Clearing first leaves exactly one selected item, whichever card was selected
                // before.
                ListView.SelectedItems.Clear();
                ListView.Items[index].Selected = true;
                ListView.Items[index].Focused = true;
            });
            // The selection-changed handler is called directly, so the buttons and status bar
            // update before Select returns.
            Click("listView_dev_SelectedIndexChanged");
            MotionControllerBase motion = Ui(() => _Form.GetSelectedMotion());
            // Confirms that list index and manager index refer to the same card. The tests rely on
            // this when they pass card indexes.
            Assert.Same(MotionControllerContext.Manager.Items[index], motion);
            return motion;
        }

        private string ItemText(int index)
        {
            return Ui(() => ListView.Items[index].Text);
        }

        #endregion

        [Fact]
        public void StartupScanListsTheSimulatedCards()
        {
            // The simulated cards (test.runsettings): 0x3800, 0x3032 and 0x23032 with two drives each, 0x5400.
            Assert.Equal(4, Ui(() => ListView.Items.Count));
            string[] labels = { "DMC3800-0", "DMC-E3032-1", "DMC-R3032-2", "DMC5400-3" };
            int[] axes = { 8, 2, 2, 4 };
            for (int i = 0; i < labels.Length; i++)
            {
                Assert.Equal(labels[i], ItemText(i));
                // The tooltip must contain the axis-count text, then the card's axis count, then a
                // CRLF. For example, card 0 needs "轴数:8\r\n".
                Assert.Contains("轴数:" + axes[i] + "\r\n", Ui(() => ListView.Items[i].ToolTipText));
            }
            Assert.Equal("控制卡数:4", Ui(() => Get<ToolStripStatusLabel>("toolStripStatusLabel_num").Text));
        }

        [Fact]
        public void RefreshRescansTheCards()
        {
            // The rescan refills the list: empty it first, so a refresh that does nothing shows.
            Ui(() => ListView.Items.Clear());
            Click("button_refresh_Click");
            // The refresh button stays disabled while the scan runs, so its re-enabling marks the
            // end of the scan.
            WaitFor(() => Get<Button>("button_refresh").Enabled, 20);
            Assert.Equal(4, Ui(() => ListView.Items.Count));
            Assert.True(MotionControllerContext.Manager.Items[2].IsConnected);
        }

        [Fact]
        public void SelectingACardEnablesItsButtons()
        {
            Select(0);
            Assert.True(Ui(() => Get<Button>("button_param").Enabled && Get<Button>("button_motiontest").Enabled));
            // The bus configuration button is disabled for pulse card 0 and enabled for EtherCAT
            // card 1.
            Assert.False(Ui(() => Get<Button>("button_busconfig").Enabled));
            Select(1);
            Assert.True(Ui(() => Get<Button>("button_busconfig").Enabled));
        }

        [Fact]
        public void StatusBarPollsCanStateAndBusState()
        {
            MotionControllerBase motion = Select(0);
            // Sets CAN to connected with 2 nodes. The status bar picks this up by polling, hence
            // the wait.
            Assert.Equal(MotionControllerResult.Success, motion.CANSetState(2, CANStates.Connect, CANBaudRates.BaudRate_1000Kbps));
            try
            {
                ToolStripStatusLabel can = Get<ToolStripStatusLabel>("toolStripStatusLabel_canstate");
                WaitFor(() => can.Text == "CAN已连接", 5);
                Assert.Contains("CAN节点数:2", Ui(() => can.ToolTipText));
            }
            finally
            {
                // Disconnects CAN even when an assertion fails, so later tests find it off.
                motion.CANSetState(0, CANStates.Disconnect, CANBaudRates.BaudRate_1000Kbps);
            }

            Select(2);
            ToolStripStatusLabel bus = Get<ToolStripStatusLabel>("toolStripStatusLabel_bus_errorcode");
            // For RTEX card 2, the CAN label must be hidden and the bus label shown.
            WaitFor(() => !Get<ToolStripStatusLabel>("toolStripStatusLabel_canstate").Visible && bus.Visible, 5);
            Assert.EndsWith("总线正常.", Ui(() => bus.Text));
        }

        [Fact]
        public void OutputWindowShowsDriverCallsAndErrorLinksOpenTheLookup()
        {
            // Shows the output window, which logs each driver call as its name, its arguments and
            // " = " followed by the result.
            Ui(() => _Form.ShowOutputForm());
            MotionOutputForm output = Get<MotionOutputForm>("_OutputForm");
            RichTextBox box = Get<RichTextBox>("richTextBox1", output);
            MotionControllerBase motion = Select(0);

            // A driver call that fails: the firmware file is missing.
            motion.FirmwareUpdate(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".bin"));
            string text = Ui(() => box.Text);
            Assert.Contains("dmc_download_firmware(", text);
            // The result is written as " 1 " right after the last " = ". For example, if " = "
            // starts at index 100, link is 103 and link + 1 points at the digit.
            int link = text.LastIndexOf(" = ") + 3;
            Assert.Equal(" 1 ", text.Substring(link, 3));

            // A click on the code opens the lookup of the selected card's error code.
            System.Drawing.Point pt = Ui(() => box.GetPositionFromCharIndex(link + 1));
            // OnMouseClick is protected, so it is invoked by reflection. It is queued with
            // BeginInvoke because the click opens the lookup form. The point lies 2 pixels inside
            // the digit's character position.
            _Form.BeginInvoke(new MethodInvoker(() =>
                typeof(Control).GetMethod("OnMouseClick", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(box, new object[] { new MouseEventArgs(MouseButtons.Left, 1, pt.X + 2, pt.Y + 2, 0) })));
            Form lookup = WaitForOpenForm(f => f is MotionErrorCodeFindForm);
            Assert.Equal("执行失败", Ui(() => Get<TextBox>("textBox_description", lookup).Text));
            Ui(() => lookup.Close());
            Ui(() => output.Close());
            // Closing the output window must also clear the saved setting that shows it.
            Assert.False(MotionContext.Config.OutputFormShow);
        }

        [Fact]
        public void CardInfoShowsTheVersions()
        {
            Select(1);
            // Opens the card information dialog for EtherCAT card 1.
            Post("toolStripMenuItem_info_Click", _Form, EventArgs.Empty);
            Form info = WaitForOpenForm(f => f is MotionInfoForm);
            // The simulated 0x3032 card gives its type code and version 0x010000.
            Assert.Equal("固件类型:3032", Ui(() => Get<Label>("label1", info).Text));
            // The version 0x010000 is shown in decimal: 1 × 65536 = 65536.
            Assert.Equal("固件版本:65536", Ui(() => Get<Label>("label2", info).Text));
            Assert.Equal("卡号:1", Ui(() => Get<Label>("label5", info).Text));
            Ui(() => info.Close());
        }

        [Fact]
        public void FirmwareUpdateDownloadsTheFileOnAWorkerThread()
        {
            string file = Path.Combine(Path.GetTempPath(), "fw_" + Guid.NewGuid() + ".bin");
            // Writes a 4-byte file for the simulated driver to download.
            File.WriteAllBytes(file, new byte[] { 1, 2, 3, 4 });
            try
            {
                Select(0);
                Post("toolStripMenuItem_firmupdate_Click", _Form, EventArgs.Empty);
                Form form = WaitForOpenForm(f => f is MotionFirmwareUpdateForm);
                Ui(() =>
                {
                    Get<TextBox>("textBox_file", form).Text = file;
                    Get<Button>("button_update", form).PerformClick();
                });
                // The close button is enabled again only after the worker thread finishes. The
                // test then checks the final state text and that the progress bar reached 100.
                WaitFor(() => Get<Button>("button_close", form).Enabled, 10);
                Assert.Equal("固件升级成功,请重启控制卡!", Ui(() => Get<Label>("label_state", form).Text));
                Assert.Equal(100, Ui(() => Get<ProgressBar>("progressBar1", form).Value));
                Ui(() => form.Close());
            }
            finally
            {
                // Removes the temporary file whether the update passed or failed.
                File.Delete(file);
            }
        }

        [Fact]
        public void ErrorCodeLookupFindsACardCodeAndReportsAnUnknownBusCode()
        {
            Select(1);
            // Called synchronously through Click rather than Post. The lookup form is then read
            // from the main window's _ErrorCodeFindForm field.
            Click("toolStripMenuItem_errorcode_Click");
            MotionErrorCodeFindForm form = Get<MotionErrorCodeFindForm>("_ErrorCodeFindForm");
            Ui(() =>
            {
                Get<TextBox>("textBox_code", form).Text = "2";
                Get<Button>("button_find", form).PerformClick();
            });
            Assert.Equal("参数错误", Ui(() => Get<TextBox>("textBox_description", form).Text));
            Ui(() =>
            {
                // The same code 2 is searched again in the bus table, where no description exists,
                // so the not-found message is expected.
                Get<RadioButton>("radioButton_bus", form).Checked = true;
                Get<Button>("button_find", form).PerformClick();
            });
            Assert.Equal("未找到错误码2的描述!", Ui(() => Get<TextBox>("textBox_description", form).Text));
            Ui(() => form.Close());
        }

        [Fact]
        public void SettingsAreEditedAndSaved()
        {
            MotionConfig config = MotionContext.Config;
            int pathY = config.PathAxisY;
            Post("toolStripMenuItem_set_Click", _Form, EventArgs.Empty);
            Form form = WaitForOpenForm(f => f is SetForm);
            try
            {
                Ui(() =>
                {
                    // Sets row 3's name, the background colour in colour row 0 and path Y axis 5.
                    // The test then checks both the live config and a fresh Load of the saved
                    // file.
                    Get<DataGridView>("dataGridView_names", form).Rows[3].Cells[1].Value = "Z轴";
                    Get<DataGridView>("dataGridView_colors", form).Rows[0].Cells[1].Style.BackColor = System.Drawing.Color.Navy;
                    Get<NumericUpDown>("numericUpDown_pathy", form).Value = 5;
                    Get<Button>("button_ok", form).PerformClick();
                });
                Assert.Equal("Z轴", MotionContext.GetAxisName(3));
                MotionConfig saved = MotionConfig.Load();
                Assert.Equal(5, saved.PathAxisY);
                Assert.Equal(System.Drawing.Color.Navy.ToArgb(), saved.CurveBackColor.ToArgb());
                Assert.Equal("Z轴", saved.AxisNames.GetItemByIndex(3).Name);
            }
            finally
            {
                // Puts the settings back and saves them, because the settings file is shared with
                // the other tests. PathAxisY regains its earlier value. The axis names are cleared
                // and the background is set to black.
                config.PathAxisY = pathY;
                config.AxisNames.Clear();
                config.CurveBackColor = System.Drawing.Color.Black;
                config.Save();
            }
        }

        [Fact]
        public void LanguageChoiceIsSaved()
        {
            string culture = MotionContext.Config.CultureName;
            Post("toolStripMenuItem_language_Click", _Form, EventArgs.Empty);
            Form form = WaitForOpenForm(f => f is MotionLanguageForm);
            try
            {
                Ui(() =>
                {
                    // Choosing English and pressing OK must save "en-US" to the settings file and
                    // make IsLanguageCN false.
                    Get<RadioButton>("radioButton_en", form).Checked = true;
                    Get<Button>("button_ok", form).PerformClick();
                });
                Assert.Equal("en-US", MotionConfig.Load().CultureName);
                Assert.False(MotionContext.IsLanguageCN);
            }
            finally
            {
                // Restores and saves the earlier culture name, so the other tests keep their
                // expected texts.
                MotionContext.Config.CultureName = culture;
                MotionContext.Config.Save();
            }
        }

        [Fact]
        public void WarmResetRestartsTheSelectedCard()
        {
            MotionControllerBase motion = Select(2);
            // Sets a nonzero position so the warm reset can be seen clearing it.
            Assert.Equal(MotionControllerResult.Success, motion.SetPosition(0, 1234));
            Ui(() => _Form.WarmResetController());
            // Starting from -1, a read that leaves pos untouched cannot pass the check for 0.
            double pos = -1;
            motion.GetPosition(0, ref pos);
            Assert.Equal(0, pos);
            Assert.True(motion.IsConnected);
        }

        [Fact]
        public void ColdResetRestartsAllCards()
        {
            MotionControllerBase pulse = MotionControllerContext.Manager.Items[0];
            // Axis 1 of pulse card 0 gets position 55 while RTEX card 2 is selected. A position of
            // 0 afterwards shows that the cold reset reached a card other than the selected one.
            Assert.Equal(MotionControllerResult.Success, pulse.SetPosition(1, 55));
            Select(2);
            Ui(() => _Form.ColdResetController());
            double pos = -1;
            pulse.GetPosition(1, ref pos);
            Assert.Equal(0, pos);
            // The refresh button is enabled again once the cold reset's rescan has finished.
            Assert.True(Ui(() => Get<Button>("button_refresh").Enabled));
        }

        [Fact]
        public void OriginalResetRestoresFactorySettings()
        {
            MotionControllerBase pulse = Select(0);
            Assert.Equal(MotionControllerResult.Success, pulse.SetPosition(2, 77));
            // Restores factory settings on pulse card 0. Axis 2's position of 77 must read 0
            // afterwards, and the card must still be connected.
            Click("toolStripMenuItem_orginreset_Click");
            double pos = -1;
            pulse.GetPosition(2, ref pos);
            Assert.Equal(0, pos);
            Assert.True(pulse.IsConnected);
        }

        [Theory]
        [InlineData(1)]
        [InlineData(2)]
        public void SimulationModeIsEnteredAndLeftOnBusCards(int index)
        {
            // Only the two bus cards, 1 and 2, are tested. Each must start outside simulation
            // mode.
            MotionControllerBase motion = Select(index);
            Assert.False(motion.SystemFeature.SimulateMode);
            Click("toolStripMenuItem_simulate_Click");
            Assert.True(motion.SystemFeature.SimulateMode);
            // The list label gains the "(仿真)" suffix while the card is in simulation mode.
            Assert.EndsWith("(仿真)", ItemText(index));

            // Leaving simulation warm-resets the card and reads the mode back from it.
            Click("toolStripMenuItem_simulate_Click");
            Assert.False(motion.SystemFeature.SimulateMode);
            Assert.False(ItemText(index).EndsWith("(仿真)"));
        }

        [Fact]
        public void CanStateDialogSetsTheCardsCanState()
        {
            // The RTEX card has no CAN: an error message instead of the dialog.
            Select(2);
            // Queued because the error box is modal. It is found by its type name rather than by
            // its type.
            Post("toolStripStatusLabel_canstate_Click", _Form, EventArgs.Empty);
            Form box = WaitForOpenForm(f => f.GetType().Name == "MessageBoxForm");
            Assert.Equal("错误", Ui(() => box.Text));
            Ui(() => box.Close());

            MotionControllerBase motion = Select(0);
            Post("toolStripStatusLabel_canstate_Click", _Form, EventArgs.Empty);
            Form form = WaitForOpenForm(f => f is MotionSetCANStateForm);
            Ui(() =>
            {
                // Sets 3 nodes and state index 1. The card must then report 3 nodes and
                // CANStates.Connect.
                Get<NumericUpDown>("numericUpDown_num", form).Value = 3;
                Get<ComboBox>("comboBox_state", form).SelectedIndex = 1;
                Get<Button>("button_ok", form).PerformClick();
            });
            int num = 0;
            CANStates state = CANStates.Disconnect;
            Assert.Equal(MotionControllerResult.Success, motion.CANGetState(ref num, ref state));
            Assert.Equal(3, num);
            Assert.Equal(CANStates.Connect, state);
            // Turns CAN off again so the following tests start disconnected.
            motion.CANSetState(0, CANStates.Disconnect, CANBaudRates.BaudRate_1000Kbps);
        }

        [Fact]
        public void BusErrorDialogShowsAndClearsTheBusError()
        {
            // The simulated EtherCAT bus (card 1) reports error 0x1A from the next scan on.
            Environment.SetEnvironmentVariable("LTDMC_SIM_BUS_ERRORS", "1:0x1A");
            try
            {
                Click("button_refresh_Click");
                WaitFor(() => Get<Button>("button_refresh").Enabled, 20);
            }
            finally
            {
                Environment.SetEnvironmentVariable("LTDMC_SIM_BUS_ERRORS", null);
            }
            MotionControllerBase motion = Select(1);
            ToolStripStatusLabel bus = Get<ToolStripStatusLabel>("toolStripStatusLabel_bus_errorcode");
            // The code is shown as four hex digits, so 0x1A appears as 0x001A. The label also
            // becomes a link while the error stands.
            WaitFor(() => bus.Text == "EtherCAT_0总线错误,错误代码:0x001A" && bus.IsLink, 5);

            Post("toolStripStatusLabel_bus_errorcode_Click", _Form, EventArgs.Empty);
            Form form = WaitForOpenForm(f => f is MotionBusErrorCodeForm);
            Assert.StartsWith("错误码:0x001A", Ui(() => Get<TextBox>("textBox_error", form).Text));
            // Clearing must close the dialog with DialogResult.OK and reset the card's error code
            // to 0. The label then returns to its normal text and stops being a link.
            Ui(() => Get<Button>("button_clear", form).PerformClick());
            Assert.Equal(DialogResult.OK, Ui(() => form.DialogResult));
            int code = -1;
            Assert.Equal(MotionControllerResult.Success, motion.EtherCATGetErrorCode(0, ref code));
            Assert.Equal(0, code);
            WaitFor(() => bus.Text == "EtherCAT_0总线正常." && !bus.IsLink, 5);
        }

        [Fact]
        public void DriverSetupFailsWithoutHangingAndRescans()
        {
            Click("toolStripMenuItem_driver_Click");
            // The handler disables flowLayoutPanel1 before it returns, and both the panel and the
            // refresh button must be enabled again within 20 seconds.
            Assert.False(Ui(() => Get<FlowLayoutPanel>("flowLayoutPanel1").Enabled));
            WaitFor(() => Get<FlowLayoutPanel>("flowLayoutPanel1").Enabled && Get<Button>("button_refresh").Enabled, 20);
            // The setup closed the cards: only the rescan connects them again.
            Assert.True(MotionControllerContext.Manager.Items[0].IsConnected);
        }
    }
}
