/*
 * Runs the main window of the motion-control tool. It scans controller cards through the shared
 * MotionControllerContext.Manager, lists them as owner-drawn icons, and opens tool windows for the
 * card remembered in _LastSeletedIndex. Scans and resets follow one path: close the card-bound
 * child windows, stop the background poller, close the manager, run Init again, then rebuild the
 * list and buttons on the UI thread through Invoke and restart polling. A background thread polls
 * the selected card once a second for CAN state and bus error codes, and it updates the status
 * strip only when a value changes.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;

using DY.Core;
using DY.Core.Configs;
using DY.Core.Forms;
using DY.Core.Util;
using DY.Drawing;

using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

using Evmenex.DMCMotion.Forms;
using Evmenex.DMCMotion.EtherCAT;
using Evmenex.DMCMotion.RTEX;

using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 主窗口
    /// </summary>
    public partial class MainForm : Form
    {
        /// <summary>
        /// Returns the motion-test window field as it is. It is null before the window is first
        /// shown, and it can hold a disposed instance after the user closes the window. A caller
        /// therefore has to check both null and IsDisposed, as the Show and Close methods below do.
        /// </summary>
        public MotionTestForm MotionTestForm
        {
            get
            {
                return _MotionTestForm;
            }
        }


        #region 子窗口对象

        /// <summary>
        /// 参数配置
        /// </summary>
        private MotionParamSetForm _ParamSetForm = null;
        /// <summary>
        /// 状态监视
        /// </summary>
        private MotionStateForm _MotionStateForm = null;
        /// <summary>
        /// 运动测试
        /// </summary>
        private MotionTestForm _MotionTestForm = null;
        /// <summary>
        /// EtherCAT总线配置
        /// </summary>
        private EtherCATConfigForm _EtherCATConfigForm = null;
        /// <summary>
        /// RTEX总线配置
        /// </summary>
        private RTEXConfigForm _RTEXConfigForm = null;
        /// <summary>
        /// 消息输出
        /// </summary>
        private MotionOutputForm _OutputForm = null;
        /// <summary>
        /// 位置曲线
        /// </summary>
        private MotionCurvePositionForm _CurvePositionForm = null;
        /// <summary>
        /// 速度曲线
        /// </summary>
        private MotionCurveSpeedForm _CurveSpeedForm = null;
        /// <summary>
        /// 轨迹曲线
        /// </summary>
        private MotionCurvePathForm _CurvePathForm = null;
        /// <summary>
        /// EtherCAT调试
        /// </summary>
        private MotionEtherCATDebugForm _DebugForm = null;
        /// <summary>
        /// 错误码查询
        /// </summary>
        private MotionErrorCodeFindForm _ErrorCodeFindForm = null;
        /// <summary>
        /// 轨迹记录分析
        /// </summary>
        private MotionTraceFileForm _TraceFileForm = null;
        /// <summary>
        /// 运动监视
        /// </summary>
        private MotionMonitorForm _MonitorForm = null;
        /// <summary>
        /// RTEX日志文件读取
        /// </summary>
        private RTEXLogReaderForm _RTEXLogReaderForm = null;

        #endregion

        /// <summary>
        /// 最后一次选中
        /// </summary>
        int _LastSeletedIndex = 0;

        /// <summary>
        /// 构造函数
        /// </summary>
        public MainForm()
        {
            // Creates the designer controls before anything else, because the event handlers
            // subscribed below and the Load handler work on the list view, the timer and the
            // status labels.
            InitializeComponent();

            // Publishes this instance through the shared MotionFormContext, so other code can
            // reach the main window through that context.
            MotionFormContext.MainForm = this;

            // Reset requests raised by the static EtherCAT and RTEX contexts go to the same warm
            // and original reset routines that the menu items use. No confirmation prompt is shown
            // on this path.
            EtherCATContext.SystemReset += EtherCATContext_SystemReset;
            EtherCATContext.OriginalReset += EtherCATContext_OriginalReset;
            RTEXContext.SystemReset += RTEXContext_SystemReset;
            // Before an RTEX configuration download, every card-bound child window is closed, so
            // those windows are gone before the download begins.
            RTEXContext.ConfigDownloadBefore += RTEXContext_ConfigDownloadBefore;
            // A communication timeout reported by the manager's ConnectError event closes the
            // manager and shows an error.
            MotionControllerContext.Manager.ConnectError += Manager_ConnectError;
        }

        private void RTEXContext_ConfigDownloadBefore(object sender, EventArgs e)
        {
            CloseAllForms();
        }

        /// <summary>
        /// Handles a lost connection. The manager is closed first, and then the user is told which
        /// card timed out.
        /// </summary>
        private void Manager_ConnectError(object sender, EventArgs e)
        {
            // The manager is closed before the Invoke, so this happens on the thread that raised
            // the event and does not wait for the UI thread.
            MotionControllerContext.Manager.Close();

            // If the window has been closed or has no handle, Invoke throws, and the empty catch
            // drops the message.
            try
            {
                // The message box has to appear on the UI thread. Invoke blocks the raising thread
                // until the delegate returns, which means until the user dismisses the box.
                this.Invoke(new MethodInvoker(() => {
                    StringBuilder sb = new StringBuilder();
                    // The card-name prefix is added only when the sender is a controller object.
                    // Any other sender produces only the timeout text.
                    MotionControllerBase motion = sender as MotionControllerBase;
                    if (motion != null)
                    {
                        sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_1", "控制卡:{0},"), motion.Name);
                    }
                    sb.AppendFormat(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_2", "通讯超时!"));
                    MessageBoxEx.ShowErrorMessage(sb.ToString());
                }));
            }
            catch (Exception)
            {

            }

        }


        /// <summary>
        /// An RTEX system-reset request runs the same warm reset as the menu item, but without
        /// asking first.
        /// </summary>
        private void RTEXContext_SystemReset(object sender, EventArgs e)
        {
            WarmResetController();
        }

        /// <summary>
        /// An EtherCAT original-reset request goes straight to the manager-wide original reset.
        /// </summary>
        private void EtherCATContext_OriginalReset(object sender, EventArgs e)
        {
            OriginalResetController();
        }

        /// <summary>
        /// An EtherCAT system-reset request runs the warm reset for the selected card.
        /// </summary>
        private void EtherCATContext_SystemReset(object sender, EventArgs e)
        {
            WarmResetController();
        }

        /// <summary>
        /// 窗口加载事件
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void MainForm_Load(object sender, EventArgs e)
        {
            // Scanning waits for the first timer tick, so the main window is shown before the scan
            // starts.
            timer1.Start();
        }

        /// <summary>
        /// 定时器延时处理
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void timer1_Tick(object sender, EventArgs e)
        {
            // The timer stops itself first, so this handler runs once as a delayed start rather
            // than as a repeating tick.
            timer1.Stop();

            // Reopens the output window when the saved configuration says it was open last time.
            // ShowOutputForm writes the flag back as true.
            if (MotionContext.Config.OutputFormShow)
            {
                ShowOutputForm();
            }

            // Brings the main window to the front again, because the output window opened just
            // above may have taken activation.
            Activate();
            // No card is listed yet at this point. GetSelectedMotion returns null, so
            // RefreshButtons disables the card-specific buttons and leaves bus config enabled.
            RefreshButtons();

            // The refresh button stays disabled for the whole scan, so a second scan cannot be
            // started from it while this one runs.
            button_refresh.Enabled = false;
            toolStripStatusLabel_num.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_3", "正在扫描控制卡...");
            // Init runs on a thread-pool thread, so the window keeps handling input while the
            // cards are scanned.
            ThreadPool.QueueUserWorkItem((state) =>
            {
                MotionControllerManager manager = MotionControllerContext.Manager;
                try
                {
                    // If Init throws, the message goes to the output window if one is open. The
                    // list is still rebuilt afterwards from whatever the manager holds.
                    manager.Init();
                }
                catch (Exception e2)
                {
                    OutputError(e2.Message);
                }

                try
                {
                    // All control updates are marshalled back to the UI thread. The order matters:
                    // the list is rebuilt first, because RunAutoRefresh and RefreshButtons read
                    // the selection from it.
                    this.Invoke(new MethodInvoker(() =>
                    {
                        RefreshListViewDev();
                        RunAutoRefresh();
                        RefreshButtons();
                        button_refresh.Enabled = true;
                    }));
                }
                catch (Exception)
                {

                }
            });

        }

        /// <summary>
        /// 获取选中的控制对象
        /// </summary>
        public MotionControllerBase GetSelectedMotion()
        {
            // A current selection updates the remembered index. With no selection, for example
            // after a click on empty space, the last index is kept, so that card stays the target
            // of the buttons and menus.
            if (listView_dev.SelectedItems.Count > 0)
            {
                _LastSeletedIndex = listView_dev.SelectedItems[0].Index;
            }
            // Protects against a list that has shrunk. With 2 items and a remembered index of 2,
            // the method returns null. A negative index also returns null.
            if (_LastSeletedIndex < 0 || _LastSeletedIndex >= listView_dev.Items.Count) return null;
            // RefreshListViewDev stores the card object in the item's Tag. A Tag of any other type
            // gives null.
            return listView_dev.Items[_LastSeletedIndex].Tag as MotionControllerBase;
        }

        /// <summary>
        /// 刷新设备列表
        /// </summary>
        private void RefreshListViewDev()
        {
            // Must run on the UI thread. Every caller in this class reaches it from a UI event or
            // through Invoke.
            MotionControllerManager manager = MotionControllerContext.Manager;

            // The image list is emptied here and refilled in card order below. Image i then
            // belongs to card i, which keeps ImageIndex in step with the item's position.
            imageList1.Images.Clear();

            // Existing items are reused, and only the difference in count is added or removed.
            // Example: 3 cards and 5 items give -2, so the last two items are removed. 4 cards and
            // 1 item give 3, so three blank items are appended.
            int offsetnum = manager.Items.Count - listView_dev.Items.Count;
            //控制卡数量少了
            if (offsetnum > 0)
            {
                // The appended items start with empty text. The loop below fills in their text,
                // image, tag and tooltip in the same call.
                for (int i = 0; i < offsetnum; i++)
                {
                    ListViewItem item = new ListViewItem();
                    item.Text = "";
                    listView_dev.Items.Add(item);
                }
            }
            //控制卡数量多了
            else if (offsetnum < 0)
            {
                offsetnum = -offsetnum;
                for (int i = 0; i < offsetnum; i++)
                {
                    // Items are removed from the end, so the remaining items keep indices 0 to
                    // Count-1 and line up with manager.Items.
                    listView_dev.Items.RemoveAt(listView_dev.Items.Count - 1);
                }
            }

            // Every item is overwritten in place from the card at the same index. A card that
            // changes position after a rescan simply appears in a different item.
            for (int i = 0; i < manager.Items.Count; i++)
            {
                ListViewItem item = listView_dev.Items[i];
                MotionControllerBase motion = manager.Items[i];

                // The label is the model name, a dash, the card id and, for a card in simulation
                // mode, a localized simulation suffix. Model M with card id 1 and no simulation
                // reads M-1.
                string txt = string.Format("{0}-{1}{2}", motion.ControllerFeature.ModelName,
                    motion.ControllerFeature.CardId,
                    motion.SystemFeature.SimulateMode ? AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_4", "(仿真)") : ""
                    );
                item.Text = txt;
                // Appends the card's appearance image. Because the list was cleared above, the new
                // image's index is Count-1, which equals i.
                imageList1.Images.Add(motion.ControllerFeature.Appearance);
                item.ImageIndex = imageList1.Images.Count - 1;
                // GetSelectedMotion reads this Tag back, so after each rebuild it points at the
                // manager's object at this position.
                item.Tag = motion;

                // The tooltip repeats the label and adds the axis count and the input and output
                // IO counts, each on its own line.
                item.ToolTipText = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_5", "{0}\r\n轴数:{1}\r\n输入IO数:{2}\r\n输出IO数:{3}"),
                    txt,
                    motion.AxisFeature.AxisNum,
                    motion.IOFeature.InNum,
                    motion.IOFeature.OutNum
                    );
            }

            // The status strip shows how many cards the manager holds after the scan.
            toolStripStatusLabel_num.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_6", "控制卡数:{0}"), manager.Items.Count);
        }

        /// <summary>
        /// 热复位控制器
        /// </summary>
        public void WarmResetController()
        {
            // The 10000 ms default applies only when no card is selected, and in that case the
            // method returns early below. The value that matters is the one chosen per bus type:
            // 5000 ms for EtherCAT, 100 ms for RTEX and 5000 ms for other cards.
            int delay = 10000;
            MotionControllerBase motionSelect = GetSelectedMotion();
            if (motionSelect != null)
            {
                // EtherCAT is checked before RTEX, so a card that reports both gets the EtherCAT
                // wait.
                if (motionSelect.EtherCATFeature.Enabled)
                {
                    delay = 5000;
                }
                else if (motionSelect.RTEXFeature.Enabled)
                {
                    delay = 100;
                }
                else
                {
                    delay = 5000;
                }
            }
            //关闭所有子窗口
            CloseAllForms();
            // The manager is frozen before polling stops. It stays frozen until the UI has been
            // rebuilt in the final Invoke. Both the early return and that Invoke clear the flag.
            MotionControllerContext.Manager.IsFreeze = true;
            //停止自动刷新
            StopAutoRefresh();
            //停顿100毫秒
            Thread.Sleep(100);

            // The selection is read again after the child windows are closed and polling has
            // stopped. If it is null, nothing is reset and polling resumes.
            motionSelect = GetSelectedMotion();
            if (motionSelect == null)
            {
                RunAutoRefresh();
                MotionControllerContext.Manager.IsFreeze = false;
                return;
            }

            // Only the selected card receives the warm reset command.
            motionSelect.WarmReset();

            // The manager is closed after the command, so Init after the wait opens all cards
            // again.
            MotionControllerContext.Manager.Close();

            // Sleeps for the delay chosen above inside WaitForm.Wait, shown with the localized
            // restart message, so the card has time to restart before Init reconnects. Example: an
            // RTEX card waits 100 ms and an EtherCAT card waits 5000 ms.
            WaitForm.Wait(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_7", "正在重启系统,请等待..."),
                (ar) =>
                {
                    Thread.Sleep(delay);
                });

            // Scans all cards again once the wait is over. This runs on the thread that called the
            // reset.
            MotionControllerContext.Manager.Init();

            try
            {
                // UI updates go through Invoke, so this tail also works when a context event on
                // another thread triggered the reset. On the UI thread, Invoke runs the delegate
                // directly.
                this.Invoke(new MethodInvoker(() =>
                {
                    RefreshListViewDev();
                    RefreshButtons();

                    MotionControllerBase motion = GetSelectedMotion();
                    // Points the EtherCAT context at the controller object that sits at the
                    // remembered index after Init.
                    EtherCATContext.Motion = motion;

                    // Polling restarts before the freeze is lifted on the next line.
                    RunAutoRefresh();
                    MotionControllerContext.Manager.IsFreeze = false;
                }));
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// 冷复位控制器
        /// </summary>
        public void ColdResetController()
        {
            // Wait times are 12000 ms for EtherCAT, 10000 ms for RTEX, and 15000 ms for other
            // cards or when nothing is selected. Unlike the warm reset, a missing selection does
            // not stop this method, because the reset below can act on all cards.
            int delay = 15000;
            MotionControllerBase motionSelect = GetSelectedMotion();
            if (motionSelect != null)
            {
                // EtherCAT wins over RTEX when a card reports both, just as in the warm reset.
                if (motionSelect.EtherCATFeature.Enabled)
                {
                    delay = 12000;
                }
                else if (motionSelect.RTEXFeature.Enabled)
                {
                    delay = 10000;
                }
                else
                {
                    delay = 15000;
                }
            }
            //关闭所有子窗口
            CloseAllForms();
            MotionControllerContext.Manager.IsFreeze = true;
            //停止自动刷新
            StopAutoRefresh();
            //停顿100毫秒
            Thread.Sleep(100);

            // The selection is read again after the windows have closed. A null result leads to
            // the manager-wide branch below.
            motionSelect = GetSelectedMotion();

            // The reset command runs inside its own wait dialog. An EtherCAT card gets a per-card
            // ColdReset. Every other case, including no selection, calls the manager-wide Reset.
            // Both branches then close the manager.
            WaitForm.Wait(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_8", "正在复位系统,请等待..."),
                (ar) =>
                {
                    if (motionSelect != null && motionSelect.EtherCATFeature.Enabled)
                    {
                        motionSelect.ColdReset();
                        MotionControllerContext.Manager.Close();
                    }
                    else
                    {
                        MotionControllerContext.Manager.Reset();
                        MotionControllerContext.Manager.Close();
                    }

                });

            // A second wait dialog sleeps for the delay chosen above before Init reconnects.
            // Example: an RTEX card waits 10 seconds here.
            WaitForm.Wait(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_7", "正在重启系统,请等待..."),
                (ar) =>
                {
                    Thread.Sleep(delay);
                });

            // Scans every card again once the wait is over.
            MotionControllerContext.Manager.Init();

            try
            {
                // Same tail as the warm reset: rebuild the list and buttons, point the EtherCAT
                // context at the selected card, restart polling, then lift the freeze.
                this.Invoke(new MethodInvoker(() =>
                {
                    RefreshListViewDev();
                    RefreshButtons();

                    MotionControllerBase motion = GetSelectedMotion();
                    EtherCATContext.Motion = motion;

                    RunAutoRefresh();
                    MotionControllerContext.Manager.IsFreeze = false;
                }));
            }
            catch (Exception)
            {

            }
        }


        /// <summary>
        /// 原始复位控制器
        /// </summary>
        public void OriginalResetController()
        {
            //关闭所有子窗口
            CloseAllForms();
            // No per-card choice is made here. The original reset always goes through the manager,
            // whatever bus the selected card uses.
            MotionControllerContext.Manager.IsFreeze = true;
            //停止自动刷新
            StopAutoRefresh();
            //停顿100毫秒
            Thread.Sleep(100);

            // Sent before the manager is closed, while the connection is still open.
            MotionControllerContext.Manager.OrginReset();

            MotionControllerContext.Manager.Close();

            // A fixed 15000 ms wait, with no adjustment by bus type.
            WaitForm.Wait(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_7", "正在重启系统,请等待..."),
                (ar) =>
                {
                    Thread.Sleep(15000);
                });

            // Init reconnects to every card after the wait.
            MotionControllerContext.Manager.Init();

            try
            {
                // Rebuilds the list and buttons, updates the EtherCAT context, restarts polling
                // and lifts the freeze, all on the UI thread.
                this.Invoke(new MethodInvoker(() =>
                {
                    RefreshListViewDev();
                    RefreshButtons();

                    MotionControllerBase motion = GetSelectedMotion();
                    EtherCATContext.Motion = motion;

                    RunAutoRefresh();
                    MotionControllerContext.Manager.IsFreeze = false;
                }));
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// 重新初始化控制器
        /// </summary>
        public void ReInitController()
        {
            //关闭所有子窗口
            CloseAllForms();
            //停止自动刷新
            StopAutoRefresh();

            // Unlike the reset routines, this method does not set IsFreeze, does not pause for 100
            // ms and sends no reset command. It only closes the manager and opens it again after a
            // fixed wait.
            MotionControllerContext.Manager.Close();

            // The wait is a fixed 15000 ms, shown with the same restart message as the resets.
            WaitForm.Wait(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_7", "正在重启系统,请等待..."),
                (ar) =>
                {
                    Thread.Sleep(15000);
                });

            MotionControllerContext.Manager.Init();

            try
            {
                this.Invoke(new MethodInvoker(() =>
                {
                    // This tail skips RefreshButtons, so the button states stay as they were
                    // before the re-init.
                    RefreshListViewDev();

                    MotionControllerBase motion = GetSelectedMotion();
                    EtherCATContext.Motion = motion;
                    RunAutoRefresh();
                }));
            }
            catch (Exception)
            {

            }

        }

        /// <summary>
        /// 刷新按钮状态
        /// </summary>
        void RefreshButtons()
        {
            // Depends only on whether GetSelectedMotion finds a card. It runs after every list
            // rebuild and every selection change.
            MotionControllerBase motionSelect = GetSelectedMotion();
            if (motionSelect != null)
            {
                button_refresh.Enabled = true;
                button_param.Enabled = true;
                button_state.Enabled = true;
                button_motiontest.Enabled = true;
                // When AppUtil.CheckRunInVS returns true, the bus-config button keeps its current
                // state. Otherwise it is enabled only for EtherCAT or RTEX cards.
                if (!AppUtil.CheckRunInVS())
                {
                    button_busconfig.Enabled = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
                }
                button_help.Enabled = true;
            }
            else
            {
                button_refresh.Enabled = true;
                button_param.Enabled = false;
                button_state.Enabled = false;
                button_motiontest.Enabled = false;
                // With no card selected, bus config stays enabled. Its click handler then opens
                // the EtherCAT config window with a null card.
                button_busconfig.Enabled = true;
                button_help.Enabled = true;
            }
        }

        /// <summary>
        /// 画单项
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void listView_dev_DrawItem(object sender, DrawListViewItemEventArgs e)
        {
            // All drawing steps share one try, so an exception while painting an item is swallowed
            // and the list goes on to paint the remaining items.
            try
            {
                Graphics g = e.Graphics;
                e.DrawBackground();
                // The highlight follows the remembered index, not e.Item.Selected, so the last
                // chosen card stays marked after the list loses its selection.
                if (e.Item.Index == _LastSeletedIndex)
                {
                    // The highlight rectangle is inset 10 px on each side and is 1 px shorter than
                    // the item. Example: a 100 x 80 item at (0, 0) gives (10, 0, 80, 79).
                    int rx = e.Bounds.Left + 10;
                    int ry = e.Bounds.Top;
                    int rw = e.Bounds.Width - 20;
                    int rh = e.Bounds.Height - 1;
                    g.FillRectangle(new SolidBrush(Color.SkyBlue), new Rectangle(rx, ry, rw, rh));
                    g.DrawRectangle(new Pen(Color.CadetBlue), new Rectangle(rx, ry, rw, rh));
                }

                // An ImageIndex outside the image list makes the indexer throw. The catch absorbs
                // it, so such an item shows only its background and highlight.
                Image img = imageList1.Images[e.Item.ImageIndex];
                int w = 0, h = 0, imgx = 0, imgy = 0;
                if (img != null)
                {
                    // The image is drawn at 90 percent size and centred. A 64 x 64 image gives w =
                    // h = 57, because 57.6 is truncated. Then imgx = left + (width - 64)/2 + 3 and
                    // imgy = top + 3, which places the scaled picture in the middle of the
                    // unscaled slot at the top of the item.
                    w = (int)(img.Width * 0.9);
                    h = (int)(img.Height * 0.9);
                    imgx = e.Bounds.Left + (e.Bounds.Width - img.Width) / 2 + (img.Width - w) / 2;
                    imgy = e.Bounds.Top + (img.Height - h) / 2;

                    g.DrawImage(img, imgx, imgy, w, h);
                }

                // The text uses the form's own font and fore colour, not the item's settings.
                Font f = this.Font;
                string txt = e.Item.Text;
                if (!string.IsNullOrEmpty(txt))
                {
                    // The text is measured first so it can be centred horizontally, with its
                    // bottom 5 px above the bottom edge of the item.
                    SizeF sz2 = g.MeasureString(txt, f);
                    imgx = (int)(e.Bounds.Left + (e.Bounds.Width - sz2.Width) / 2f);
                    imgy = (int)(e.Bounds.Bottom - sz2.Height - 5f);
                    g.DrawString(txt, f, new SolidBrush(this.ForeColor), new PointF(imgx, imgy));
                }

                if (e.Item.Selected)
                {
                    imgx = e.Bounds.Left;
                    imgy = e.Bounds.Top;
                    w = e.Bounds.Width - 2;
                    h = e.Bounds.Height - 2;
                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// 选项改变事件
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void listView_dev_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only a non-empty selection changes the remembered index. Clearing the selection
            // keeps the previous card as the target. The buttons are refreshed in both cases.
            if (listView_dev.SelectedItems.Count > 0)
            {
                _LastSeletedIndex = listView_dev.SelectedItems[0].Index;
            }
            RefreshButtons();
        }

        /// <summary>
        /// 刷新卡列表
        /// </summary>
        private void RefreshCards()
        {
            // The card-bound child windows are closed first. Then the refresh button is disabled
            // and polling stops, before the manager is closed and initialised again on a worker
            // thread.
            CloseAllForms();

            button_refresh.Enabled = false;
            toolStripStatusLabel_num.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_3", "正在扫描控制卡...");
            // This only clears the polling flag. The poller thread exits at its next loop check,
            // after its current pass, while the worker below is already closing the manager.
            StopAutoRefresh();
            ThreadPool.QueueUserWorkItem((state) =>
            {
                MotionControllerManager manager = MotionControllerContext.Manager;
                try
                {
                    // Close runs before Init, so the scan starts from a closed manager. An
                    // exception from either call goes to the output window, and the UI is still
                    // rebuilt.
                    manager.Close();
                    manager.Init();
                }
                catch (Exception e2)
                {
                    OutputError(e2.Message);
                }

                try
                {
                    // The list is rebuilt before the buttons and the poller read the selection,
                    // and the refresh button is re-enabled last.
                    this.Invoke(new MethodInvoker(() =>
                    {
                        RefreshListViewDev();
                        RefreshButtons();
                        RunAutoRefresh();
                        button_refresh.Enabled = true;
                    }));
                }
                catch (Exception)
                {

                }
            });
        }

        /// <summary>
        /// 按钮刷新点击
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void button_refresh_Click(object sender, EventArgs e)
        {
            RefreshCards();
        }

        /// <summary>
        /// 窗口关闭后处理
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void MainForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The configuration is saved before the cards are closed. This includes the
            // output-window flag that ShowOutputForm sets.
            MotionContext.Config.Save();

            MotionControllerManager manager = MotionControllerContext.Manager;

            // Closes every card the manager holds once the window is gone.
            manager.Close();
        }

        /// <summary>
        /// 输出错误消息
        /// </summary>
        /// <param name="msg">消息</param>
        public void OutputError(string msg)
        {
            // A message reaches the output window only while that window exists and is not
            // disposed; otherwise it is dropped. The worker threads in this class also call this
            // method. Passing true marks the message as an error.
            if (_OutputForm != null && !_OutputForm.IsDisposed)
            {
                _OutputForm.WriteMessage(msg, true);
            }
        }

        /// <summary>
        /// 输出消息
        /// </summary>
        /// <param name="msg">消息</param>
        public void OutputMessage(string msg)
        {
            // Same path as OutputError, but passes false so the window writes the text as an
            // ordinary message.
            if (_OutputForm != null && !_OutputForm.IsDisposed)
            {
                _OutputForm.WriteMessage(msg, false);
            }
        }
        #region 窗口管理

        /// <summary>
        /// 关闭所有子窗口
        /// </summary>
        public void CloseAllForms()
        {
            // Closes five windows: parameter setup, state, motion test, monitor and RTEX log
            // reader. The bus-config, debug, error-code, output, curve and trace windows stay
            // open.
            CloseParamSetForm();
            CloseStateForm();
            CloseMotionTestForm();
            CloseMonitorForm();
            CloseLogReaderForm();
        }

        /// <summary>
        /// 显示参数配置窗口
        /// </summary>
        public void ShowParamSetForm()
        {
            // This is the pattern shared by the modeless tool windows. A window is created only
            // when there is no live instance, and it receives the card selected at that moment. A
            // reused window keeps the card it was built with, even if the selection has changed
            // since. A minimized window is restored, then Show and Activate bring it forward.
            if (_ParamSetForm == null || _ParamSetForm.IsDisposed)
            {
                // This can be null when no card is selected, and the window is still created with
                // that value.
                MotionControllerBase motionSelect = GetSelectedMotion();
                _ParamSetForm = new MotionParamSetForm(motionSelect);
            }
            if (_ParamSetForm.WindowState == FormWindowState.Minimized)
            {
                _ParamSetForm.WindowState = FormWindowState.Normal;
            }
            _ParamSetForm.Show();
            _ParamSetForm.Activate();
        }

        /// <summary>
        /// 关闭参数配置窗口
        /// </summary>
        public void CloseParamSetForm()
        {
            // A window that was never created or is already disposed is skipped, so calling this
            // again does nothing.
            if (_ParamSetForm != null && !_ParamSetForm.IsDisposed)
            {
                _ParamSetForm.Close();
            }
        }

        /// <summary>
        /// 显示运动状态窗口
        /// </summary>
        public void ShowStateForm()
        {
            // Same create-once pattern for the state window. The card is fixed when the window is
            // first created.
            if (_MotionStateForm == null || _MotionStateForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _MotionStateForm = new MotionStateForm(motionSelect);
            }
            if (_MotionStateForm.WindowState == FormWindowState.Minimized)
            {
                _MotionStateForm.WindowState = FormWindowState.Normal;
            }
            _MotionStateForm.Show();
            _MotionStateForm.Activate();
        }

        /// <summary>
        /// 关闭运动状态窗口
        /// </summary>
        public void CloseStateForm()
        {
            // Does nothing for a missing or disposed state window.
            if (_MotionStateForm != null && !_MotionStateForm.IsDisposed)
            {
                _MotionStateForm.Close();
            }
        }

        /// <summary>
        /// 显示运动测试窗口
        /// </summary>
        public void ShowMotionTestForm()
        {
            // Same create-once pattern for the motion-test window. The public MotionTestForm
            // property exposes this field.
            if (_MotionTestForm == null || _MotionTestForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _MotionTestForm = new MotionTestForm(motionSelect);
            }
            if (_MotionTestForm.WindowState == FormWindowState.Minimized)
            {
                _MotionTestForm.WindowState = FormWindowState.Normal;
            }
            _MotionTestForm.Show();
            _MotionTestForm.Activate();

        }

        /// <summary>
        /// 关闭运动测试窗口
        /// </summary>
        public void CloseMotionTestForm()
        {
            // Called from CloseAllForms before resets and rescans.
            if (_MotionTestForm != null && !_MotionTestForm.IsDisposed)
            {
                _MotionTestForm.Close();
            }
        }

        /// <summary>
        /// 显示EtherCAT配置窗口
        /// </summary>
        public void ShowEtherCATConfigForm()
        {
            // The EtherCAT config window is created once with the card selected at that time, then
            // restored and shown again on later calls.
            if (_EtherCATConfigForm == null || _EtherCATConfigForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _EtherCATConfigForm = new EtherCATConfigForm(motionSelect);
            }
            if (_EtherCATConfigForm.WindowState == FormWindowState.Minimized)
            {
                _EtherCATConfigForm.WindowState = FormWindowState.Normal;
            }
            _EtherCATConfigForm.Show();
            _EtherCATConfigForm.Activate();
        }

        /// <summary>
        /// 显示RTEX配置窗口
        /// </summary>
        public void ShowRTEXConfigForm()
        {
            // The RTEX config window follows the same pattern. button_busconfig_Click chooses
            // between this method and the EtherCAT one.
            if (_RTEXConfigForm == null || _RTEXConfigForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _RTEXConfigForm = new RTEXConfigForm(motionSelect);
            }
            if (_RTEXConfigForm.WindowState == FormWindowState.Minimized)
            {
                _RTEXConfigForm.WindowState = FormWindowState.Normal;
            }
            _RTEXConfigForm.Show();
            _RTEXConfigForm.Activate();
        }

        /// <summary>
        /// 显示消息输出窗口
        /// </summary>
        public void ShowOutputForm()
        {
            // Only a newly created instance is sized and placed. A reused window keeps its current
            // size and position.
            if (_OutputForm == null || _OutputForm.IsDisposed)
            {
                _OutputForm = new MotionOutputForm();
                _OutputForm.StartPosition = FormStartPosition.Manual;
                // The saved size is used only when both stored values are positive. A zero width
                // or height keeps the window's own default size.
                if (MotionContext.Config.OutputFormWidth > 0 && MotionContext.Config.OutputFormHeight > 0)
                {
                    _OutputForm.Width = MotionContext.Config.OutputFormWidth;
                    _OutputForm.Height = MotionContext.Config.OutputFormHeight;
                }

                // Places the window's bottom-right corner at the corner of the primary screen's
                // working area. Example: with the working area ending at x 1920 and y 1040, a 400
                // x 300 window goes to (1520, 740).
                Screen pScreen = Screen.PrimaryScreen;
                int x = pScreen.WorkingArea.Right - _OutputForm.Width;
                int y = pScreen.WorkingArea.Bottom - _OutputForm.Height;
                _OutputForm.Left = x;
                _OutputForm.Top = y;

            }
            if (_OutputForm.WindowState == FormWindowState.Minimized)
            {
                _OutputForm.WindowState = FormWindowState.Normal;
            }
            _OutputForm.Show();
            _OutputForm.Activate();
            // Records that the output window is open, so timer1_Tick reopens it on the next start
            // once the configuration is saved on close.
            MotionContext.Config.OutputFormShow = true;
        }

        /// <summary>
        /// 显示固件升级窗口
        /// </summary>
        public void ShowFirmwareUpdateForm()
        {
            // Modal, and a new instance on every call, built with the current selection, which can
            // be null.
            MotionControllerBase motionSelect = GetSelectedMotion();
            MotionFirmwareUpdateForm form = new MotionFirmwareUpdateForm(motionSelect);
            form.ShowDialog();
        }

        /// <summary>
        /// 显示信息窗口
        /// </summary>
        public void ShowInfoForm()
        {
            // Modal and new on each call, like the firmware window, for the card selected now.
            MotionControllerBase motionSelect = GetSelectedMotion();
            MotionInfoForm form = new MotionInfoForm(motionSelect);
            form.ShowDialog();
        }

        /// <summary>
        /// 显示位置曲线窗口
        /// </summary>
        /// <param name="motion">运动对象</param>
        public void ShowCurvePositionForm(MotionControllerBase motion)
        {
            // On first creation the window is placed 10 px from the left of the working area at y
            // 10. The speed and path windows use y 280 and y 550 in the same column, so the three
            // stack vertically. The y values are absolute screen coordinates, not offsets from the
            // top of the working area.
            if (_CurvePositionForm == null || _CurvePositionForm.IsDisposed)
            {
                _CurvePositionForm = new MotionCurvePositionForm();
                _CurvePositionForm.StartPosition = FormStartPosition.Manual;

                Screen pScreen = Screen.PrimaryScreen;
                int x = pScreen.WorkingArea.Left + 10;
                int y = 10;

                _CurvePositionForm.Left = x;
                _CurvePositionForm.Top = y;
            }
            // Unlike the card-bound windows, the card is assigned on every call, so the curve
            // window follows whichever card the caller passes.
            _CurvePositionForm.Motion = motion;
            if (_CurvePositionForm.WindowState == FormWindowState.Minimized)
            {
                _CurvePositionForm.WindowState = FormWindowState.Normal;
            }
            _CurvePositionForm.Show();
            _CurvePositionForm.Activate();
        }

        /// <summary>
        /// 关闭位置曲线窗口
        /// </summary>
        public void CloseCurvePositionForm()
        {
            if (_CurvePositionForm != null && !_CurvePositionForm.IsDisposed)
            {
                _CurvePositionForm.Close();
            }
        }

        /// <summary>
        /// 显示速度曲线窗口
        /// </summary>
        /// <param name="motion">运动对象</param>
        /// <param name="daenabled">是否模拟信号</param>
        public void ShowCurveSpeedForm(MotionControllerBase motion, bool daenabled)
        {
            // Second window in the curve column, placed at y 280 when it is first created.
            if (_CurveSpeedForm == null || _CurveSpeedForm.IsDisposed)
            {
                _CurveSpeedForm = new MotionCurveSpeedForm();
                _CurveSpeedForm.StartPosition = FormStartPosition.Manual;

                Screen pScreen = Screen.PrimaryScreen;
                int x = pScreen.WorkingArea.Left + 10;
                int y = 280;

                _CurveSpeedForm.Left = x;
                _CurveSpeedForm.Top = y;

            }
            _CurveSpeedForm.Motion = motion;
            // The analog flag is passed on every show together with the card, so a reused window
            // takes both new values.
            _CurveSpeedForm.DAEnabled = daenabled;
            if (_CurveSpeedForm.WindowState == FormWindowState.Minimized)
            {
                _CurveSpeedForm.WindowState = FormWindowState.Normal;
            }
            _CurveSpeedForm.Show();
            _CurveSpeedForm.Activate();
        }

        /// <summary>
        /// 关闭速度曲线窗口
        /// </summary>
        public void CloseCurveSpeedForm()
        {
            if (_CurveSpeedForm != null && !_CurveSpeedForm.IsDisposed)
            {
                _CurveSpeedForm.Close();
            }
        }

        /// <summary>
        /// 显示轨迹曲线窗口
        /// </summary>
        /// <param name="motion">运动对象</param>
        public void ShowCurvePathForm(MotionControllerBase motion)
        {
            // Third window in the curve column, placed at y 550 when it is first created.
            if (_CurvePathForm == null || _CurvePathForm.IsDisposed)
            {
                _CurvePathForm = new MotionCurvePathForm();
                _CurvePathForm.StartPosition = FormStartPosition.Manual;

                Screen pScreen = Screen.PrimaryScreen;
                int x = pScreen.WorkingArea.Left + 10;
                int y = 550;

                _CurvePathForm.Left = x;
                _CurvePathForm.Top = y;

            }
            _CurvePathForm.Motion = motion;
            if (_CurvePathForm.WindowState == FormWindowState.Minimized)
            {
                _CurvePathForm.WindowState = FormWindowState.Normal;
            }
            _CurvePathForm.Show();
            _CurvePathForm.Activate();
        }

        /// <summary>
        /// 关闭轨迹曲线窗口
        /// </summary>
        public void CloseCurvePathForm()
        {
            if (_CurvePathForm != null && !_CurvePathForm.IsDisposed)
            {
                _CurvePathForm.Close();
            }
        }

        /// <summary>
        /// 显示轨迹文件窗口
        /// </summary>
        /// <param name="motion">运动对象</param>
        public void ShowTraceFileForm(MotionControllerBase motion)
        {
            // Placed 330 px from the left of the working area at y 10, to the right of the curve
            // column, when it is first created.
            if (_TraceFileForm == null || _TraceFileForm.IsDisposed)
            {
                _TraceFileForm = new MotionTraceFileForm();
                _TraceFileForm.StartPosition = FormStartPosition.Manual;

                Screen pScreen = Screen.PrimaryScreen;
                int x = pScreen.WorkingArea.Left + 330;
                int y = 10;

                _TraceFileForm.Left = x;
                _TraceFileForm.Top = y;

            }
            // The card is reassigned on every show, the same way as for the curve windows.
            _TraceFileForm.Motion = motion;
            if (_TraceFileForm.WindowState == FormWindowState.Minimized)
            {
                _TraceFileForm.WindowState = FormWindowState.Normal;
            }
            _TraceFileForm.Show();
            _TraceFileForm.Activate();
        }

        /// <summary>
        /// 关闭轨迹文件窗口
        /// </summary>
        public void CloseTraceFileForm()
        {
            if (_TraceFileForm != null && !_TraceFileForm.IsDisposed)
            {
                _TraceFileForm.Close();
            }
        }

        /// <summary>
        /// 显示EtherCAT调试窗口
        /// </summary>
        public void ShowDebugForm()
        {
            // Same create-once pattern for the EtherCAT debug window. The menus show its items
            // only for EtherCAT cards.
            if (_DebugForm == null || _DebugForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _DebugForm = new MotionEtherCATDebugForm(motionSelect);
            }
            if (_DebugForm.WindowState == FormWindowState.Minimized)
            {
                _DebugForm.WindowState = FormWindowState.Normal;
            }
            _DebugForm.Show();
            _DebugForm.Activate();
        }

        /// <summary>
        /// 显示错误码查询窗口
        /// </summary>
        public void ShowErrorCodeFindForm()
        {
            // Same create-once pattern for the error-code lookup window, bound to the card
            // selected when it is created.
            if (_ErrorCodeFindForm == null || _ErrorCodeFindForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _ErrorCodeFindForm = new MotionErrorCodeFindForm(motionSelect);
            }
            if (_ErrorCodeFindForm.WindowState == FormWindowState.Minimized)
            {
                _ErrorCodeFindForm.WindowState = FormWindowState.Normal;
            }
            _ErrorCodeFindForm.Show();
            _ErrorCodeFindForm.Activate();
        }

        /// <summary>
        /// 显示监视窗口
        /// </summary>
        public void ShowMonitorForm()
        {
            // Same create-once pattern for the monitor window. CloseAllForms closes it.
            if (_MonitorForm == null || _MonitorForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _MonitorForm = new MotionMonitorForm(motionSelect);
            }
            if (_MonitorForm.WindowState == FormWindowState.Minimized)
            {
                _MonitorForm.WindowState = FormWindowState.Normal;
            }
            _MonitorForm.Show();
            _MonitorForm.Activate();

        }

        /// <summary>
        /// 关闭监视窗口
        /// </summary>
        public void CloseMonitorForm()
        {
            // Skips a monitor window that is missing or already disposed.
            if (_MonitorForm != null && !_MonitorForm.IsDisposed)
            {
                _MonitorForm.Close();
            }
        }


        /// <summary>
        /// 显示日志读取
        /// </summary>
        public void ShowLogReaderForm()
        {
            // Same create-once pattern for the RTEX log reader. The context menu shows its item
            // only for RTEX cards.
            if (_RTEXLogReaderForm == null || _RTEXLogReaderForm.IsDisposed)
            {
                MotionControllerBase motionSelect = GetSelectedMotion();
                _RTEXLogReaderForm = new RTEXLogReaderForm(motionSelect);
            }
            if (_RTEXLogReaderForm.WindowState == FormWindowState.Minimized)
            {
                _RTEXLogReaderForm.WindowState = FormWindowState.Normal;
            }
            _RTEXLogReaderForm.Show();
            _RTEXLogReaderForm.Activate();
        }

        /// <summary>
        /// 关闭日志读取
        /// </summary>
        public void CloseLogReaderForm()
        {
            // Skips a log reader that is missing or already disposed.
            if (_RTEXLogReaderForm != null && !_RTEXLogReaderForm.IsDisposed)
            {
                _RTEXLogReaderForm.Close();
            }
        }

        #endregion

        #region 函数调用

        /// <summary>
        /// 开始运行位置曲线
        /// </summary>
        /// <param name="motion">运动对象</param>
        public void StartCurvePosition(MotionControllerBase motion)
        {
            // Start and Stop act only on a live curve window and never create one.
            // ShowCurvePositionForm has to run first for a Start to have any effect.
            if (_CurvePositionForm != null && !_CurvePositionForm.IsDisposed)
            {
                // The card is set again just before Start, so the curve tracks the card passed
                // here even if the window was shown for another card.
                _CurvePositionForm.Motion = motion;
                _CurvePositionForm.Start();
            }
        }

        /// <summary>
        /// 停止运行位置曲线
        /// </summary>
        public void StopCurvePosition()
        {
            // Does nothing when the position window is missing or disposed.
            if (_CurvePositionForm != null && !_CurvePositionForm.IsDisposed)
            {
                _CurvePositionForm.Stop();
            }
        }

        /// <summary>
        /// 开始运行速度曲线
        /// </summary>
        /// <param name="motion">运动对象</param>
        public void StartCurveSpeed(MotionControllerBase motion)
        {
            // Same rule as StartCurvePosition: a live speed window is required, and the card is
            // reassigned before Start.
            if (_CurveSpeedForm != null && !_CurveSpeedForm.IsDisposed)
            {
                _CurveSpeedForm.Motion = motion;
                _CurveSpeedForm.Start();
            }
        }

        /// <summary>
        /// 停止运行速度曲线
        /// </summary>
        public void StopCurveSpeed()
        {
            if (_CurveSpeedForm != null && !_CurveSpeedForm.IsDisposed)
            {
                _CurveSpeedForm.Stop();
            }
        }

        /// <summary>
        /// 开始运行轨迹曲线
        /// </summary>
        /// <param name="motion">运动对象</param>
        public void StartCurvePath(MotionControllerBase motion)
        {
            // A live path window is required, and the card is reassigned before Start.
            if (_CurvePathForm != null && !_CurvePathForm.IsDisposed)
            {
                _CurvePathForm.Motion = motion;
                _CurvePathForm.Start();
            }
        }

        /// <summary>
        /// 停止运行轨迹曲线
        /// </summary>
        public void StopCurvePath()
        {
            if (_CurvePathForm != null && !_CurvePathForm.IsDisposed)
            {
                _CurvePathForm.Stop();
            }
        }

        /// <summary>
        /// 开始分析轨迹文件
        /// </summary>
        /// <param name="motion">运动对象</param>
        public void StartTraceFile(MotionControllerBase motion)
        {
            // A live trace window is required. The card is reassigned, then analysis starts.
            if (_TraceFileForm != null && !_TraceFileForm.IsDisposed)
            {
                _TraceFileForm.Motion = motion;
                _TraceFileForm.Start();
            }
        }

        /// <summary>
        /// 停止分析轨迹文件
        /// </summary>
        public void StopTraceFile()
        {
            if (_TraceFileForm != null && !_TraceFileForm.IsDisposed)
            {
                _TraceFileForm.Stop();
            }
        }

        #endregion

        /// <summary>
        /// 总线配置点击
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void button_busconfig_Click(object sender, EventArgs e)
        {
            // RTEX cards open the RTEX config window. Every other case, including no selection,
            // opens the EtherCAT config window.
            MotionControllerBase motionSelect = GetSelectedMotion();
            if (motionSelect != null && motionSelect.RTEXFeature.Enabled)
            {
                ShowRTEXConfigForm();
            }
            else
            {
                ShowEtherCATConfigForm();
            }
        }

        /// <summary>
        /// 运动测试点击
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void button_motiontest_Click(object sender, EventArgs e)
        {
            ShowMotionTestForm();
        }

        /// <summary>
        /// 参数设置点击
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void button_param_Click(object sender, EventArgs e)
        {
            ShowParamSetForm();
        }

        /// <summary>
        /// 状态监视点击
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void button_state_Click(object sender, EventArgs e)
        {
            ShowStateForm();
        }

        /// <summary>
        /// 其他菜单打开
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripDropDownButton_other_DropDownOpening(object sender, EventArgs e)
        {
            // Item visibility is worked out again each time the menu opens, from the card selected
            // at that moment.
            MotionControllerBase motionSelect = GetSelectedMotion();

            // The check mark reflects whether a live output window exists, because the user can
            // also close that window directly.
            if (_OutputForm != null && !_OutputForm.IsDisposed)
            {
                toolStripMenuItem_output.Checked = true;
            }
            else
            {
                toolStripMenuItem_output.Checked = false;
            }

            if (motionSelect != null)
            {
                // The debug item is shown only for EtherCAT cards.
                if (motionSelect.EtherCATFeature.Enabled)
                {
                    toolStripMenuItem_debug.Visible = true;
                }
                else
                {
                    toolStripMenuItem_simulate.Visible = false;
                    toolStripMenuItem_debug.Visible = false;
                }
                // This assignment overrides the simulate visibility set in the else branch above.
                // Simulation is offered for EtherCAT or RTEX cards.
                toolStripMenuItem_simulate.Visible = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
                // The item text depends on the card's current mode: leave simulation when it is
                // on, enter it when it is off.
                if (motionSelect.SystemFeature.SimulateMode)
                {
                    toolStripMenuItem_simulate.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_9", "退出仿真模式");
                }
                else
                {
                    toolStripMenuItem_simulate.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_10", "进入仿真模式");
                }
                // Warm and original reset are shown only for bus cards. Cold reset is not touched
                // here and keeps its current visibility.
                toolStripMenuItem_warmreset.Visible = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
                toolStripMenuItem_orginreset.Visible = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
            }
            else
            {
                // With no card selected, only the simulate item is hidden. The other items keep
                // the visibility they had the last time the menu opened.
                toolStripMenuItem_simulate.Visible = false;
            }
        }

        /// <summary>
        /// 显示消息输出
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_output_Click(object sender, EventArgs e)
        {
            // The check state flips before anything else. A checked result opens the output
            // window, and an unchecked result closes a live one.
            toolStripMenuItem_output.Checked = !toolStripMenuItem_output.Checked;
            if (toolStripMenuItem_output.Checked)
            {
                ShowOutputForm();
            }
            else
            {
                if (_OutputForm != null && !_OutputForm.IsDisposed)
                {
                    _OutputForm.Close();
                }
            }
        }

        /// <summary>
        /// 帮助按钮
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void button_help_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// 固件升级窗口
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_firmupdate_Click(object sender, EventArgs e)
        {
            ShowFirmwareUpdateForm();
        }

        /// <summary>
        /// 信息查询窗口
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_info_Click(object sender, EventArgs e)
        {
            ShowInfoForm();
        }

        /// <summary>
        /// 切换仿真模式
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_simulate_Click(object sender, EventArgs e)
        {
            // pre holds the mode from before the toggle and decides the follow-up step below.
            MotionControllerBase motionSelect = GetSelectedMotion();
            bool pre = motionSelect.SystemFeature.SimulateMode;
            // EtherCAT takes precedence. A card with neither bus sends no command, but still
            // reaches the follow-up step below.
            if (motionSelect.EtherCATFeature.Enabled)
            {
                motionSelect.EtherCATSetSimulateMode(!motionSelect.SystemFeature.SimulateMode);
            }
            else if (motionSelect.RTEXFeature.Enabled)
            {
                motionSelect.RTEXSetSimulateMode(!motionSelect.SystemFeature.SimulateMode);
            }
            // Leaving simulation, when pre is true, triggers a full warm reset with no extra
            // prompt. Entering it only redraws the list, so the simulation suffix appears.
            if (pre)
            {
                WarmResetController();
            }
            else
            {
                RefreshListViewDev();
            }
        }

        /// <summary>
        /// DEBUG信息
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_debug_Click(object sender, EventArgs e)
        {
            ShowDebugForm();
        }

        /// <summary>
        /// 错误码查询窗口
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_errorcode_Click(object sender, EventArgs e)
        {
            ShowErrorCodeFindForm();
        }

        /// <summary>
        /// 系统设置
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_set_Click(object sender, EventArgs e)
        {
            // System settings open as a modal dialog, with a new instance on each click.
            SetForm f = new SetForm();
            f.ShowDialog();
        }

        /// <summary>
        /// 热复位
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_warmreset_Click(object sender, EventArgs e)
        {
            // If the user declines, the method returns before any window is closed or polling is
            // stopped.
            if (!MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_11", "是否热复位选择的硬件?"))) return;

            WarmResetController();
        }

        /// <summary>
        /// 冷复位
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_coldreset_Click(object sender, EventArgs e)
        {
            // The cold reset is confirmed first. A non-EtherCAT cold reset acts on every card
            // through the manager.
            if (!MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_12", "是否冷复位所有硬件?"))) return;

            ColdResetController();
        }

        /// <summary>
        /// 菜单打开事件
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            // Uses the same rules as the drop-down menu, and also covers the monitor and
            // log-reader items, which only the context menu has.
            MotionControllerBase motionSelect = GetSelectedMotion();
            if (motionSelect != null)
            {
                if (motionSelect.EtherCATFeature.Enabled)
                {
                    toolStripMenuItem_debug1.Visible = true;
                }
                else
                {
                    toolStripMenuItem_simulate1.Visible = false;
                    toolStripMenuItem_monitor.Visible = false;
                    toolStripMenuItem_debug1.Visible = false;
                }
                // These two assignments override the values set in the else branch above. Monitor
                // and simulate are shown for EtherCAT or RTEX cards.
                toolStripMenuItem_monitor.Visible = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
                toolStripMenuItem_simulate1.Visible = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
                if (motionSelect.SystemFeature.SimulateMode)
                {
                    toolStripMenuItem_simulate1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_9", "退出仿真模式");
                }
                else
                {
                    toolStripMenuItem_simulate1.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_10", "进入仿真模式");
                }
                toolStripMenuItem_warmreset1.Visible = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
                // The log reader is offered only for RTEX cards.
                toolStripMenuItem_logreader.Visible = motionSelect.RTEXFeature.Enabled;
                toolStripMenuItem_orginreset1.Visible = motionSelect.EtherCATFeature.Enabled || motionSelect.RTEXFeature.Enabled;
            }
            else
            {
                // With no card selected, only the simulate item is hidden. The other items keep
                // their earlier visibility.
                toolStripMenuItem_simulate1.Visible = false;
            }
        }

        /// <summary>
        /// 信息查询
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_info1_Click(object sender, EventArgs e)
        {
            ShowInfoForm();
        }

        /// <summary>
        /// 固件升级
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_firmupdate1_Click(object sender, EventArgs e)
        {
            ShowFirmwareUpdateForm();
        }

        /// <summary>
        /// 冷复位
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_coldreset1_Click(object sender, EventArgs e)
        {
            if (!MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_12", "是否冷复位所有硬件?"))) return;

            ColdResetController();
        }

        /// <summary>
        /// 热复位
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_warmreset1_Click(object sender, EventArgs e)
        {
            if (!MessageBoxEx.ShowSystemQuestion(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_11", "是否热复位选择的硬件?"))) return;

            WarmResetController();
        }

        /// <summary>
        /// 切换仿真模式
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_simulate1_Click(object sender, EventArgs e)
        {
            // Same toggle as the drop-down item. pre keeps the mode from before the command.
            MotionControllerBase motionSelect = GetSelectedMotion();
            bool pre = motionSelect.SystemFeature.SimulateMode;
            if (motionSelect.EtherCATFeature.Enabled)
            {
                motionSelect.EtherCATSetSimulateMode(!motionSelect.SystemFeature.SimulateMode);
            }
            else if (motionSelect.RTEXFeature.Enabled)
            {
                motionSelect.RTEXSetSimulateMode(!motionSelect.SystemFeature.SimulateMode);
            }
            // Leaving simulation warm-resets the card without a prompt. Entering it only relabels
            // the list item.
            if (pre)
            {
                WarmResetController();
            }
            else
            {
                RefreshListViewDev();
            }
        }

        /// <summary>
        /// DEBUG信息窗口
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_debug1_Click(object sender, EventArgs e)
        {
            ShowDebugForm();
        }

        /// <summary>
        /// 监视窗口
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_monitor_Click(object sender, EventArgs e)
        {
            ShowMonitorForm();
        }

        /// <summary>
        /// 日志窗口
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripMenuItem_logreader_Click(object sender, EventArgs e)
        {
            ShowLogReaderForm();
        }

        /// <summary>
        /// CAN配置点击事件
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripStatusLabel_canstate_Click(object sender, EventArgs e)
        {
            // Does nothing when no card is selected. A card without CAN support gets an error
            // message instead of the dialog.
            MotionControllerBase motion = GetSelectedMotion();
            if (motion == null) return;
            if (!motion.CANFeature.Enabled)
            {
                MessageBoxEx.ShowErrorMessage(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_13", "该型号控制器不支持CAN扩展功能!"));
                return;
            }
            // The CAN state dialog is modal and bound to the selected card.
            MotionSetCANStateForm form = new MotionSetCANStateForm(motion);
            DialogResult result = form.ShowDialog();
            if (result == DialogResult.OK)
            {

            }
        }

        /// <summary>
        /// 总线错误码点击事件
        /// </summary>
        /// <param name="sender">事件源</param>
        /// <param name="e">事件参数</param>
        private void toolStripStatusLabel_bus_errorcode_Click(object sender, EventArgs e)
        {
            // Reads the code that the status label holds instead of querying the card again.
            MotionControllerBase motion = GetSelectedMotion();
            if (motion == null) return;
            // The Tag is written only by RefreshBusState and by the poller's initial reset, both
            // times as a boxed int, so the cast below matches. A null Tag means polling has not
            // run yet.
            if (toolStripStatusLabel_bus_errorcode.Tag == null) return;
            int errorCode = (int)toolStripStatusLabel_bus_errorcode.Tag;

            // Code 0 means the bus is normal, so no dialog is shown.
            if (errorCode == 0) return;
            // The code is shown as at least four hex digits. 26 becomes 001A, and 70000 becomes
            // 11170. The card supplies the description text.
            string errorstr = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_14", "错误码:0x{0}\r\n{1}"), errorCode.ToString("X4"),
                motion.BusGetErrorCodeDescription(errorCode)
                );

            // The dialog receives the formatted text and the card before its bus type is chosen.
            MotionBusErrorCodeForm dlg = new MotionBusErrorCodeForm();
            dlg.ErrorString = errorstr;
            dlg.Motion = motion;
            // EtherCAT is checked first. A card with neither flag leaves BusType unset here.
            if (motion.EtherCATFeature.Enabled)
            {
                dlg.BusType = BusTypes.EtherCAT;
            }
            else if (motion.RTEXFeature.Enabled)
            {
                dlg.BusType = BusTypes.RTEX;
            }
            // Port 0 matches the only port that the poller queries.
            dlg.BusPort = 0;
            dlg.ShowDialog();
        }

        #region 自动刷新
        /// <summary>
        /// 是否自动刷新
        /// </summary>
        bool _IsAutoRefresh = false;

        /// <summary>
        /// 自动刷新结束
        /// </summary>
        bool _IsAutoRefreshEnd = true;

        /// <summary>
        /// 自动刷新线程
        /// </summary>
        Thread _AutoRefreshThread = null;

        /// <summary>
        /// 运行自动刷新
        /// </summary>
        void RunAutoRefresh()
        {
            // The flag stops a second poller from starting while one is marked as running.
            // StopAutoRefresh only clears the flag, so the old thread leaves at its next loop
            // check.
            if (_IsAutoRefresh) return;
            _IsAutoRefresh = true;
            _IsAutoRefreshEnd = false;
            // When AutoRefreshHandler returns, the thread clears both flags itself.
            _AutoRefreshThread = new Thread(new ThreadStart(() =>
            {
                AutoRefreshHandler();
                _IsAutoRefresh = false;
                _IsAutoRefreshEnd = true;
            }));
            // A background thread, so it does not keep the process alive after the main window has
            // closed.
            _AutoRefreshThread.IsBackground = true;
            _AutoRefreshThread.Start();
        }

        /// <summary>
        /// 停止自动刷新
        /// </summary>
        void StopAutoRefresh()
        {
            // Does not wait for the thread. The loop sees the cleared flag after its current pass,
            // which can include up to one second of sleep.
            _IsAutoRefresh = false;
        }

        /// <summary>
        /// 刷新工作
        /// </summary>
        void AutoRefreshHandler()
        {
            // Starts from a disconnected CAN state and bus code 0, the same values the Invoke
            // below writes to the labels. Only later differences then cause label updates.
            CANStates lastcan = CANStates.NoConnect;
            int lastBusErrorCode = 0;
            try
            {
                // Resets both status labels on the UI thread before the loop starts, so output
                // from a previous card or run is cleared.
                this.Invoke(new MethodInvoker(() =>
                {
                    toolStripStatusLabel_canstate.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_15", "CAN已断开");
                    toolStripStatusLabel_canstate.Image = Evmenex.DMCMotion.Forms.Properties.Resources.led_gray;
                    toolStripStatusLabel_canstate.ToolTipText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_16", "CAN通讯已断开");

                    toolStripStatusLabel_bus_errorcode.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_17", "总线正常.");
                    toolStripStatusLabel_bus_errorcode.ForeColor = Color.Black;
                    toolStripStatusLabel_bus_errorcode.IsLink = false;
                    // Tag 0 makes the label's click handler return without showing a dialog.
                    toolStripStatusLabel_bus_errorcode.Tag = lastBusErrorCode;
                }));
            }
            catch (Exception)
            {

            }
            // Runs until StopAutoRefresh clears the flag. Each pass handles one card and then
            // sleeps for one second.
            while (_IsAutoRefresh)
            {
                MotionControllerBase motion = null;
                try
                {
                    // The selection is read through Invoke, because GetSelectedMotion reads the
                    // list view and updates _LastSeletedIndex, and both belong to the UI thread.
                    this.Invoke(new MethodInvoker(() =>
                    {
                        motion = GetSelectedMotion();
                    }));
                }
                catch (Exception)
                {

                }
                // When there is no card or the card is disconnected, the loop waits a second and
                // checks again, leaving the labels as they are.
                if (motion == null || !motion.IsConnected)
                {
                    Thread.Sleep(1000);
                    continue;
                }

                // ERR is the starting value, so the CAN branch always sees the result of its own
                // query.
                MotionControllerResult mr = MotionControllerResult.ERR;
                //CAN
                if (motion.CANFeature.Enabled)
                {
                    try
                    {
                        // The CAN label is made visible on every pass while the card supports CAN,
                        // because an earlier card without CAN may have hidden it.
                        this.Invoke(new MethodInvoker(() =>
                        {
                            toolStripStatusLabel_canstate.Visible = true;
                        }));
                    }
                    catch (Exception)
                    {
                    }
                    // num receives the CAN node count, which is shown in the tooltip of the
                    // connected state.
                    int num = 0;
                    CANStates state = CANStates.NoConnect;
                    // The query fills num and state by reference. mr records whether the read
                    // succeeded.
                    mr = motion.CANGetState(ref num, ref state);

                    // The label changes only when the state differs from the last one seen.
                    // Example: NoConnect followed by Norm switches to the green lamp with the node
                    // count, while a repeated Norm changes nothing. The state is compared even
                    // when the read failed, and in that case the label shows the unknown text.
                    if (state != lastcan)
                    {
                        lastcan = state;
                        try
                        {
                            this.Invoke(new MethodInvoker(() =>
                            {
                                toolStripStatusLabel_canstate.Visible = true;
                                // Only a successful read selects green, gray or red. A failed read
                                // uses the gray unknown state instead.
                                if (mr == MotionControllerResult.OK)
                                {

                                    switch (state)
                                    {
                                        // Norm means connected: green lamp, and the tooltip
                                        // includes the node count.
                                        case CANStates.Norm:
                                            toolStripStatusLabel_canstate.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_18", "CAN已连接");
                                            toolStripStatusLabel_canstate.Image = Evmenex.DMCMotion.Forms.Properties.Resources.led_green;
                                            toolStripStatusLabel_canstate.ToolTipText = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_19", "CAN通讯已连接\r\nCAN节点数:{0}"), num);
                                            break;
                                        // Gray lamp with the disconnected texts, the same as the
                                        // initial reset.
                                        case CANStates.NoConnect:
                                            toolStripStatusLabel_canstate.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_15", "CAN已断开");
                                            toolStripStatusLabel_canstate.Image = Evmenex.DMCMotion.Forms.Properties.Resources.led_gray;
                                            toolStripStatusLabel_canstate.ToolTipText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_16", "CAN通讯已断开");
                                            break;
                                        // Fault shows the red lamp and the fault texts.
                                        case CANStates.Fault:
                                            toolStripStatusLabel_canstate.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_20", "CAN异常");
                                            toolStripStatusLabel_canstate.Image = Evmenex.DMCMotion.Forms.Properties.Resources.led_red;
                                            toolStripStatusLabel_canstate.ToolTipText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_21", "CAN通讯异常");
                                            break;
                                    }
                                }
                                else
                                {
                                    // A failed read that changed the state shows the gray lamp
                                    // with the unknown texts.
                                    toolStripStatusLabel_canstate.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_22", "CAN未知");
                                    toolStripStatusLabel_canstate.Image = Evmenex.DMCMotion.Forms.Properties.Resources.led_gray;
                                    toolStripStatusLabel_canstate.ToolTipText = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_23", "CAN通讯未知");
                                }
                            }));
                        }
                        catch (Exception)
                        {

                        }
                    }
                }
                else
                {
                    try
                    {
                        // The CAN label is hidden for cards without CAN support.
                        this.Invoke(new MethodInvoker(() =>
                        {
                            toolStripStatusLabel_canstate.Visible = false;
                        }));
                    }
                    catch (Exception)
                    {

                    }
                }

                //BUS错误码
                if (motion.EtherCATFeature.Enabled)
                {
                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            // The bus label is made visible on each pass for EtherCAT cards.
                            toolStripStatusLabel_bus_errorcode.Visible = true;
                        }));
                    }
                    catch (Exception)
                    {

                    }
                    int errorCode = 0;
                    // Only port 0 is read. lastBusErrorCode is shared between the EtherCAT and
                    // RTEX branches and between selected cards.
                    mr = motion.EtherCATGetErrorCode(0, ref errorCode);
                    if (mr == MotionControllerResult.OK)
                    {
                        // Only a successful read with a new code repaints the label. A failed read
                        // leaves the label unchanged.
                        if (lastBusErrorCode != errorCode)
                        {
                            lastBusErrorCode = errorCode;
                            // The label prefix names EtherCAT port 0. Example: a code of 0x0100
                            // shows red text ending in 0x0100, and the Tag holds 256.
                            RefreshBusState(toolStripStatusLabel_bus_errorcode, "EtherCAT_0", lastBusErrorCode);
                        }
                    }
                }
                if (motion.RTEXFeature.Enabled)
                {
                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            toolStripStatusLabel_bus_errorcode.Visible = true;
                        }));
                    }
                    catch (Exception)
                    {

                    }
                    int errorCode = 0;
                    // RTEX port 0 is read on the same terms as EtherCAT, with a new value only
                    // after a successful call.
                    mr = motion.RTEXGetErrorCode(0, ref errorCode);
                    if (mr == MotionControllerResult.OK)
                    {
                        if (lastBusErrorCode != errorCode)
                        {
                            lastBusErrorCode = errorCode;
                            // Same repaint rule as EtherCAT, with the RTEX port-0 prefix.
                            RefreshBusState(toolStripStatusLabel_bus_errorcode, "RTEX_0", lastBusErrorCode);
                        }
                    }
                }

                // A card with neither bus hides the bus label. The stored last code is not reset
                // here.
                if (!motion.EtherCATFeature.Enabled && !motion.RTEXFeature.Enabled)
                {
                    try
                    {
                        this.Invoke(new MethodInvoker(() =>
                        {
                            toolStripStatusLabel_bus_errorcode.Visible = false;
                        }));
                    }
                    catch (Exception)
                    {

                    }
                }

                // One-second polling interval between passes.
                Thread.Sleep(1000);
            }
        }

        /// <summary>
        /// 刷新总线状态
        /// </summary>
        /// <param name="label"></param>
        /// <param name="name"></param>
        /// <param name="errorcode"></param>
        void RefreshBusState(ToolStripStatusLabel label, string name, int errorcode)
        {
            // Called from the poller thread. Every label change happens inside Invoke. The Tag
            // carries the code so the click handler can read it later.
            try
            {
                this.Invoke(new MethodInvoker(() =>
                {
                    if (errorcode != 0)
                    {
                        // A non-zero code turns the label into a red link whose Tag holds the
                        // code. Example: name RTEX_0 with code 18 shows the text ending in 0x0012.
                        label.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_24", "{0}总线错误,错误代码:0x{1}"), name, errorcode.ToString("X4"));
                        label.ForeColor = Color.Red;
                        label.Tag = errorcode;
                        label.IsLink = true;
                        label.LinkColor = Color.Red;
                    }
                    else
                    {
                        // Code 0 restores black, non-link text and sets Tag 0, which the click
                        // handler ignores.
                        label.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MainForm_25", "{0}总线正常."), name);
                        label.ForeColor = Color.Black;
                        label.IsLink = false;
                        label.Tag = errorcode;
                    }
                }));
            }
            catch (Exception)
            {

            }
        }

        #endregion

        #region 和maui工程不兼容


        private void toolStripMenuItem_driver_Click(object sender, EventArgs e)
        {
            // The toolbar is disabled for the whole driver setup, so its buttons cannot be used
            // while the manager is closed.
            flowLayoutPanel1.Enabled = false;

            CloseAllForms();
            StopAutoRefresh();
            // Windows, polling and the manager are all shut down on the UI thread before the
            // worker starts.
            MotionControllerContext.Manager.Close();
            ThreadPool.QueueUserWorkItem((state) =>
            {

                // The worker pauses 1 s before and 1 s after MotionContext.SetupDriver.
                Thread.Sleep(1000);

                // Runs on the thread-pool thread, so the window keeps handling messages while the
                // driver is set up.
                MotionContext.SetupDriver();

                Thread.Sleep(1000);
                try
                {
                    this.Invoke(new MethodInvoker(() =>
                    {
                        flowLayoutPanel1.Enabled = true;
                        // RefreshCards then closes and initialises the manager again, rescans the
                        // cards and restarts polling.
                        RefreshCards();
                    }));
                }
                catch (Exception)
                {

                }
            });
        }

        #endregion

        #region Virsion 1.00.034 to 1.00.035

        private void toolStripMenuItem_language_Click(object sender, EventArgs e)
        {
            // The language dialog is modal, with a new instance on each click.
            MotionLanguageForm form = new MotionLanguageForm();
            form.ShowDialog();
        }

        #endregion

        #region Virsion 1.00.042 to 1.00.043

        /// <summary>
        /// Starts the original reset directly. Unlike the warm and cold reset items, it asks for no
        /// confirmation.
        /// </summary>
        private void toolStripMenuItem_orginreset1_Click(object sender, EventArgs e)
        {
            OriginalResetController();
        }

        /// <summary>
        /// The drop-down item starts the same original reset, also without a confirmation prompt.
        /// </summary>
        private void toolStripMenuItem_orginreset_Click(object sender, EventArgs e)
        {
            OriginalResetController();
        }
        #endregion


    }
}
