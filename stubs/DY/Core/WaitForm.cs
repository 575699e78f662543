// Stand-in for the DY.Core library's wait window: a modal window that stays up while the work runs on a
// worker thread, and closes itself when the work is done.
using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace DY.Core.Forms
{
    public class WaitForm : Form
    {
        private readonly Action<object> _Work;

        private WaitForm(string text, Action<object> work)
        {
            _Work = work;
            Text = text;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            ControlBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(320, 60);
            Controls.Add(new Label { Text = text, Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter });
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            new Thread(() =>
            {
                try
                {
                    _Work(this);
                }
                finally
                {
                    BeginInvoke(new Action(Close));
                }
            }) { IsBackground = true }.Start();
        }

        public static void Wait(string text, Action<object> work)
        {
            using (WaitForm form = new WaitForm(text, work))
            {
                form.ShowDialog();
            }
        }
    }
}
