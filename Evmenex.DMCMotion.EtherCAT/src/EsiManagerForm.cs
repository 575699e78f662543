/*
 * Lists the ESI files held by the shared EtherCAT application's ESI manager and lets the user add
 * a file or a whole folder of XML files, delete the selected file, or export it. Adding and
 * deleting run on a thread-pool worker while panel2 with the marquee bar is shown and the buttons
 * in panel1 are disabled. The worker reports progress in label4 through Invoke, then rebuilds the
 * ESI cache. Finally it switches back to the UI thread to hide the progress panel, re-enable the
 * buttons and reload the list. RefreshUI enables delete and export only while a file row is
 * selected.
 */
using System;
using System.Text;
using System.Windows.Forms;
using EcEniEngine;
using System.IO;
using DY.Core.Forms;
using Evmenex.DMCMotion.EtherCAT.Controls;



namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// ESI管理器
    /// </summary>
    public partial class EsiManagerForm : Form
    {
        public EsiManagerForm()
        {
            InitializeComponent();
        }

        #region 界面绑定
        private void EsiManagerForm_Load(object sender, EventArgs e)
        {
            // The progress panel only appears while a worker is running, so it starts hidden.
            panel2.Visible = false;   
            // The list view receives the shared application instance before ReloadESI asks it to
            // list devices for the first time.
            esiGroupListView1.AppInstance= EtherCATContext.AppInstance;
            ReloadESI();
        }
        #endregion
        /// <summary>
        /// Refills the list, shows the file and device counts the list view reports, and
        /// re-evaluates the buttons because the selection may have changed. It touches controls, so
        /// workers reach it only through Invoke.
        /// </summary>
        private void ReloadESI()
        {
            esiGroupListView1.ListDevice();
            label3.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_1", "ESI文件数:{0} 设备数量:{1}"),esiGroupListView1.EsiNum,esiGroupListView1.DevNum);
            RefreshUI();
        }

        /// <summary>
        /// Builds a unique folder under the system temp directory from the current file time. For
        /// example, a temp path ending in "Temp\" is trimmed to "...\Temp", and the template then
        /// gives "...\Temp\EC-Engineer_&lt;filetime&gt;\". The trailing separator matters because
        /// AddEsiFiles appends file names to it directly.
        /// </summary>
        private static string CreateTempPath()
        {
            //Create temp directory to store extracted esi files
            string tempPathTemplate = @"{0}\EC-Engineer_{1}\";
            string basePath = System.IO.Path.GetTempPath().TrimEnd(new char[] { '\\' });
            string tempPath = string.Format(tempPathTemplate, basePath, DateTime.Now.ToFileTime());
            Directory.CreateDirectory(tempPath);
            return tempPath;
        }

        private static void DeleteTempPath(string tempPath)
        {
            // Recursive delete, so any ESI copies exported into the folder go with it.
            Directory.Delete(tempPath, true);
        }

        private void RebuildCache()
        {
            EcEsiManager esiManager = EtherCATContext.AppInstance.EsiManager;
            // 1033 is the Windows locale ID for English (United States), the same value passed
            // when adding files.
            esiManager.BuildCache("1033", null);
        }


        /// <summary>
        /// Runs on a worker thread and adds the files one at a time. It returns true for null or
        /// empty input and after a normal run. It returns false as soon as the manager gives no
        /// result; that return skips the cache rebuild and leaves the temp folder in place.
        /// </summary>
        private bool AddEsiFiles(string[] files)
        {
            if (files == null || files.Length <= 0) return true;

            EcEsiManager esiManager = EtherCATContext.AppInstance.EsiManager;

            string tempPath = CreateTempPath();

            for (int i = 0; i < files.Length; i++)
            {
                try
                {
                    // Invoke blocks until the UI thread has run the delegate, so the captured loop
                    // variable i still holds this iteration's value. Exceptions are swallowed so a
                    // failed status update does not stop processing.
                    this.Invoke(new MethodInvoker(() =>
                    {
                        label4.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_2", "正在处理文件{0}/{1} {2}"), i + 1, files.Length,Path.GetFileName(files[i]));
                    }));
                }
                catch (Exception)
                {
                }

                string replacedEsi = null;

                // A non-null result means a matching ESI is already stored.
                string esi = esiManager.FindEsi(files[i]);

                if (esi != null)
                {
                    // If the question cannot be shown, replace stays false and the file is
                    // skipped.
                    bool replace = false;
                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            replace= MessageBoxEx.ShowSystemQuestion(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_3", "存在ESI文件{0},是否替换?"), Path.GetFileName(files[i])) );
                        }));
                    }
                    catch (Exception)
                    {
                    }

                    // The existing version is exported to the temp folder before the new file is
                    // added. If the new file fails, that copy can be added back. Declining the
                    // question skips this file with continue.
                    if (replace)
                    {
                        // Temporarily export existing file if similar file exists
                        string existingEsi = esiManager.FindEsi(files[i]);
                        replacedEsi = tempPath + Path.GetFileName(files[i]);
                        esiManager.ExportEsi(existingEsi, replacedEsi);
                    }
                    else continue;
                }

                string[] arrEsi = new string[1] { files[i] };
                EcEsiManager.AddEsiResult addEsiResult = null;
                // Each file is added separately, together with the files it references.
                addEsiResult = esiManager.AddEsiWithReferences(arrEsi, "1033");

                if (addEsiResult == null) return false;

                // The result may list several files, such as references. Each file's entries are
                // checked on their own, and files without entries are skipped.
                for (int m = 0; m < addEsiResult.Files.Count; m++)
                {
                    EcEsiManager.AddEsiResult.File fileResult = addEsiResult.Files[m];
                    if (fileResult.Enties.Count == 0) continue;

                    // errFlag stays true until one of the three failure types is found. The first
                    // failure shows its message, removes the just-added file, restores any
                    // replaced version, and stops checking that file's remaining entries.
                    bool errFlag = true;
                    string msg = null;
                    for (int j = 0; j < fileResult.Enties.Count; j++)
                    {
                        EcEsiManager.AddEsiResult.Entry addEsiEntry = fileResult.Enties[j];

                        // No error
                        if (addEsiEntry.Type == EcEsiManager.AddEsiResult.EType.PARSING_ESI_SUCCESSFUL) { continue; }

                        // Forget reported warnings
                        if (addEsiEntry.Type == EcEsiManager.AddEsiResult.EType.PARSING_ESI_WARNING) { continue; }

                        if (addEsiEntry.Type == EcEsiManager.AddEsiResult.EType.PARSING_ESI_FAILED)
                        {
                            // ArgList holds line, position and message text, in that order. For
                            // ArgList {12, 5, "text"} the message ends "text (Line: 12, Position:
                            // 5)".
                            msg=string.Format(
                                "ESI file '{0}' is invalid and can not be added:\n{3} (Line: {1}, Position: {2})",
                                Path.GetFileName(fileResult.Name),
                                ((object[])addEsiEntry.ArgList)[0],
                                ((object[])addEsiEntry.ArgList)[1],
                                ((object[])addEsiEntry.ArgList)[2]);
                            errFlag = false;
                        }

                        if (addEsiEntry.Type == EcEsiManager.AddEsiResult.EType.PARSING_ESI_DEPENDENCY_FAILED)
                        {
                            // ArgList holds the reference name, line, position and message text,
                            // so {4} shows the text last.
                            msg= string.Format(
                                "ESI file '{0}' uses invalid reference '{1}' and can not be added:\n{4} (Line: {2}, Position: {3})",
                                Path.GetFileName(fileResult.Name),
                                ((object[])addEsiEntry.ArgList)[0],
                                ((object[])addEsiEntry.ArgList)[1],
                                ((object[])addEsiEntry.ArgList)[2],
                                ((object[])addEsiEntry.ArgList)[3]);
                            errFlag = false;
                        }

                        if (addEsiEntry.Type == EcEsiManager.AddEsiResult.EType.PARSING_ESI_DUPLICATE_FAILED)
                        {
                            // ArgList holds vendor ID, product code and revision, printed in hex,
                            // then the path of the existing file, which is reduced to its name.
                            msg=string.Format(
                                "ESI file '{0}' contains at least one duplicate device:\n\nVendorId: 0x{1:x}\nProductCode: 0x{2:x}\nRevisionNo: 0x{3:x}\n\nPlease remove first the existing ESI file: '{4}'",
                                Path.GetFileName(fileResult.Name),
                                ((object[])addEsiEntry.ArgList)[0],
                                ((object[])addEsiEntry.ArgList)[1],
                                ((object[])addEsiEntry.ArgList)[2],
                                Path.GetFileName((string)((object[])addEsiEntry.ArgList)[3]));
                            errFlag = false;
                        }

                        if (!errFlag)
                        {
                            try
                            {
                                this.Invoke(new MethodInvoker(() => {
                                    MessageBoxEx.ShowErrorMessage(msg);
                                }));
                            }
                            catch (Exception)
                            {
                            }

                            // Delete added file again
                            string addedEsi = esiManager.FindEsi(fileResult.Name);
                            // The added file is looked up again by the name the result reports,
                            // because the stored path can differ from the source path.
                            esiManager.DeleteEsi(addedEsi);

                            // Add exported file again
                            if (!String.IsNullOrEmpty(replacedEsi))
                            {
                                arrEsi = new string[1] { replacedEsi };
                                esiManager.AddEsiWithReferences(arrEsi, "1033");
                            }

                            break;
                        }
                    }
                }

                }


            try
            {
                this.Invoke(new MethodInvoker(() =>
                {
                    // The cache is rebuilt once for the whole batch, not once per file.
                    label4.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_4", "正在重新生成ESI缓存文件...");
                }));
            }
            catch (Exception)
            {
            }

            //Rebuild ESI cache
            RebuildCache();

            //Delete temp path
            DeleteTempPath(tempPath);
            return true;
        }

        /// <summary>
        /// Runs on a worker thread. Each path is passed straight to the manager's DeleteEsi and the
        /// cache is then rebuilt. The method returns true on every path through it.
        /// </summary>
        private bool DelEsiFiles(string[] files)
        {
            if (files == null|| files.Length<=0) return true;
            EcEsiManager esiManager = EtherCATContext.AppInstance.EsiManager;
            string esi=null;
            for (int i = 0; i < files.Length; i++)
            {
                try
                {
                    this.Invoke(new MethodInvoker(() =>
                    {
                        label4.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_5", "正在处理文件{0}/{1} {2}"), i + 1, files.Length, Path.GetFileName(files[i]));
                    }));
                }
                catch (Exception)
                {
                }

                esi = files[i];
                esiManager.DeleteEsi(esi);
            }

            try
            {
                this.Invoke(new MethodInvoker(() =>
                {
                    label4.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_6", "正在重新生成ESI缓存文件...");
                }));
            }
            catch (Exception)
            {
            }

            //Rebuild ESI cache
            RebuildCache();

            return true;
        }

        /// <summary>
        /// Runs on the UI thread and suggests the stored file's name as the target. It returns
        /// false when the dialog is cancelled; otherwise it returns the manager's export result,
        /// which button_export_Click does not check.
        /// </summary>
        private bool ExportEsiFile(string file)
        {
            SaveFileDialog f = new SaveFileDialog();
            f.Filter = "xml|*.xml";
            f.FileName = Path.GetFileName(file);
            DialogResult result = f.ShowDialog();
            if (result != DialogResult.OK) return false;

            EcEsiManager esiManager = EtherCATContext.AppInstance.EsiManager;
            return esiManager.ExportEsi(file, f.FileName);
        }

        #region 事件
        /// <summary>
        /// Only the chosen file is passed to the worker. After AddEsiFiles finishes, the UI is
        /// restored even if it returned false; the catch covers an Invoke that fails after the form
        /// has closed.
        /// </summary>
        private void button_addfile_Click(object sender, EventArgs e)
        {
            OpenFileDialog f = new OpenFileDialog();
                f.Filter = "xml|*.xml";

            DialogResult result = f.ShowDialog();
            if (result == DialogResult.OK)
            {
                panel2.Visible = true;
                panel1.Enabled = false;
                System.Threading.ThreadPool.QueueUserWorkItem((a) =>
                {                    
                    AddEsiFiles(new string[1] { f.FileName});

                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            panel2.Visible = false;
                            panel1.Enabled = true;
                            ReloadESI();
                        }));
                    }
                    catch (Exception er) 
                    {
                    }
                });
            }
        }

        /// <summary>
        /// Directory.GetFiles with a pattern searches only the top level of the chosen folder. An
        /// empty result shows an error on the UI thread and starts no worker.
        /// </summary>
        private void button_addfolder_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog f = new FolderBrowserDialog();

            DialogResult result = f.ShowDialog();
            if (result == DialogResult.OK)
            {
                string path = f.SelectedPath;
                string[] files=Directory.GetFiles(path, "*.xml");
                if (files.Length <=0)
                {
                    MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_7", "不存在esi文件!"));
                    return;
                }

                panel2.Visible = true;
                panel1.Enabled = false;
                System.Threading.ThreadPool.QueueUserWorkItem((a) =>
                {
                    AddEsiFiles(files);

                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            panel2.Visible = false;
                            panel1.Enabled = true;
                            ReloadESI();
                        }));
                    }
                    catch (Exception er)
                    {

                    }
                });


            }
        }
        /// <summary>
        /// The confirmation is asked on the UI thread before the worker starts, and the stored path
        /// of the selected file is what gets deleted.
        /// </summary>
        private void button_del_Click(object sender, EventArgs e)
        {
            EcEsiManager.EsiFile file=esiGroupListView1.GetSelectedFile();
            if (file == null) return;
            if (!MessageBoxEx.ShowSystemQuestion(string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.EtherCAT.EsiManagerForm_8", "是否删除选择的ESI文件{0}?"), file.FileName))) return;

            panel2.Visible = true;
            panel1.Enabled = false;
            System.Threading.ThreadPool.QueueUserWorkItem((a) =>
            {
                DelEsiFiles(new string[1] { file.Path });
                try
                {
                    this.Invoke(new MethodInvoker(() =>
                    {
                        panel2.Visible = false;
                        panel1.Enabled = true;
                        ReloadESI();
                    }));
                }
                catch (Exception er)
                {
                }
            });
        }

        /// <summary>
        /// Export is synchronous and needs a selected file; with no selection nothing happens.
        /// </summary>
        private void button_export_Click(object sender, EventArgs e)
        {
            EcEsiManager.EsiFile file = esiGroupListView1.GetSelectedFile();
            if (file == null) return;
            ExportEsiFile(file.Path);
        }
        private void button_close_Click(object sender, EventArgs e)
        {
            // This sets the same Cancel result as the designer assigns to this button, then closes
            // the form.
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }

        private void esiGroupListView1_SelectChanged(object sender, EventArgs e)
        {
            RefreshUI();
        }
        #endregion


        /// <summary>
        /// Delete and export both act on the selected file, so they are enabled exactly when
        /// GetSelectedFile returns one.
        /// </summary>
        private void RefreshUI()
        {
            EcEsiManager.EsiFile file = esiGroupListView1.GetSelectedFile();
            if (file == null)
            {
                button_del.Enabled = false;
                button_export.Enabled = false;
            }
            else
            {
                button_del.Enabled = true;
                button_export.Enabled = true;
            }
        }
    }
}
