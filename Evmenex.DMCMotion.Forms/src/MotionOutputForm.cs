/*
 * Collects messages in a log window made from a read-only rich text box. Messages come from static
 * events on MotionControllerContext and EtherCATContext and from calls to WriteMessage. Each one
 * is marshalled to the UI thread and written as a time-stamped line, black for messages and red
 * for errors. An error's value after '=' becomes a link, and clicking a link headed "err" opens
 * the error-code lookup dialog for the selected controller. The top-most flag, window size and a
 * shown flag are written back to MotionContext.Config. The text is trimmed from the top once it
 * passes a configured size.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.EtherCAT;

namespace Evmenex.DMCMotion.Forms
{
    public class MotionOutputForm : Form
    {
        #region win form
        private global::Evmenex.DMCMotion.Forms.Controls.RichTextBoxEx richTextBox1;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem toolStripMenuItem_clear;
        private ToolStripMenuItem toolStripMenuItem_selectall;
        private ToolStripMenuItem toolStripMenuItem_copy;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem toolStripMenuItem_topmost;
        private ToolStripMenuItem toolStripMenuItem_errorcode;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionOutputForm));
            this.richTextBox1 = new global::Evmenex.DMCMotion.Forms.Controls.RichTextBoxEx();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_selectall = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_copy = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_clear = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_topmost = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_errorcode = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();

            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.BackColor = System.Drawing.Color.White;
            this.richTextBox1.BorderStyle = BorderStyle.None;
            this.richTextBox1.ContextMenuStrip = this.contextMenuStrip1;
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.ReadOnly = true;
            this.richTextBox1.LinkClicked += new LinkClickedEventHandler(richTextBox1_LinkClicked);

            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_selectall,
            this.toolStripMenuItem_copy,
            this.toolStripSeparator1,
            this.toolStripMenuItem_clear,
            this.toolStripSeparator2,
            this.toolStripMenuItem_topmost,
            this.toolStripMenuItem_errorcode
            });

            this.contextMenuStrip1.Name = "contextMenuStrip1";

            resources.ApplyResources(this.toolStripMenuItem_selectall, "toolStripMenuItem_selectall");
            this.toolStripMenuItem_selectall.Name = "toolStripMenuItem_selectall";
            this.toolStripMenuItem_selectall.Click += new System.EventHandler(this.toolStripMenuItem_selectall_Click);

            resources.ApplyResources(this.toolStripMenuItem_copy, "toolStripMenuItem_copy");
            this.toolStripMenuItem_copy.Name = "toolStripMenuItem_copy";
            this.toolStripMenuItem_copy.Click += new System.EventHandler(this.toolStripMenuItem_copy_Click);

            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            this.toolStripSeparator1.Name = "toolStripSeparator1";

            resources.ApplyResources(this.toolStripMenuItem_clear, "toolStripMenuItem_clear");
            this.toolStripMenuItem_clear.Name = "toolStripMenuItem_clear";
            this.toolStripMenuItem_clear.Click += new System.EventHandler(this.toolStripMenuItem_clear_Click);

            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            this.toolStripSeparator2.Name = "toolStripSeparator2";

            resources.ApplyResources(this.toolStripMenuItem_topmost, "toolStripMenuItem_topmost");
            this.toolStripMenuItem_topmost.Name = "toolStripMenuItem_topmost";
            this.toolStripMenuItem_topmost.Click += new System.EventHandler(this.toolStripMenuItem_topmost_Click);

            resources.ApplyResources(this.toolStripMenuItem_errorcode, "toolStripMenuItem_errorcode");
            this.toolStripMenuItem_errorcode.Name = "toolStripMenuItem_errorcode";
            this.toolStripMenuItem_errorcode.Click += new System.EventHandler(this.toolStripMenuItem_errorcode_Click);
            
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.richTextBox1);
            this.Name = "MotionOutputForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MotionOutputForm_FormClosing);
            this.Load += new System.EventHandler(this.MotionOutputForm_Load);
            this.SizeChanged += new System.EventHandler(this.MotionOutputForm_SizeChanged);
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        #endregion

        public MotionOutputForm()
        {
            InitializeComponent();

            this.Icon = global::Evmenex.DMCMotion.Forms.Properties.Resources.LeadCNC;

            // Subscribed in the constructor, so messages arrive from construction on, before the
            // window is shown.
            MotionControllerContext.MessageOutput += new EventHandler(MotionControllerContext_MessageOutput);
            EtherCATContext.MessageOutput += new EventHandler(EtherCATContext_MessageOutput);
            EtherCATContext.ErrorOutput += new EventHandler(EtherCATContext_ErrorOutput);
            // Restores the saved top-most state and keeps the menu check mark in step with it.
            this.TopMost = MotionContext.Config.OutputFormTopMost;
            this.toolStripMenuItem_topmost.Checked = this.TopMost;
        }

        /// <summary>
        /// Event args of any other type are ignored; EtherCAT errors are written in red, while
        /// MessageOutput below writes in black.
        /// </summary>
        private void EtherCATContext_ErrorOutput(object sender, EventArgs e)
        {
            var ex = e as EtherCATContext.OutputEventArgs;
            if (ex != null)
            {
                WriteLine(ex.Message, true);
            }
        }

        private void EtherCATContext_MessageOutput(object sender, EventArgs e)
        {
            var ex = e as EtherCATContext.OutputEventArgs;
            if (ex != null)
            {
                WriteLine(ex.Message, false);
            }
        }

        /// <summary>
        /// The args carry their own IsError flag, which picks the colour.
        /// </summary>
        private void MotionControllerContext_MessageOutput(object sender, EventArgs e)
        {
            var ex = e as MessageOutputEventArgs;
            if (ex != null)
            {
                WriteLine(ex.Message, ex.IsError);
            }

        }

        private void MotionOutputForm_Load(object sender, EventArgs e)
        {
        }

        public void WriteMessage(string msg, bool iserror)
        {
            WriteLine(msg, iserror);
        }

        /// <summary>
        /// Null or empty messages are dropped. The work runs through Invoke, so any thread may call
        /// this. Any exception, including one from Invoke before the window handle exists or after
        /// disposal, is swallowed and that message is lost.
        /// </summary>
        private void WriteLine(string msg, bool iserror)
        {
            if (string.IsNullOrEmpty(msg))
                return;

            try
            {
                MethodInvoker mi = delegate
                        {
                            Color c = iserror ? Color.Red : Color.Black;

                            int i = this.richTextBox1.TextLength;

                            // A setting of zero or less falls back to 10, so the limit is 10 ×
                            // 1024 = 10240 characters.
                            int maxsize = MotionContext.Config.OutputMaxSizeK;
                            if (maxsize <= 0)
                                maxsize = 10;

                            if (i >= 1024 * maxsize)
                            {
                                // Replaces the first line and its line break (n + 1 characters)
                                // with one space; only one line is dropped per write, so the text
                                // can stay above the limit.
                                int n = richTextBox1.Lines[0].Length;
                                this.richTextBox1.SelectionStart = 0;
                                this.richTextBox1.SelectionLength = n + 1;
                                this.richTextBox1.SelectedText = " ";
                            }

                            // Read again because trimming changed the length; it marks where the
                            // new entry starts, for colouring.
                            i = this.richTextBox1.TextLength;
                            string txt;
                            if (!iserror)
                            {
                                // Gives, for example, "12:03:45  >> text"; the appended range is
                                // then selected and coloured.
                                txt = string.Format("{0} >> {1}", DateTime.Now.ToString("HH:mm:ss "), msg);
                                this.richTextBox1.AppendText(txt);
                                this.richTextBox1.SelectionStart = i;
                                this.richTextBox1.SelectionLength = this.richTextBox1.TextLength - i;
                                this.richTextBox1.SelectionColor = c;
                            }
                            else
                            {
                                // For "Axis fault = 12" the red part is "12:03:45  >> Axis fault =
                                // ". Then " 12 " is added as a link with target "err: 12". Text
                                // after a second '=' is dropped.
                                var vs = msg.Split(new char[] { '=' }, StringSplitOptions.RemoveEmptyEntries);
                                txt = string.Format("{0} >> {1} = ", DateTime.Now.ToString("HH:mm:ss "), vs[0].Trim());
                                this.richTextBox1.AppendText(txt);
                                this.richTextBox1.SelectionStart = i;
                                this.richTextBox1.SelectionLength = this.richTextBox1.TextLength - i;
                                this.richTextBox1.SelectionColor = c;
                                if (vs.Length > 1)
                                {
                                    WriteLink(" " + vs[1].Trim() + " ", string.Format("err:{0}", vs[1]));
                                }
                            }
                            // Each entry ends with CRLF, so Lines[0] above is always one whole
                            // entry.
                            this.richTextBox1.AppendText("\r\n");

                            // Collapses the selection at the end so the view follows the newest
                            // line.
                            this.richTextBox1.SelectionStart = this.richTextBox1.TextLength;
                            this.richTextBox1.SelectionLength = 0;
                            this.richTextBox1.ScrollToCaret();
                        };
                this.Invoke(mi);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Appends at the end with an empty selection so the link follows the red prefix.
        /// Backslashes in the target are doubled before InsertLink. It is only called inside
        /// WriteLine's UI-thread delegate.
        /// </summary>
        private void WriteLink(string txt, string link)
        {
            int i = this.richTextBox1.TextLength;
            this.richTextBox1.SelectionStart = i;
            this.richTextBox1.SelectionLength = 0;
            link = link.Replace(@"\", @"\\");
            this.richTextBox1.InsertLink(txt, link);
        }

        private void toolStripMenuItem_clear_Click(object sender, EventArgs e)
        {
            this.richTextBox1.Clear();
        }

        private void toolStripMenuItem_selectall_Click(object sender, EventArgs e)
        {
            this.richTextBox1.SelectAll();
        }

        private void toolStripMenuItem_copy_Click(object sender, EventArgs e)
        {
            this.richTextBox1.Copy();
        }

        /// <summary>
        /// Toggles the check mark, applies it, and saves it so the next window starts the same way.
        /// </summary>
        private void toolStripMenuItem_topmost_Click(object sender, EventArgs e)
        {
            this.toolStripMenuItem_topmost.Checked = !this.toolStripMenuItem_topmost.Checked;
            this.TopMost = this.toolStripMenuItem_topmost.Checked;

            MotionContext.Config.OutputFormTopMost = this.TopMost;
        }

        /// <summary>
        /// Only records that the window is no longer shown; the close itself goes ahead.
        /// </summary>
        private void MotionOutputForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            MotionContext.Config.OutputFormShow = false;
        }

        /// <summary>
        /// Zero-size and hidden states are skipped so they don't overwrite the saved size.
        /// </summary>
        private void MotionOutputForm_SizeChanged(object sender, EventArgs e)
        {
            if (this.Size.Width <= 0 || this.Size.Height <= 0)
                return;

            if (!Visible)
                return;

            MotionContext.Config.OutputFormWidth = this.Width;
            MotionContext.Config.OutputFormHeight = this.Height;
        }

        private void toolStripMenuItem_errorcode_Click(object sender, EventArgs e)
        {
            MotionFormContext.MainForm.ShowErrorCodeFindForm();
        }

        /// <summary>
        /// Expects link text with a '#' followed by "head:code". For example, "... #err: 12" gives
        /// the head "err" and the code " 12". Anything without both separators is ignored.
        /// </summary>
        private void richTextBox1_LinkClicked(object sender, LinkClickedEventArgs e)
        {
            var txt = e.LinkText;
            var vs = txt.Split(new char[] { '#' }, StringSplitOptions.RemoveEmptyEntries);
            if (vs.Length <= 1)
                return;
            var str = vs[1];
            vs = str.Split(new char[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
            if (vs.Length <= 1)
                return;
            var h = vs[0];
            var ecode = vs[1];
            
            if (h == "err")
            {
                // The code text is converted to an integer, and the lookup dialog opens modally
                // for the controller selected in the main form.
                var code = Convert.ToInt32(ecode);
                var form = new MotionErrorCodeFindForm(MotionFormContext.MainForm.GetSelectedMotion(), code);
                form.ShowDialog();
            }
        }
    }
}
