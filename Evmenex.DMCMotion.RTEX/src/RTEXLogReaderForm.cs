/*
 * Lets the user log the RTEX communication of a motion controller for one slave node, then view or
 * save what was captured. Loading the form fills the node and byte lists. START sends the
 * stop-condition settings, starts logging and queues a thread-pool worker that polls the log
 * state. STOP, or the end of that polling, resets the UI. SAVE LOG uploads every record to a text
 * file, and Check! shows one RX/TX snapshot. Every action returns early unless the controller
 * exists, is connected and, where a node is needed, a node is selected.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Evmenex.DMCMotion.RTEX;
using Evmenex.DMCMotion.Motions;
using System.Threading;
using System.IO;

namespace Evmenex.DMCMotion.RTEX
{
    public partial class RTEXLogReaderForm : Form
    {
        MotionControllerBase _Motion = null;
        /// <summary>
        /// Shared between the UI thread and the polling worker; clearing it is how either side ends
        /// the worker's loop.
        /// </summary>
        bool _IsStart=false;

        public RTEXLogReaderForm(MotionControllerBase motion)
        {
            InitializeComponent();

            _Motion = motion;
        }

        /// <summary>
        /// Rebuilds the node list as indices 0 to Slaves.Count-1 and tries to keep the earlier
        /// selection. With no earlier selection it asks for node 0; for example, with three slaves
        /// the list becomes 0, 1, 2 and 0 is selected.
        /// </summary>
        public void RefreshNode()
        {
            int n = 0;
            if (comboBox_nodeid.SelectedItem != null)
            {
                n = (int)comboBox_nodeid.SelectedItem;
            }

            comboBox_nodeid.Items.Clear();
            var cfg = RTEXContext.Config;
            for(int i=0;i<cfg.Device.Slaves.Count;i++)
            {
                comboBox_nodeid.Items.Add(i);
            }

            comboBox_nodeid.SelectedItem = n;
        }

        private void RTEXLogReaderForm_Load(object sender, EventArgs e)
        {
            RefreshNode();

            // Offers byte positions 0 to 31; the selected index is passed as the byte number of
            // the stop condition.
            for (int i = 0; i < 32; i++)
            {
                comboBox_byte.Items.Add(i);
            }
            comboBox_byte.SelectedIndex = 0;
        }

        private void button_start_Click(object sender, EventArgs e)
        {
            if (_Motion == null || !_Motion.IsConnected) return;
            if (comboBox_nodeid.SelectedItem == null) return;

            int nodeid = (int)comboBox_nodeid.SelectedItem;
            if (!_IsStart)
            {
                ushort maskdata, conditiondata, stopcount;
                // Parse errors in any of the three fields abort the start, so logging is neither
                // configured nor started; empty fields count as 0.
                try
                {
                    maskdata = (ushort)ToInt(textBox_maskdata.Text);
                    conditiondata = (ushort)ToInt(textBox_conditiondata.Text);
                    stopcount = (ushort)ToInt(textBox_stopcount.Text);
                }
                catch (FormatException) { return; }
                catch (OverflowException) { return; }
                catch (ArgumentException) { return; }

                // The stop condition is configured before RTEXStartLog, so this run uses the
                // settings currently in the form.
                _Motion.RTEXConfigAutoLog(checkBox_stopcondition.Checked, radioButton_send.Checked, (ushort)comboBox_byte.SelectedIndex, maskdata, conditiondata, stopcount);
                _Motion.RTEXStartLog(0, (ushort)nodeid);
                _IsStart = true;
                button_start.Text = "STOP";
                // Locks the stop-condition inputs while logging, so they match what was sent to
                // the controller.
                groupBox2.Enabled = false;

                // Polls every 100 ms while _IsStart is set. The loop also ends when the controller
                // reports state false or the query fails. It then clears _IsStart and restores the
                // button through Invoke.
                ThreadPool.QueueUserWorkItem((o) =>
                    {
                        bool state = false;
                        var rtn = MotionControllerResult.Fail;

                        while (_IsStart)
                        {
                            rtn = _Motion.RTEXGetLogState(0, ref state);
                            if (rtn == MotionControllerResult.Success)
                            {
                                if (state == false) break;
                                Thread.Sleep(100);
                            }
                            else
                            {
                                break;
                            }
                        }
                        _IsStart = false;

                        // Invoke can throw once the form is closed or disposed; that exception is
                        // ignored so the worker can finish quietly.
                        try
                        {
                            this.Invoke(new MethodInvoker(() =>
                            {
                                button_start.Text = "START";
                                groupBox2.Enabled = true;
                            }));
                        }
                        catch (Exception)
                        {
                        }
                    });
            }
            else
            {
                // Clearing _IsStart makes the worker exit on its next check; it then repeats the
                // same UI reset, which has no further effect.
                _Motion.RTEXStopLog(0);
                _IsStart = false;
                button_start.Text = "START";
                groupBox2.Enabled = true;
            }
        }

        /// <summary>
        /// Accepts decimal or 0x-prefixed hex, with either case of x and surrounding spaces. For
        /// example, " 0x1F " gives 31, "0x" gives 0 and "12" gives 12. Text that is not a valid
        /// number throws, and the START handler catches that.
        /// </summary>
        int ToInt(string txt)
        {
            if (string.IsNullOrEmpty(txt)) { return 0; }
            txt = txt.Trim();
            if (txt.StartsWith("0x", StringComparison.CurrentCultureIgnoreCase))
            {
                string str = txt.Substring(2, txt.Length - 2);
                if (str.Length <= 0) return 0;
                return Convert.ToInt32(str, 16);
            }
            else
            {
                return Convert.ToInt32(txt);
            }
        }

        private void button_savelog_Click(object sender, EventArgs e)
        {
            if (_Motion == null || !_Motion.IsConnected) return;

            SaveFileDialog d = new SaveFileDialog();
            d.Filter = "txt|*.txt";
            var rtn1 = d.ShowDialog();
            if (rtn1 != System.Windows.Forms.DialogResult.OK) return;

            var rtn2= MotionControllerResult.Fail;
            MotionControllerBase.RTEXLogDataCollection data = null;
            // The file is written only when the upload succeeds; otherwise the chosen file is left
            // untouched.
            rtn2 = _Motion.RTEXUploadLog(ref data);
            if (rtn2 == MotionControllerResult.Success)
            {
                StringBuilder line = new StringBuilder();
                for (int i = 0; i < data.Count; i++)
                {
                    var item = data[i];

                    // Each record becomes one line. For example, RX bytes 01 and A0 give "
                    // RX:01,A0," followed by the TX bytes in the same form.
                    line.Append(" RX:");
                    for (int k = 0; k < item.RX.Length; k++)
                    {
                        line.AppendFormat("{0},", item.RX[k].ToString("X2"));
                    }
                    line.Append(" TX:");
                    for (int k = 0; k < item.TX.Length; k++)
                    {
                        line.AppendFormat("{0},", item.TX[k].ToString("X2"));
                    }
                    line.AppendLine();
                }
                // FileMode.Create replaces any existing file at the chosen path.
                FileStream fs = File.Open(d.FileName, FileMode.Create, FileAccess.Write, FileShare.ReadWrite);
                StreamWriter sw = new StreamWriter(fs);
                sw.Write(line.ToString());
                sw.Close();
                fs.Close();
            }
        }

        private void button_check_Click(object sender, EventArgs e)
        {
            if (_Motion == null || !_Motion.IsConnected) return;
            if (comboBox_nodeid.SelectedItem == null) return;

            int nodeid = (int)comboBox_nodeid.SelectedItem;
            var rtn = MotionControllerResult.Fail;
            MotionControllerBase.RTEXLogDataItem data = null;
            // Reads a single log entry for the selected node.
            rtn = _Motion.RTEXGetLog(0, (ushort)nodeid, ref data);
            if (rtn == MotionControllerResult.Success)
            {
                // Only bytes 0 to 15 of each direction are shown, so the text boxes for bytes 16
                // to 31 keep their "--" text.
                textBox_RX_0.Text = data.RX[0].ToString("X2");
                textBox_RX_1.Text = data.RX[1].ToString("X2");
                textBox_RX_2.Text = data.RX[2].ToString("X2");
                textBox_RX_3.Text = data.RX[3].ToString("X2");
                textBox_RX_4.Text = data.RX[4].ToString("X2");
                textBox_RX_5.Text = data.RX[5].ToString("X2");
                textBox_RX_6.Text = data.RX[6].ToString("X2");
                textBox_RX_7.Text = data.RX[7].ToString("X2");
                textBox_RX_8.Text = data.RX[8].ToString("X2");
                textBox_RX_9.Text = data.RX[9].ToString("X2");
                textBox_RX_10.Text = data.RX[10].ToString("X2");
                textBox_RX_11.Text = data.RX[11].ToString("X2");
                textBox_RX_12.Text = data.RX[12].ToString("X2");
                textBox_RX_13.Text = data.RX[13].ToString("X2");
                textBox_RX_14.Text = data.RX[14].ToString("X2");
                textBox_RX_15.Text = data.RX[15].ToString("X2");

                textBox_TX_0.Text = data.TX[0].ToString("X2");
                textBox_TX_1.Text = data.TX[1].ToString("X2");
                textBox_TX_2.Text = data.TX[2].ToString("X2");
                textBox_TX_3.Text = data.TX[3].ToString("X2");
                textBox_TX_4.Text = data.TX[4].ToString("X2");
                textBox_TX_5.Text = data.TX[5].ToString("X2");
                textBox_TX_6.Text = data.TX[6].ToString("X2");
                textBox_TX_7.Text = data.TX[7].ToString("X2");
                textBox_TX_8.Text = data.TX[8].ToString("X2");
                textBox_TX_9.Text = data.TX[9].ToString("X2");
                textBox_TX_10.Text = data.TX[10].ToString("X2");
                textBox_TX_11.Text = data.TX[11].ToString("X2");
                textBox_TX_12.Text = data.TX[12].ToString("X2");
                textBox_TX_13.Text = data.TX[13].ToString("X2");
                textBox_TX_14.Text = data.TX[14].ToString("X2");
                textBox_TX_15.Text = data.TX[15].ToString("X2");
            }
        }
    }
}
