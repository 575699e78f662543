/*
 * Shows the analog inputs and outputs of one CAN node of a motion controller in two property
 * panels and sends user edits back to the controller. SetMotion and SetNodeId need to be called
 * before SetNum, because SetNum builds the ADData and DAData objects sized to the channel counts,
 * passes them and the current controller to the panels, and then reads values once. RefreshValue
 * reads AD modes, AD inputs and DA outputs a single time, and the panels' EditValueChanged
 * handlers pass edits to CANSetADMode or CANSetDAOutput. RunAutoRefresh starts a background thread
 * that polls only the AD input values, and StopAutoRefresh asks that thread to stop and waits for
 * it to finish.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Forms.Controls
{
    public class CANADDAPanel : UserControl
    {
        public CANADDAPanel()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Number of AD channels set by SetNum; it is the loop bound for every AD read and the
        /// length of the ADData arrays.
        /// </summary>
        int _InNum = 0;

        int _OutNum = 0;

        /// <summary>
        /// CAN node address used in every controller call; the polling loop skips reads while it is
        /// zero or negative.
        /// </summary>
        int _NodeId = 1;

        MotionControllerBase _Motion = null;

        ADData _ADData = null;

        DAData _DAData = null;

        Thread _AutoRefreshThread = null;

        /// <summary>
        /// True while the polling thread should keep running; StopAutoRefresh clears it to request
        /// an exit, and the thread clears it itself when it ends.
        /// </summary>
        bool _IsAutoRefresh = false;

        /// <summary>
        /// False from RunAutoRefresh until the thread body returns; StopAutoRefresh waits on this
        /// flag, not on the thread object.
        /// </summary>
        bool _IsAutoRefreshEnd = true;

        private SplitContainer splitContainer1;
        private GroupBox groupBox1;
        private MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
        private GroupBox groupBox2;
        private MotionControllerPropertySetPanel motionControllerPropertySetPanel2;

        public void SetMotion(MotionControllerBase motion)
        {
            _Motion = motion;
        }

        public void SetNodeId(int nodeid)
        {
            _NodeId = nodeid;
        }

        /// <summary>
        /// Builds a fresh editing object and column list for each panel, so the arrays always match
        /// the counts given here.
        /// </summary>
        public void SetNum(int innum, int outnum)
        {
            _InNum = innum;
            _OutNum = outnum;

            // One column per channel, e.g. innum = 3 gives the columns AD0, AD1 and AD2, matching
            // indexes 0 to 2 of the ADData arrays.
            _ADData = new ADData(_InNum);
            string[] kAdNames = new string[_InNum];
            for (int i = 0; i < kAdNames.Length; i++)
            {
                kAdNames[i] = string.Format("AD{0}", i);
            }
            motionControllerPropertySetPanel1.Motion = _Motion;
            motionControllerPropertySetPanel1.ColumnNames = kAdNames;
            motionControllerPropertySetPanel1.EditObject = _ADData;
            motionControllerPropertySetPanel1.RefreshUI();

            _DAData = new DAData(_OutNum);
            string[] kDaNames = new string[_OutNum];
            for (int i = 0; i < kDaNames.Length; i++)
            {
                kDaNames[i] = string.Format("DA{0}", i);
            }
            motionControllerPropertySetPanel2.Motion = _Motion;
            motionControllerPropertySetPanel2.ColumnNames = kDaNames;
            motionControllerPropertySetPanel2.EditObject = _DAData;
            motionControllerPropertySetPanel2.RefreshUI();

            RefreshValue();
        }

        public void RefreshValue()
        {
            if (_Motion == null)
                return;

            // kMode and ad are reused for every channel, but each store is guarded by
            // ResultSuccess, so a failed read leaves that channel's previous value in place.
            MotionControllerResult kResult = MotionControllerResult.ResultUnknown;
            ADModes kMode = ADModes.AD_V0_5V;
            double ad = 0.0f;
            for (int i = 0; i < _InNum; i++)
            {
                kResult = _Motion.CANGetADMode(_NodeId, i, ref kMode);
                if (kResult == MotionControllerResult.ResultSuccess)
                {
                    _ADData.Mode.SetValue(i, kMode);
                }

                kResult = _Motion.CANGetADInput(_NodeId, i, ref ad);
                if (kResult == MotionControllerResult.ResultSuccess)
                {
                    _ADData.Value.SetValue(i, ad);
                }
            }
            // The input panel is redrawn here; the output panel is redrawn after the DA values
            // are read.
            motionControllerPropertySetPanel1.RefreshValue();

            for (int i = 0; i < _OutNum; i++)
            {
                kResult = _Motion.CANGetDAOutput(_NodeId, i, ref ad);
                if (kResult == MotionControllerResult.ResultSuccess)
                {
                    _DAData.Value.SetValue(i, ad);
                }
            }
            motionControllerPropertySetPanel2.RefreshValue();
        }

        /// <summary>
        /// Only edits to the AD mode row reach the controller; the AD value row is read-only, and
        /// ValueIndex selects the channel.
        /// </summary>
        private void motionControllerPropertySetPanel1_EditValueChanged(object sender, EventArgs e)
        {
            if (_Motion == null)
                return;

            PropertyEditValueChangedEventArgs kArgs = e as PropertyEditValueChangedEventArgs;
            if (kArgs.Item == _ADData.Mode)
            {
                _Motion.CANSetADMode(_NodeId, kArgs.ValueIndex, (ADModes)kArgs.Value);
            }
        }

        /// <summary>
        /// Each edited DA cell becomes a CANSetDAOutput call for the channel at ValueIndex.
        /// </summary>
        private void motionControllerPropertySetPanel2_EditValueChanged(object sender, EventArgs e)
        {
            if (_Motion == null)
                return;

            PropertyEditValueChangedEventArgs kArgs = e as PropertyEditValueChangedEventArgs;
            if (kArgs.Item == _DAData.Value)
            {
                _Motion.CANSetDAOutput(_NodeId, kArgs.ValueIndex, (double)kArgs.Value);
            }
        }

        public void RunAutoRefresh()
        {
            // A second call while polling is active does nothing, so only one polling thread runs
            // at a time.
            if (_IsAutoRefresh)
                return;

            if (_Motion == null)
                return;

            _IsAutoRefresh = true;
            _IsAutoRefreshEnd = false;
            _AutoRefreshThread = new Thread(
                () =>
                {
                    // The thread waits 100 ms before its first poll.
                    Thread.Sleep(100);
                    RunAutoRefreshHandler();
                    // Resetting both flags after the loop lets RunAutoRefresh start a new thread
                    // and releases a caller waiting in StopAutoRefresh.
                    _IsAutoRefresh = false;
                    _IsAutoRefreshEnd = true;
                });
            // As a background thread it does not keep the process alive on exit.
            _AutoRefreshThread.IsBackground = true;
            _AutoRefreshThread.Start();
        }

        public void StopAutoRefresh()
        {
            _IsAutoRefresh = false;
            // The UI thread keeps processing messages while it waits, because the worker's Invoke
            // call cannot finish until the UI thread handles it. Blocking here without DoEvents
            // could leave both threads waiting on each other.
            while (!_IsAutoRefreshEnd)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }
        }

        void RunAutoRefreshHandler()
        {
            MethodInvoker refreshInvoker = null;
            while (_IsAutoRefresh)
            {
                // Also exits once the control is disposed, so the loop ends without a
                // StopAutoRefresh call.
                if (IsDisposed || !_IsAutoRefresh)
                {
                    break;
                }

                // While the manager is frozen, the loop sleeps and makes no controller calls.
                if (MotionControllerContext.Manager.IsFreeze)
                {
                    Thread.Sleep(100);
                    continue;
                }

                // If the controller is missing or disconnected, the loop waits 1 s before checking
                // again, instead of the usual 100 ms.
                MotionControllerBase kMoCt = _Motion;
                if (kMoCt == null || !kMoCt.IsConnected)
                {
                    Thread.Sleep(1000);
                    continue;
                }

                MotionControllerResult kResult = MotionControllerResult.ResultUnknown;
                double ad = 0.0f;
                // Reads happen only when the CAN state is OP. Only AD input values are polled; AD
                // modes and DA outputs change only through RefreshValue.
                if (_Motion.CANFeature.State == CANStates.OP && _NodeId > 0)
                {
                    for (int i = 0; i < _InNum; i++)
                    {
                        kResult = kMoCt.CANGetADInput(_NodeId, i, ref ad);
                        if (kResult == MotionControllerResult.ResultSuccess)
                        {
                            _ADData.Value.SetValue(i, ad);
                        }
                    }
                    try
                    {
                        // The delegate is created once and reused on every pass.
                        if (refreshInvoker == null)
                            refreshInvoker = () =>
                                     {
                                         motionControllerPropertySetPanel1.RefreshValue();
                                     };
                        // Invoke runs the redraw on the UI thread and blocks until it is done. Any
                        // exception it throws is ignored, so polling continues.
                        Invoke(refreshInvoker);
                    }
                    catch (Exception)
                    {
                    }
                }
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// Stores the AD data as two PropertyItems holding parallel arrays of length num: an
        /// editable ADModes array and a read-only array of double readings. The panel addresses
        /// both by channel index.
        /// </summary>
        private class ADData
        {
            int _Num = 0;

            PropertyItem _Mode = new PropertyItem();

            PropertyItem _Value = new PropertyItem();

            public ADData(int num)
            {
                _Num = num;

                _Mode.CategoryName = "";
                _Mode.DisplayName = "AD模式";
                _Mode.EditType = PropertyEditTypes.ADMode;
                _Mode.Value = new ADModes[_Num];
                _Mode.IsReadOnly = false;

                _Value.CategoryName = "";
                _Value.DisplayName = "当前值";
                _Value.EditType = PropertyEditTypes.Double;
                _Value.Value = new double[_Num];
                _Value.IsReadOnly = true;
            }

            public PropertyItem Mode
            {
                get { return _Mode; }
            }

            public PropertyItem Value
            {
                get { return _Value; }
            }
        }

        /// <summary>
        /// Stores one double array of length num for the DA outputs; the panel's edits to it go to
        /// the controller.
        /// </summary>
        private class DAData
        {
            int _Num = 0;

            PropertyItem _Value = new PropertyItem();

            public DAData(int num)
            {
                _Num = num;

                _Value.CategoryName = "";
                _Value.DisplayName = "输出电压";
                _Value.EditType = PropertyEditTypes.Double;
                _Value.Value = new double[_Num];
            }

            public PropertyItem Value
            {
                get { return _Value; }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Releases only the designer components; the polling loop checks IsDisposed on each
            // pass and leaves by itself.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.motionControllerPropertySetPanel2 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.groupBox1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.groupBox2);
            this.splitContainer1.Size = new System.Drawing.Size(730, 442);
            this.splitContainer1.SplitterDistance = 223;
            this.splitContainer1.TabIndex = 0;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.motionControllerPropertySetPanel1);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(730, 223);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "AD";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.motionControllerPropertySetPanel2);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox2.Location = new System.Drawing.Point(0, 0);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(730, 215);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "DA";
            // 
            // motionControllerPropertySetPanel1
            // 
            this.motionControllerPropertySetPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.motionControllerPropertySetPanel1.ColumnNames = null;
            this.motionControllerPropertySetPanel1.EditObject = null;
            this.motionControllerPropertySetPanel1.Location = new System.Drawing.Point(6, 20);
            this.motionControllerPropertySetPanel1.Motion = null;
            this.motionControllerPropertySetPanel1.Name = "motionControllerPropertySetPanel1";
            this.motionControllerPropertySetPanel1.Size = new System.Drawing.Size(718, 197);
            this.motionControllerPropertySetPanel1.TabIndex = 0;
            this.motionControllerPropertySetPanel1.EditValueChanged += new System.EventHandler(this.motionControllerPropertySetPanel1_EditValueChanged);
            // 
            // motionControllerPropertySetPanel2
            // 
            this.motionControllerPropertySetPanel2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.motionControllerPropertySetPanel2.ColumnNames = null;
            this.motionControllerPropertySetPanel2.EditObject = null;
            this.motionControllerPropertySetPanel2.Location = new System.Drawing.Point(6, 15);
            this.motionControllerPropertySetPanel2.Motion = null;
            this.motionControllerPropertySetPanel2.Name = "motionControllerPropertySetPanel2";
            this.motionControllerPropertySetPanel2.Size = new System.Drawing.Size(718, 194);
            this.motionControllerPropertySetPanel2.TabIndex = 0;
            this.motionControllerPropertySetPanel2.EditValueChanged += new System.EventHandler(this.motionControllerPropertySetPanel2_EditValueChanged);
            // 
            // CANADDAPanel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "CANADDAPanel";
            this.Size = new System.Drawing.Size(730, 442);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
