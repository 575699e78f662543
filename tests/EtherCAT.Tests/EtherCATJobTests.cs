/*
 * These tests drive the EtherCAT configuration windows as a user would, but through reflection.
 * They read private control fields, invoke private event handlers and answer modal dialogs with
 * WinForms timers that fire inside the dialog's own message loop. Each dialog answer must be armed
 * before the call that opens the dialog, because that call returns only after the dialog closes.
 * State is shared across tests through the static EtherCATContext, the cached _Motion controller
 * and the ESI store. Helpers such as EnsureEsi and ServoAndIOBus rebuild that state at the start
 * of each test, and SimulatedBus and SystemReset subscriptions are undone in finally blocks.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using EcCore;
using EcEniEngine;
using Evmenex.DMCMotion.EtherCAT;
using Evmenex.DMCMotion.EtherCAT.Controls;
using Evmenex.DMCMotion.EtherCAT.EditTab.Master;
using Evmenex.DMCMotion.EtherCAT.EditTab.Slave;
using Evmenex.DMCMotion.EtherCAT.Env;
using Evmenex.DMCMotion.Motions;
using Xunit;

namespace EtherCAT.Tests
{
    /// <summary>
    /// The user jobs of the EtherCAT part on the simulated EtherCAT card (0x3032), driven through
    /// the configuration window as the main window opens it. EtherCATContext is static, so all
    /// tests share one class and run one after another.
    /// </summary>
    public class EtherCATJobTests
    {
        /// <summary>
        /// These vendor and product codes are the same ones used in the simulated bus descriptions
        /// passed to SimulatedBus and in the slaves built by ServoAndIOBus.
        /// </summary>
        const uint Vendor = 0x999;
        const uint ServoCode = 0x10001;
        const uint IOCode = 0x20001;

        /// <summary>
        /// Cached for every test in the class once EtherCATMotion has found it.
        /// </summary>
        static MotionControllerBase _Motion;

        /// <summary>
        /// Initializes the controller manager only while nothing is cached. The loop keeps the last
        /// controller in the list whose EtherCAT feature is enabled, and the assertion fails the
        /// test if none has it.
        /// </summary>
        static MotionControllerBase EtherCATMotion()
        {
            if (_Motion == null)
            {
                MotionControllerContext.Manager.Init();
                for (int i = 0; i < MotionControllerContext.Manager.Items.Count; i++)
                {
                    if (MotionControllerContext.Manager.Items[i].EtherCATFeature.Enabled)
                        _Motion = MotionControllerContext.Manager.Items[i];
                }
            }
            Assert.NotNull(_Motion);
            return _Motion;
        }

        static string EsiSource
        {
            // Assembly.CodeBase is a URI, so Uri.LocalPath turns it into a file path before the
            // folder is taken; the ESI file is expected beside the test assembly.
            get { return Path.Combine(Path.GetDirectoryName(new Uri(typeof(EtherCATJobTests).Assembly.CodeBase).LocalPath), "TestVendor_ESI.xml"); }
        }

        static T Field<T>(object owner, string name)
        {
            // Reads a private instance field by its designer name. GetField returns null for a
            // wrong name, so a typo surfaces as a NullReferenceException rather than a clear
            // message.
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        static object Call(object owner, string name, params object[] args)
        {
            // Takes the first public or non-public instance method whose name and parameter count
            // match. Argument types are not compared, and First throws if nothing matches.
            MethodInfo mi = owner.GetType().GetMethods(BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance)
                .First(m => m.Name == name && m.GetParameters().Length == args.Length);
            return mi.Invoke(owner, args);
        }

        static void Click(object owner, string handler)
        {
            // Invokes a designer-wired handler directly, passing the owner as sender, so no real
            // control or mouse input is needed.
            Call(owner, handler, owner, EventArgs.Empty);
        }

        static void WaitFor(Func<bool> done)
        {
            // Pumps the message loop for up to 10 seconds so timers and posted callbacks can run.
            // The final check fails the test if the condition still does not hold after the time
            // runs out.
            DateTime end = DateTime.Now.AddSeconds(10);
            while (!done() && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            Assert.True(done());
        }

        /// <summary>
        /// Runs the action on the next shown dialog of type T (from inside its modal loop).
        /// </summary>
        static void OnDialog<T>(Action<T> act) where T : Form
        {
            // The timer is created on the UI thread, so its Tick also runs while a modal
            // ShowDialog loop is pumping messages.
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (form == null) return;
                // The timer is stopped and disposed before the action runs. Otherwise a later tick
                // could run the action again while the action itself is still inside a nested
                // modal dialog.
                timer.Stop();
                timer.Dispose();
                act(form);
            };
            timer.Start();
        }

        /// <summary>
        /// Polls on the UI thread until the condition holds, then runs the action.
        /// </summary>
        static void When(Func<bool> cond, Action act)
        {
            // Like OnDialog, but it waits on any condition. The tests use it inside an open dialog
            // to let an asynchronous add finish before pressing the next button.
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                if (!cond()) return;
                timer.Stop();
                timer.Dispose();
                act();
            };
            timer.Start();
        }

        static void Press(Form form, string button)
        {
            ((Button)form.Controls.Find(button, true)[0]).PerformClick();
        }

        static EcEsiManager EnsureEsi()
        {
            EtherCATContext.InitAppInstance();
            EcEsiManager esi = EtherCATContext.AppInstance.EsiManager;
            // FindEsi gives the stored copy's path, or null when the file has not been imported.
            string stored = esi.FindEsi(EsiSource);
            // Re-imports when the file is absent or its stored text differs from the source beside
            // the assembly. A changed test ESI is therefore picked up, and an unchanged one is not
            // added twice.
            if (stored == null || File.ReadAllText(stored) != File.ReadAllText(EsiSource))
            {
                esi.AddEsiWithReferences(new[] { EsiSource }, "1033");
            }
            return esi;
        }

        static EtherCATConfigForm OpenConfigForm()
        {
            EnsureEsi();
            // The ESI must be in place before the form is built, so the form can resolve device
            // descriptions when it fills its tree.
            EtherCATConfigForm form = new EtherCATConfigForm(EtherCATMotion());
            form.Show();
            // Show is modeless, so DoEvents lets the load and layout handlers run before the test
            // touches any control.
            Application.DoEvents();
            return form;
        }

        /// <summary>
        /// A bus of one servo drive and one IO module on the context device.
        /// </summary>
        static EcDevice ServoAndIOBus()
        {
            EnsureEsi();
            EcDevice dev = EtherCATContext.Device;
            // Starts from an empty bus so the slave order is always the servo drive first, then
            // the IO module.
            dev.ClearAllSlaves();
            dev.AddSlave(dev.CreateSlave(Vendor, ServoCode, 1));
            dev.AddSlave(dev.CreateSlave(Vendor, IOCode, 1));
            // Addresses are assigned before listeners are notified. Later assertions expect them
            // to run 1001, 1002 in bus order.
            EtherCATContext.UpdateAddress();
            // Raises the change so open windows rebuild their trees from the new slave list.
            EtherCATContext.OnSlaveChanged();
            return dev;
        }

        static TreeNode SelectNode(EtherCATConfigForm form, object tag)
        {
            TreeView tv = Field<TreeView>(form, "treeView1");
            // Lets a pending tree rebuild after a slave change finish before the nodes are
            // searched.
            Application.DoEvents();
            TreeNode root = tv.Nodes[0];
            // Flattens two levels below the root: each master node followed by its slave nodes.
            // Tag is matched by reference, so the object passed must be the very device or slave
            // instance in the model.
            TreeNode node = root.Nodes.Cast<TreeNode>().SelectMany(d => new[] { d }.Concat(d.Nodes.Cast<TreeNode>())).First(n => n.Tag == tag);
            tv.SelectedNode = node;
            // Processes the selection handlers that switch the editor to the master or slave tab.
            // The assertion then confirms the selection was not changed back.
            Application.DoEvents();
            Assert.Same(node, tv.SelectedNode);
            return node;
        }

        [Fact]
        public void OpenConfiguration_ShowsTheMasterInTreeAndEditor()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                TreeView tv = Field<TreeView>(form, "treeView1");
                // The one EtherCAT card's master.
                Assert.Single(tv.Nodes[0].Nodes);

                SelectNode(form, EtherCATContext.Device);
                Assert.True(form.DeviceEditor.MasterTab.Visible);
                Assert.Same(EtherCATContext.Device, form.DeviceEditor.MasterTab.Device);
                TopFigureControl top = Field<TopFigureControl>(form.DeviceEditor.MasterTab, "topFigureControl1");
                // The master page's top figure names its root after the motion controller that
                // owns the EtherCAT card.
                Assert.Equal(EtherCATMotion().Name, top.NodeRoot.Text);
                form.Close();
            }
            // Closing the window must clear the context's reference to it.
            Assert.Null(EtherCATContext.ConfigForm);
        }

        [Fact]
        public void EsiManager_ImportsListsExportsAndDeletesAnEsiFile()
        {
            EcEsiManager esi = EnsureEsi();
            string stored = esi.FindEsi(EsiSource);
            // The stored copy is deleted first so that adding it through the window raises the
            // file count by exactly one.
            esi.DeleteEsi(stored);

            using (EsiManagerForm form = new EsiManagerForm())
            {
                form.Show();
                Application.DoEvents();
                EsiGroupListView list = Field<EsiGroupListView>(form, "esiGroupListView1");
                int files = list.EsiNum;

                // The open dialog shown by the add button is answered with the source path before
                // the click that opens it.
                AnswerSaveDialog(EsiSource);
                Click(form, "button_addfile_Click");
                WaitFor(() => list.EsiNum == files + 1);

                DataTableRowOf(list, "TestVendor_ESI.xml");
                EcEsiManager.EsiFile file = list.GetSelectedFile();
                Assert.Equal("TestVendor_ESI.xml", file.FileName);
                Assert.True(Field<Button>(form, "button_export").Enabled);

                string target = Path.Combine(Path.GetTempPath(), "esi_export_" + Guid.NewGuid().ToString("N") + ".xml");
                AnswerSaveDialog(target);
                Click(form, "button_export_Click");
                // The exported file must be byte-for-byte the same text as the imported source.
                Assert.Equal(File.ReadAllText(EsiSource), File.ReadAllText(target));
                File.Delete(target);

                // The delete confirmation is matched by its form type name and answered Yes.
                OnDialogWhere(f => f.GetType().Name == "MessageBoxForm", box => box.DialogResult = DialogResult.Yes);
                Click(form, "button_del_Click");
                WaitFor(() => list.EsiNum == files);
                Assert.Null(esi.FindEsi(EsiSource));
            }
            // Imports the ESI again so that later tests still find the servo drive and IO module
            // descriptions.
            EnsureEsi();
        }

        /// <summary>
        /// Types the file name into the next save (or open) dialog (Mono's managed file dialog) and presses its button.
        /// </summary>
        static void AnswerSaveDialog(string file)
        {
            BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Instance;
            // Mono's managed file dialog runs as an internal form whose private owner field points
            // back at the FileDialog. Only forms with that field set are treated as file dialogs.
            Func<Form, FileDialog> owner = f => f.GetType().GetField("owner", flags)?.GetValue(f) as FileDialog;
            OnDialogWhere(f => owner(f) != null, f =>
            {
                // Into the file's folder first: the one the dialog starts in may be gone (Mono keeps the last one used).
                typeof(FileDialog).GetMethod("SetFileAndDirectory", flags).Invoke(owner(f), new object[] { file });
                ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", flags).GetValue(owner(f))).Text = file;
                ((Button)typeof(FileDialog).GetField("openSaveButton", flags).GetValue(owner(f))).PerformClick();
            });
        }

        static void DataTableRowOf(GroupListView list, string name)
        {
            // The list is bound to a DataTable with a Name column. The index of the first row
            // whose name matches is passed to the list's Select, and the test fails when no row
            // has that name.
            System.Data.DataTable table = (System.Data.DataTable)list.DataSource;
            for (int i = 0; i < table.Rows.Count; i++)
            {
                if ((string)table.Rows[i]["Name"] == name)
                {
                    list.Select(i);
                    return;
                }
            }
            Assert.Fail("row " + name + " not listed");
        }

        [Fact]
        public void Slaves_AppendInsertRenameAndRemoveThroughTheTreeMenu()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcDevice dev = EtherCATContext.Device;
                // The slaves are cleared and the change is raised so the tree shows an empty
                // master before the append.
                dev.ClearAllSlaves();
                EtherCATContext.OnSlaveChanged();
                SelectNode(form, dev);

                // Append two IO modules at once on the master, then close the dialog.
                OnDialog<SlaveAddForm>(dlg =>
                {
                    SlaveGroupListView list = Field<SlaveGroupListView>(dlg, "slaveGroupListView1");
                    DataTableRowOf(list, "TS-IO4 Digital IO");
                    Field<NumericUpDown>(dlg, "numericUpDown_num").Value = 2;
                    Press(dlg, "button_ok");
                    // The add dialog stays open after OK. Cancel is pressed only once both slaves
                    // exist and Cancel is enabled again, that is, once the add has finished.
                    When(() => dev.Slaves.Count == 2 && Field<Button>(dlg, "button_cancel").Enabled, () => Press(dlg, "button_cancel"));
                });
                // Opens the add dialog modally; the handler armed just above answers it from
                // inside that modal loop.
                Call(form.TreeView, "Append");
                WaitFor(() => Field<TreeView>(form, "treeView1").Nodes[0].Nodes[0].Nodes.Count == 2);
                // Two modules added at once get consecutive addresses starting at 1001.
                Assert.Equal(new[] { 1001, 1002 }, dev.Slaves.Select(s => s.Address));

                // Insert a servo drive after the first module.
                EcSlave first = dev.Slaves[0];
                SelectNode(form, first);
                OnDialog<SlaveAddForm>(dlg =>
                {
                    DataTableRowOf(Field<SlaveGroupListView>(dlg, "slaveGroupListView1"), "TS-Servo Drive");
                    Press(dlg, "button_ok");
                    When(() => dev.Slaves.Count == 3 && Field<Button>(dlg, "button_cancel").Enabled, () => Press(dlg, "button_cancel"));
                });
                // Insert places the new slave directly after the selected one, which gives the
                // order module, drive, module.
                Call(form.TreeView, "Insert");
                WaitFor(() => dev.Slaves.Count == 3);
                Assert.Equal(new[] { IOCode, ServoCode, IOCode }, dev.Slaves.Select(s => s.ProductCode));

                // Rename the servo drive.
                EcSlave servo = dev.Slaves[1];
                TreeNode node = SelectNode(form, servo);
                OnDialog<RenameForm>(dlg =>
                {
                    Field<TextBox>(dlg, "textBox_name").Text = "X-Axis";
                    Press(dlg, "button_ok");
                });
                // The rename dialog is modal, so the name is already written to both the slave and
                // its tree node when this returns.
                Click(form.TreeView, "toolStripMenuItem_rename_Click");
                Assert.Equal("X-Axis", servo.Name);
                Assert.Equal("X-Axis", node.Text);

                // Remove it again; the module behind it moves up.
                OnDialog<SlaveDeleteForm>(dlg => Press(dlg, "button_ok"));
                Click(form.TreeView, "toolStripMenuItem_slaveremove_Click");
                Assert.Equal(new[] { IOCode, IOCode }, dev.Slaves.Select(s => s.ProductCode));
                // After removal the remaining modules are renumbered, so their addresses are again
                // 1001 and 1002 with no gap.
                Assert.Equal(new[] { 1001, 1002 }, dev.Slaves.Select(s => s.Address));
                Assert.Equal(2, Field<TreeView>(form, "treeView1").Nodes[0].Nodes[0].Nodes.Count);
            }
        }

        [Fact]
        public void SlaveAdd_ASecondOkChainsOntoTheSlaveJustAdded()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcDevice dev = EtherCATContext.Device;
                dev.ClearAllSlaves();
                EtherCATContext.OnSlaveChanged();
                SelectNode(form, dev);
                OnDialog<SlaveAddForm>(dlg =>
                {
                    SlaveGroupListView list = Field<SlaveGroupListView>(dlg, "slaveGroupListView1");
                    DataTableRowOf(list, "TS-IO4 Digital IO");
                    Press(dlg, "button_ok");
                    // The second OK is pressed only once the first slave exists and OK is enabled
                    // again. Pressing it earlier would land while the first add is still running.
                    When(() => dev.Slaves.Count == 1 && Field<Button>(dlg, "button_ok").Enabled, () =>
                    {
                        Press(dlg, "button_ok");
                        // Nested inside the first wait, so it is armed only after the second OK
                        // has been pressed.
                        When(() => dev.Slaves.Count == 2 && Field<Button>(dlg, "button_cancel").Enabled, () => Press(dlg, "button_cancel"));
                    });
                });
                Call(form.TreeView, "Append");
                // The slave added by the second OK is attached to an output port of the one added
                // just before it, not appended to the master.
                Assert.Contains(dev.Slaves[0].Ports, p => p.IsOutput && p.ConnectedSlave == dev.Slaves[1]);
            }
        }

        static int RowOf(System.Data.DataTable table, Func<System.Data.DataRow, bool> match)
        {
            for (int i = 0; i < table.Rows.Count; i++)
            {
                if (match(table.Rows[i])) return i;
            }
            Assert.Fail("row not listed");
            // Never reached, because Assert.Fail throws. The return is there only so the method
            // compiles.
            return -1;
        }

        /// <summary>
        /// Clicks the check column of a PDO row as the user does.
        /// </summary>
        static void ClickPdo(PDOListView view, uint index)
        {
            // PDO rows carry their Pdo object in the Object column. The other rows hold something
            // else and are skipped by the type check.
            DataGridView grid = Field<DataGridView>(view, "dataGridView1");
            int row = RowOf((System.Data.DataTable)grid.DataSource, r => r["Object"] is EcSlaveCfgPdo.Pdo && ((EcSlaveCfgPdo.Pdo)r["Object"]).Index == index);
            grid.ClearSelection();
            grid.Rows[row].Selected = true;
            // The private cell-click handler is called directly with column 0, the found row and a
            // single left click at 5,5. That toggles the PDO's assignment the way a mouse click on
            // the check column does.
            Call(view, "dataGridView1_CellMouseClick", grid, new DataGridViewCellMouseEventArgs(0, row, 5, 5, new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)));
        }

        /// <summary>
        /// Selects a PDO row without toggling its check, then pumps messages so the
        /// selection-changed handlers update the tab's buttons and the other list.
        /// </summary>
        static void SelectPdo(PDOListView view, uint index)
        {
            DataGridView grid = Field<DataGridView>(view, "dataGridView1");
            int row = RowOf((System.Data.DataTable)grid.DataSource, r => r["Object"] is EcSlaveCfgPdo.Pdo && ((EcSlaveCfgPdo.Pdo)r["Object"]).Index == index);
            grid.ClearSelection();
            grid.Rows[row].Selected = true;
            Application.DoEvents();
        }

        /// <summary>
        /// Puts these slaves on the simulated bus (null: its default ones) and opens the cards again.
        /// </summary>
        static void SimulatedBus(string slaves)
        {
            // The bus is described as comma-separated name@vendor:product entries. The manager is
            // closed and opened again so the cards come up with the new bus.
            Environment.SetEnvironmentVariable("LTDMC_SIM_SLAVES", slaves);
            MotionControllerContext.Manager.Close();
            MotionControllerContext.Manager.Init();
        }

        [Fact]
        public void ScanTheSimulatedBus_BuildsTheTreeAndDownloads()
        {
            // Caches the controller and initializes the manager before the simulated bus is
            // changed.
            EtherCATMotion();
            // What the card finds on its bus: a servo drive and an IO module.
            SimulatedBus("drive@0x999:0x10001,io@0x999:0x20001");

            int resets = 0;
            EventHandler onReset = (s, e) => resets++;
            // SystemReset is static, so the handler is removed in finally. Otherwise it would keep
            // counting in later tests.
            EtherCATContext.SystemReset += onReset;
            try
            {
                using (EtherCATConfigForm form = OpenConfigForm())
                {
                    EtherCATContext.Device.ClearAllSlaves();
                    SelectNode(form, EtherCATContext.Device);
                    // Answering the scan dialog with OK also downloads the scanned configuration,
                    // which the single reset counted below confirms.
                    OnDialog<ScanDeviceDownloadForm>(dlg => Press(dlg, "button_ok"));
                    Click(form.TreeView, "toolStripMenuItem_scan_Click");

                    EcDevice dev = EtherCATContext.Device;
                    // The tree was cleared beforehand, so these slaves can only have come from the
                    // scan, in bus order.
                    Assert.Equal(new[] { ServoCode, IOCode }, dev.Slaves.Select(s => s.ProductCode));
                    Assert.Equal(new[] { 1001, 1002 }, dev.Slaves.Select(s => s.Address));
                    WaitFor(() => Field<TreeView>(form, "treeView1").Nodes[0].Nodes[0].Nodes.Count == 2);
                    Assert.Equal(1, resets);
                    form.Close();
                }
            }
            finally
            {
                EtherCATContext.SystemReset -= onReset;
                // Null restores the simulated card's default bus for the tests that follow.
                SimulatedBus(null);
            }
        }

        [Fact]
        public void SlavePdo_AssignmentAndMappingAreEdited()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                // ServoAndIOBus rebuilds the bus on the context device that the open window
                // already shows. Its first slave is the servo drive.
                EcSlave servo = ServoAndIOBus().Slaves[0];
                SelectNode(form, servo);
                Assert.True(form.DeviceEditor.SlaveTab.Visible);
                SlavePDOTabControl pdoTab = Field<SlavePDOTabControl>(form.DeviceEditor.SlaveTab, "slavePDOTabControl1");
                // The PDO page is brought to the front through the tab control, and DoEvents lets
                // it lay out before its lists are used.
                Field<TabControl>(form.DeviceEditor.SlaveTab, "tabControl1").SelectedTab = (TabPage)pdoTab.Parent;
                Application.DoEvents();
                PDOListView outputs = Field<PDOListView>(pdoTab, "pdoListView_outputs");

                // RxPDO 2 is excluded while RxPDO 1 is assigned: take RxPDO 1 out, then put RxPDO 2 in.
                ClickPdo(outputs, 0x1601);
                // Clicking an excluded PDO leaves it unassigned: its Sm stays null.
                Assert.Null(servo.PdosData.Pdos.First(p => p.Index == 0x1601).Sm);
                ClickPdo(outputs, 0x1600);
                ClickPdo(outputs, 0x1601);
                // Only the PDOs that have a sync manager are assigned, and 0x1601 is now the only
                // such output PDO.
                Assert.Equal(new uint[] { 0x1601 }, servo.PdosData.OutputPdos.Where(p => p.Sm.HasValue).Select(p => p.Index));

                // Map the profile velocity into RxPDO 2.
                SelectPdo(outputs, 0x1601);
                // Selecting an output PDO clears the input list and enables editing.
                Assert.Null(Field<PDOListView>(pdoTab, "pdoListView_inputs").GetCurrentPdo());
                Assert.True(Field<Button>(pdoTab, "button_edit").Enabled);
                OnDialog<SlavePDOEditForm>(dlg =>
                {
                    // Armed inside the edit-dialog handler because button_add on that dialog opens
                    // the entry dialog modally.
                    OnDialog<SlavePDOEntryEditForm>(entryDlg =>
                    {
                        Field<ODGroupListView>(entryDlg, "odGroupListView1").Select(0x6081, 0);
                        Press(entryDlg, "button_ok");
                    });
                    Press(dlg, "button_add");
                    Press(dlg, "button_ok");
                });
                Click(pdoTab, "button_edit_Click");

                EcSlaveCfgPdo.Pdo rx2 = servo.PdosData.Pdos.First(p => p.Index == 0x1601);
                // The new entry is appended after the two entries the PDO already maps, and its
                // bit length comes from the chosen object, here 32.
                Assert.Equal(new uint[] { 0x6040, 0x60FF, 0x6081 }, rx2.PdoEntries.Select(e => e.Index));
                Assert.Equal(32u, rx2.PdoEntries[2].BitLen);

                // A mapping added while an output PDO is selected is an output one.
                SelectPdo(outputs, 0x1601);
                OnDialog<SlavePDOEditForm>(dlg =>
                {
                    Field<TextBox>(dlg, "textBox_name").Text = "RxPDO 3";
                    Press(dlg, "button_ok");
                });
                // With an output PDO selected, the new PDO is created on the output side.
                Click(pdoTab, "button_add_Click");
                Assert.True(servo.PdosData.Pdos.Single(p => p.Name == "RxPDO 3").IsOutput);
                form.Close();
            }
        }

        [Fact]
        public void SlaveInitCommands_AreAddedAndMoved()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcSlave servo = ServoAndIOBus().Slaves[0];
                SelectNode(form, servo);
                SlaveInitCommandsTabControl initTab = Field<SlaveInitCommandsTabControl>(form.DeviceEditor.SlaveTab, "slaveInitCommandsTabControl1");
                DataGridView grid = Field<DataGridView>(initTab, "dataGridView1");
                // The drive already has at least one init command before any is added; the first
                // row shows the data 8.
                Assert.Equal("8", ((System.Data.DataTable)grid.DataSource).Rows[0]["Data"]);

                OnDialog<SlaveInitCommandEditForm>(dlg =>
                {
                    Field<ODGroupListView>(dlg, "odGroupListView1").Select(0x6081, 0);
                    Field<TextBox>(dlg, "textBox_value").Text = "1000";
                    Press(dlg, "button_ok");
                });
                Click(initTab, "button_new_Click");

                EcSlaveCfgCoe.InitCmd added = servo.CoeData.InitCmds.Last();
                Assert.Equal(0x6081u, added.Index);
                // The value typed as text is stored as the same bytes BitConverter.GetBytes gives
                // for 1000u, with the single transition PS.
                Assert.Equal(BitConverter.GetBytes(1000u), added.Data);
                Assert.Equal(EcSlaveCfgInitCmd.ETransition.PS, Assert.Single(added.Transition));
                Assert.Equal("1000", ((System.Data.DataTable)grid.DataSource).Rows[1]["Data"]);

                grid.ClearSelection();
                grid.Rows[1].Selected = true;
                // Row 1 is the command just added, so moving it up makes it the first of the
                // drive's init commands.
                Click(initTab, "button_move_up_Click");
                Assert.Same(added, servo.CoeData.InitCmds.First());
                form.Close();
            }
        }

        [Fact]
        public void SlaveDcAndAdvancedOptions_AreWritten()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcSlave servo = ServoAndIOBus().Slaves[0];
                SelectNode(form, servo);
                Control dcTab = Field<Control>(form.DeviceEditor.SlaveTab, "slaveDCTabControl1");
                // The drive starts in the mode its ESI names DC.
                Assert.Equal("DC", servo.DcData.Settings.OpMode.Name);

                // Overwrite the mode: it starts from the DC values, then gets its own Sync0 shift.
                Field<CheckBox>(dcTab, "checkBox_OverwriteMode").Checked = true;
                EcSlaveCfgDc.OpModeEntry user = servo.DcData.Settings.OpMode;
                // Ticking the overwrite box replaces the mode with a user-defined entry that
                // starts from the DC values.
                Assert.True(user.IsUserDefined);
                Assert.Equal(EcSlaveCfgDc.ECylceTime.multiple_of_cycle, user.SyncUnit0.Mode);
                Field<NumericUpDown>(dcTab, "numericUpDown_Overwrite_Sync0_Shift").Value = 250;
                // The NumericUpDown value is written straight into the Sync0 shift of that user
                // entry, without any button.
                Assert.Equal(250d, user.SyncUnit0.ShiftTime);
                // Sync1 on its own cycle is shown again in a window opened anew.
                Field<CheckBox>(dcTab, "checkBox_Overwrite_Sync1").Checked = true;
                Field<RadioButton>(dcTab, "radioButton_Overwrite_Sync1_User").Checked = true;
                Assert.Equal(EcSlaveCfgDc.ECylceTime.own_cycle_time, user.SyncUnit1.Mode);
                // The second window is opened while the first is still open and reads the same
                // slave object, so it shows the Sync1 choice made in the first.
                using (EtherCATConfigForm again = OpenConfigForm())
                {
                    SelectNode(again, servo);
                    Assert.True(Field<RadioButton>(Field<Control>(again.DeviceEditor.SlaveTab, "slaveDCTabControl1"), "radioButton_Overwrite_Sync1_User").Checked);
                    again.Close();
                }

                Control advTab = Field<Control>(form.DeviceEditor.SlaveTab, "slaveAdvancedOptionsTabControl1");
                Field<CheckBox>(advTab, "checkBox_CheckSerialNo").Checked = true;
                Field<NumericUpDown>(advTab, "numericUpDown_SDOAccess").Value = 3000;
                Assert.True(servo.SettingsData.Settings.CheckSerialNo);
                // The checkbox and numeric values are written to the slave's settings as soon as
                // they change.
                Assert.Equal(3000u, servo.SettingsData.Settings.MailboxAccessTimout);
                // A mailbox size override unticked after a size was set is gone, not 0 bytes.
                UntickMailBoxSizesAfterSetting(advTab);
                Assert.Null(servo.SettingsData.Settings.MailBoxOutputSize);
                Assert.Null(servo.SettingsData.Settings.MailBoxInputSize);
                form.Close();
            }
        }

        private static void UntickMailBoxSizesAfterSetting(Control advTab)
        {
            // For each mailbox direction, the override is ticked, given a size and then unticked
            // again; the caller expects the size to end up null.
            foreach (string box in new[] { "Output", "Input" })
            {
                Field<CheckBox>(advTab, "checkBox_Use" + box + "MailBoxSize").Checked = true;
                Field<NumericUpDown>(advTab, "numericUpDown_" + box + "MailBoxSize").Value = 128;
                Field<CheckBox>(advTab, "checkBox_Use" + box + "MailBoxSize").Checked = false;
            }
        }

        [Fact]
        public void Master_AdvancedTabsAreShownFromTheWindowMenu()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                SelectNode(form, EtherCATContext.Device);
                MasterTabControl master = form.DeviceEditor.MasterTab;
                TabControl tabs = Field<TabControl>(master, "tabControl1");
                int shown = tabs.TabPages.Count;
                Assert.False(master.IsAdvOptVisible);
                // The menu item is found by its displayed caption across every submenu of the main
                // menu.
                form.MainMenuStrip.Items.OfType<ToolStripMenuItem>().SelectMany(m => m.DropDownItems.OfType<ToolStripMenuItem>()).First(i => i.Text == "显示高级选项").PerformClick();
                Assert.True(master.IsAdvOptVisible);
                // Showing the advanced options adds four tab pages to the master page.
                Assert.Equal(shown + 4, tabs.TabPages.Count);
                form.Close();
            }
        }

        [Fact]
        public void Master_CycleTimeDcAndAdvancedOptionsForAllSlaves()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcDevice dev = ServoAndIOBus();
                SelectNode(form, dev);
                MasterTabControl master = form.DeviceEditor.MasterTab;
                master.SetAdvOptVisible(true);

                // The chosen cycle time goes both to the stored configuration and to the device's
                // own settings.
                Field<ComboBox>(master, "comboBox_cycle").SelectedItem = 2000;
                Assert.Equal(2000, EtherCATContext.Config.Device.CycleTime);
                Assert.Equal(2000u, dev.SettingsData.Settings.CycleTimeUs);

                Control dcTab = Field<Control>(master, "masterDCTabControl1");
                Field<RadioButton>(dcTab, "radioButton_BusShift").Checked = true;
                Field<CheckBox>(dcTab, "checkBox_SystemTime64BitActive").Checked = true;
                // Choosing bus shift sets the DC mode to Reference.
                Assert.Equal(EcDeviceCfgSettings.SettingsDcMode.Reference, dev.SettingsData.Settings.DcMode);
                Assert.True(dev.SettingsData.Settings.SystemTime64Bit);

                Control advTab = Field<Control>(master, "masterAdvancedOptionsTabControl1");
                Field<CheckBox>(advTab, "checkBox_StartupChecking").Checked = true;
                Field<CheckBox>(advTab, "checkBox_CheckSerialNo").Checked = true;
                // The revision comparison picked after the check is ticked is the one applied.
                Field<CheckBox>(advTab, "checkBox_CheckRevNo").Checked = true;
                // The comparison is picked only after the check is ticked. Index 2 must then be
                // the one applied, and the asserts below expect Older on every slave.
                Field<ComboBox>(advTab, "comboBox_VersionCheckTypes").SelectedIndex = 2;
                // A mailbox size override unticked after a size was set is gone, not 0 bytes.
                UntickMailBoxSizesAfterSetting(advTab);
                // On the master page these settings belong to the root slave.
                Assert.Null(dev.RootSlave.SettingsData.Settings.MailBoxOutputSize);
                Assert.Null(dev.RootSlave.SettingsData.Settings.MailBoxInputSize);
                // Apply-all copies the master's slave options to every slave on the bus.
                Click(advTab, "button_applyall_Click");
                Assert.All(dev.Slaves, s => Assert.True(s.SettingsData.Settings.CheckSerialNo));
                Assert.All(dev.Slaves, s => Assert.Equal(EcSlaveCfgSettings.CheckType.Older, s.SettingsData.Settings.CheckRevisionNo));
                form.Close();
            }
        }

        [Fact]
        public void MapAxes_EtherCATAxisOnASlaveAndVirtualAxesInABatch()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcDevice dev = ServoAndIOBus();
                SelectNode(form, dev);
                EtherCATDeviceAxisMapCollection axes = EtherCATContext.Config.DeviceMap.AxisMap;
                while (axes.Count > 0) axes.Remove(axes[0]);
                Control configTab = Field<Control>(form.DeviceEditor.MasterTab, "masterConfigTabControl1");

                OnDialog<DeviceMapAxisEditForm>(dlg =>
                {
                    ComboBox mapType = Field<ComboBox>(dlg, "comboBox_maptype");
                    // Map type index 1 is the EtherCAT mapping, which needs a slave, picked in the
                    // nested select dialog.
                    mapType.SelectedIndex = 1;
                    OnDialog<DeviceMapSelectSlaveForm>(sel =>
                    {
                        Field<ListBox>(sel, "listBox_slaves").SelectedIndex = 0;
                        Press(sel, "button_ok");
                    });
                    Press(dlg, "button_select");
                    Press(dlg, "button_ok");
                });
                Click(configTab, "button_add_Click");

                OnDialog<DeviceMapAxisEditForm>(dlg =>
                {
                    // A count of 2 under the default map type adds two axes at once; the last of
                    // them is checked as virtual below.
                    Field<NumericUpDown>(dlg, "numericUpDown_num").Value = 2;
                    Press(dlg, "button_ok");
                });
                Click(configTab, "button_add_Click");

                Assert.Equal(3, axes.Count);
                EtherCATDeviceAxisMap first = (EtherCATDeviceAxisMap)axes[0];
                Assert.Equal(DeviceMapTypes.EtherCAT, first.MapType);
                Assert.Equal(DeviceAxisTypes.Driver, first.AxisType);
                Assert.Same(dev.Slaves[0], first.Slave);
                // An axis mapped to a slave takes that slave's address, here the drive's 1001.
                Assert.Equal(1001, first.Address);
                Assert.Equal(DeviceMapTypes.Virtual, axes[2].MapType);
                Assert.Equal(3, Field<ListView>(configTab, "listView_axis").Items.Count);
                form.Close();
            }
        }

        [Fact]
        public void Project_SavedAndOpenedAgain_RebuildsTheTree_AndEniExported()
        {
            string dir = Path.Combine(Path.GetTempPath(), "ectest_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                using (EtherCATConfigForm form = OpenConfigForm())
                {
                    EcDevice dev = ServoAndIOBus();
                    dev.Slaves[0].Name = "X-Axis";

                    string project = Path.Combine(dir, "bus.ecc");
                    Assert.True(form.TreeView.SaveProject(project));
                    form.TreeView.CloseProject();
                    // Closing the project empties the application's configuration of devices, so
                    // the reopened tree can only come from the file.
                    Assert.Empty(EtherCATContext.AppInstance.Configuration.Devices);
                    Assert.True(form.TreeView.OpenProject(project));

                    EcDevice opened = EtherCATContext.Device;
                    // Opening creates a new device object, so the names in the tree come from the
                    // saved file.
                    Assert.NotSame(dev, opened);
                    Assert.Equal(new[] { "X-Axis", "TS-IO4 Digital IO" }, Field<TreeView>(form, "treeView1").Nodes[0].Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));

                    string eni = Path.Combine(dir, "eni.xml");
                    SelectNode(form, opened);
                    // The save dialog for the ENI export is answered before the click that opens
                    // it.
                    AnswerSaveDialog(eni);
                    Click(form.TreeView, "toolStripMenuItem_eni_exp_Click");
                    Assert.True(File.Exists(eni));
                    form.Close();
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void DownloadConfig_ToTheCardAndReadItBack()
        {
            MotionControllerBase motion = EtherCATMotion();
            int resets = 0;
            EventHandler onReset = (s, e) => resets++;
            EtherCATContext.SystemReset += onReset;
            try
            {
                using (EtherCATConfigForm form = OpenConfigForm())
                {
                    EcDevice dev = ServoAndIOBus();
                    EtherCATContext.Config.Device.CycleTime = 4000;
                    EtherCATDeviceAxisMapCollection axes = EtherCATContext.Config.DeviceMap.AxisMap;
                    while (axes.Count > 0) axes.Remove(axes[0]);
                    EtherCATDeviceAxisMap axis = (EtherCATDeviceAxisMap)axes.NewItem();
                    axis.MapType = DeviceMapTypes.EtherCAT;
                    axis.Slave = dev.Slaves[0];
                    axes.Add(axis);

                    // The download applies the configuration with one system reset, and the card
                    // then reports the 4000 cycle time that was set.
                    Assert.True(form.DownloadConfig());
                    Assert.Equal(1, resets);
                    int cycle = 0;
                    Assert.Equal(MotionControllerResult.Success, motion.EtherCATGetCycleTime(ref cycle));
                    Assert.Equal(4000, cycle);

                    // Change everything locally, then read the card's configuration back.
                    dev.ClearAllSlaves();
                    EtherCATContext.Config.Device.CycleTime = 1000;
                    axes.Remove(axes[0]);
                    Assert.True(form.UploadConfig());

                    Assert.Equal(new[] { ServoCode, IOCode }, dev.Slaves.Select(s => s.ProductCode));
                    Assert.Equal(4000, EtherCATContext.Config.Device.CycleTime);
                    Assert.Equal(1, axes.Count);
                    // The upload refills the same device object, and the restored axis points to
                    // its refilled first slave.
                    Assert.Same(dev.Slaves[0], axes[0].Slave);
                    form.Close();
                }
            }
            finally
            {
                EtherCATContext.SystemReset -= onReset;
            }
        }

        /// <summary>
        /// Answers the next message box with OK and hands its text to the caller.
        /// </summary>
        static void OnMessageBox(Action<string> seen)
        {
            OnDialogWhere(f => f.GetType().Name == "MessageBoxForm", box =>
            {
                // The private text field is read when the message box type has it; otherwise the
                // form's caption is used.
                FieldInfo text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                seen(text == null ? box.Text : (string)text.GetValue(box));
                // Setting DialogResult on a form shown with ShowDialog closes it, so the modal
                // call that showed it returns.
                box.DialogResult = DialogResult.OK;
            });
        }

        static void OnDialogWhere(Func<Form, bool> match, Action<Form> act)
        {
            // Like OnDialog, but any visible open form can match through the predicate instead of
            // a type.
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && match(f));
                if (form == null) return;
                timer.Stop();
                timer.Dispose();
                act(form);
            };
            timer.Start();
        }

        [Fact]
        public void EsiImport_OfADuplicateDevice_IsReportedAndRolledBack()
        {
            EcEsiManager esi = EnsureEsi();
            string dir = Path.Combine(Path.GetTempPath(), "ectest_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string copy = Path.Combine(dir, "TestVendor_Copy.xml");
            // A second file with the same contents describes the same devices as the ESI that is
            // already stored.
            File.Copy(EsiSource, copy);
            try
            {
                using (EsiManagerForm form = new EsiManagerForm())
                {
                    form.Show();
                    Application.DoEvents();
                    string message = null;
                    OnMessageBox(m => message = m);
                    // The array is cast to object so it reaches the method as its single argument
                    // instead of being spread into the params array.
                    Call(form, "AddEsiFiles", (object)new[] { copy });

                    Assert.Contains("duplicate device", message);
                    Assert.Contains("TestVendor_ESI.xml", message);
                    // After the duplicate is reported, the copy is not kept in the store.
                    Assert.Null(esi.FindEsi(copy));
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void Scan_WithAnUnknownSlave_IsReportedAndNotDownloaded()
        {
            MotionControllerBase motion = EtherCATMotion();
            // The second drive has a product code that no imported ESI describes.
            SimulatedBus("drive@0x999:0x10001,drive@0x999:0x777777");
            int resets = 0;
            EventHandler onReset = (s, e) => resets++;
            EtherCATContext.SystemReset += onReset;
            try
            {
                using (EtherCATConfigForm form = OpenConfigForm())
                {
                    SelectNode(form, EtherCATContext.Device);
                    string message = null;
                    OnMessageBox(m => message = m);
                    Click(form.TreeView, "toolStripMenuItem_scan_Click");

                    Assert.Equal("存在未知设备!", message);
                    Assert.Equal(2, EtherCATContext.Device.Slaves.Count);
                    // The unknown slave is still listed, but has no ESI file.
                    Assert.Null(EtherCATContext.Device.Slaves[1].EsiFileName);
                    // No reset means nothing was downloaded after the warning.
                    Assert.Equal(0, resets);
                    form.Close();
                }
            }
            finally
            {
                EtherCATContext.SystemReset -= onReset;
                SimulatedBus(null);
            }
        }

        [Fact]
        public void MapAxes_TheSameDriveTwice_IsRefused()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcDevice dev = ServoAndIOBus();
                SelectNode(form, dev);
                EtherCATDeviceAxisMapCollection axes = EtherCATContext.Config.DeviceMap.AxisMap;
                while (axes.Count > 0) axes.Remove(axes[0]);
                EtherCATDeviceAxisMap mapped = (EtherCATDeviceAxisMap)axes.NewItem();
                mapped.MapType = DeviceMapTypes.EtherCAT;
                mapped.Slave = dev.Slaves[0];
                // The drive is mapped directly in the collection, so the dialog below tries to map
                // it a second time.
                axes.Add(mapped);
                Control configTab = Field<Control>(form.DeviceEditor.MasterTab, "masterConfigTabControl1");

                string message = null;
                OnDialog<DeviceMapAxisEditForm>(dlg =>
                {
                    Field<ComboBox>(dlg, "comboBox_maptype").SelectedIndex = 1;
                    OnDialog<DeviceMapSelectSlaveForm>(sel =>
                    {
                        Field<ListBox>(sel, "listBox_slaves").SelectedIndex = 0;
                        Press(sel, "button_ok");
                    });
                    Press(dlg, "button_select");
                    // Armed before OK, because OK shows the refusal as a modal message box.
                    OnMessageBox(m => message = m);
                    Press(dlg, "button_ok");
                    // The refused edit dialog stays open, so it is closed with Cancel.
                    Press(dlg, "button_cancel");
                });
                Click(configTab, "button_add_Click");

                Assert.Equal("从站已添加!请选择其他从站.", message);
                Assert.Equal(1, axes.Count);
                form.Close();
            }
        }

        [Fact]
        public void RightPress_OnASlaveWhileTheMasterIsSelected_OpensTheSlavesMenu()
        {
            using (EtherCATConfigForm form = OpenConfigForm())
            {
                EcDevice dev = ServoAndIOBus();
                SelectNode(form, dev);
                TreeView tv = Field<TreeView>(form, "treeView1");
                TreeNode io = tv.Nodes[0].Nodes[0].Nodes[1];
                // The protected OnMouseDown is called with a right press just inside the IO node's
                // bounds. The selection moves to that node even though the master was selected.
                Call(tv, "OnMouseDown", new MouseEventArgs(MouseButtons.Right, 1, io.Bounds.X + 2, io.Bounds.Y + 2, 0));
                Assert.Same(io, tv.SelectedNode);

                // The menu's Opening handler is run directly. It shows the items for a slave and
                // hides the scan item, which belongs to the master.
                Call(form.TreeView, "contextMenuStrip1_Opening", tv.ContextMenuStrip, new System.ComponentModel.CancelEventArgs());
                Assert.True(Field<ToolStripMenuItem>(form.TreeView, "toolStripMenuItem_slaveremove").Available);
                Assert.False(Field<ToolStripMenuItem>(form.TreeView, "toolStripMenuItem_scan").Available);
                form.Close();
            }
        }
    }
}
