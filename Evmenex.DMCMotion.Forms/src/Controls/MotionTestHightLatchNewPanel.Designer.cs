using System.Collections.Generic;
using System.Threading;

namespace Evmenex.DMCMotion.Forms.Controls
{
    partial class MotionTestHightLatchNewPanel
    {
        /// <summary> 
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        /// <summary> 
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionTestHightLatchNewPanel));
            this.panel1 = new System.Windows.Forms.Panel();
            this.button_reset = new System.Windows.Forms.Button();
            this.button_refresh = new System.Windows.Forms.Button();
            this.button_set = new System.Windows.Forms.Button();
            this.dataGridView2 = new System.Windows.Forms.DataGridView();
            this.motionControllerPropertySetPanel2 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.motionControllerPropertySetPanel1 = new Evmenex.DMCMotion.Forms.Controls.MotionControllerPropertySetPanel();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.button_reset);
            this.panel1.Controls.Add(this.button_refresh);
            this.panel1.Controls.Add(this.button_set);
            this.panel1.Name = "panel1";
            // 
            // button_reset
            // 
            resources.ApplyResources(this.button_reset, "button_reset");
            this.button_reset.Name = "button_reset";
            this.button_reset.UseVisualStyleBackColor = true;
            this.button_reset.Click += new System.EventHandler(this.button_reset_Click);
            // 
            // button_refresh
            // 
            resources.ApplyResources(this.button_refresh, "button_refresh");
            this.button_refresh.Name = "button_refresh";
            this.button_refresh.UseVisualStyleBackColor = true;
            this.button_refresh.Click += new System.EventHandler(this.button_refresh_Click);
            // 
            // button_set
            // 
            resources.ApplyResources(this.button_set, "button_set");
            this.button_set.Name = "button_set";
            this.button_set.UseVisualStyleBackColor = true;
            this.button_set.Click += new System.EventHandler(this.button_set_Click);
            // 
            // dataGridView2
            // 
            resources.ApplyResources(this.dataGridView2, "dataGridView2");
            this.dataGridView2.AllowUserToAddRows = false;
            this.dataGridView2.AllowUserToDeleteRows = false;
            this.dataGridView2.AllowUserToResizeColumns = false;
            this.dataGridView2.AllowUserToResizeRows = false;
            this.dataGridView2.BackgroundColor = System.Drawing.Color.White;
            this.dataGridView2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView2.MultiSelect = false;
            this.dataGridView2.Name = "dataGridView2";
            this.dataGridView2.ReadOnly = true;
            this.dataGridView2.RowHeadersVisible = false;
            this.dataGridView2.RowTemplate.Height = 23;
            // 
            // motionControllerPropertySetPanel2
            // 
            resources.ApplyResources(this.motionControllerPropertySetPanel2, "motionControllerPropertySetPanel2");
            this.motionControllerPropertySetPanel2.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel2.ColumnNames = null;
            this.motionControllerPropertySetPanel2.EditObject = null;
            this.motionControllerPropertySetPanel2.Motion = null;
            this.motionControllerPropertySetPanel2.Name = "motionControllerPropertySetPanel2";
            // 
            // motionControllerPropertySetPanel1
            // 
            resources.ApplyResources(this.motionControllerPropertySetPanel1, "motionControllerPropertySetPanel1");
            this.motionControllerPropertySetPanel1.ColumnMinWidth = 100;
            this.motionControllerPropertySetPanel1.ColumnNames = null;
            this.motionControllerPropertySetPanel1.EditObject = null;
            this.motionControllerPropertySetPanel1.Motion = null;
            this.motionControllerPropertySetPanel1.Name = "motionControllerPropertySetPanel1";
            // 
            // MotionTestHightLatchNewPanel
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.motionControllerPropertySetPanel2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.dataGridView2);
            this.Controls.Add(this.motionControllerPropertySetPanel1);
            this.Name = "MotionTestHightLatchNewPanel";
            this.Load += new System.EventHandler(this.MotionTestHightLatchNewPanel_Load);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// 锁存器数据,锁存方式等其他公共参数
        /// </summary>
        protected class LatchData
        {
            /// <summary>
            /// 构造函数
            /// </summary>
            public LatchData()
            {
                _LatchMode.CategoryName = "";
                _LatchMode.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_7", "锁存方式");
                _LatchMode.EditType = PropertyEditTypes.LatchMode;
                _LatchMode.Value = new Motions.LatchModes[1];

                _LatchLogic.CategoryName = "";
                _LatchLogic.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_8", "锁存触发方式");
                _LatchLogic.EditType = PropertyEditTypes.LatchLogicEx;
                _LatchLogic.Value = new Motions.LatchLogics[1];

                _LatchFitler.CategoryName = "";
                _LatchFitler.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_9", "锁存滤波时间(ms)");
                _LatchFitler.EditType = PropertyEditTypes.Double;
                _LatchFitler.Value = new double[1];
            }
            PropertyItem _LatchMode = new PropertyItem();
            /// <summary>
            /// 锁存方式
            /// </summary>
            public PropertyItem LatchMode
            {
                get { return _LatchMode; }
            }
            PropertyItem _LatchLogic = new PropertyItem();
            /// <summary>
            /// 锁存触发方式
            /// </summary>
            public PropertyItem LatchLogic
            {
                get { return _LatchLogic; }
            }
            PropertyItem _LatchFitler = new PropertyItem();
            /// <summary>
            /// 锁存滤波时间
            /// </summary>
            public PropertyItem LatchFitlter
            {
                get { return _LatchFitler; }
            }
        }
        /// <summary>
        /// 锁存位置源
        /// </summary>
        protected class AxisData
        {
            int _AxisNum = 0;
            /// <summary>
            /// 构造函数
            /// </summary>
            /// <param name="axisnum">轴个数</param>
            public AxisData(int axisnum)
            {
                _AxisNum = axisnum;
                _LatchSource.CategoryName = "";
                _LatchSource.DisplayName = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionTestHightLatchNewPanel_10", "锁存位置源");
                _LatchSource.EditType = PropertyEditTypes.PosSrc;
                _LatchSource.Value = new Motions.PositionSources[_AxisNum];
            }
            PropertyItem _LatchSource = new PropertyItem();
            /// <summary>
            /// 锁存位置源
            /// </summary>
            public PropertyItem LatchSource
            {
                get { return _LatchSource; }
            }
        }

        /// <summary>
        /// LTC索引
        /// </summary>
        int _LTC = 0;
        /// <summary>
        /// 使用的运动控制器
        /// </summary>
        Motions.MotionControllerBase _Motion = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button button_reset;
        private System.Windows.Forms.Button button_set;
        private System.Windows.Forms.DataGridView dataGridView2;
        Motions.LatchModes _Mode = Motions.LatchModes.ExitedLatch;
        LatchData _LatchData = null;
        AxisData _AxisData = null;
        MotionControllerPropertySetPanel motionControllerPropertySetPanel1;
        MotionControllerPropertySetPanel motionControllerPropertySetPanel2;

        protected class PosData
        {
            List<double> _Pos = new List<double>();

            public List<double> Pos
            {
                get { return _Pos; }
            }
            public void Clear()
            {
                _Pos.Clear();
            }
        }
        List<PosData> _PosData = null;
        System.Data.DataTable _Table = null;
        System.Windows.Forms.Button button_refresh;

        /// <summary>
        /// 锁存状态查询线程
        /// </summary>
        Thread _RunThread = null;
        /// <summary>
        /// 线程是否正在执行中
        /// </summary>
        bool _IsRunning = false;

        bool _IsReset = false;
    }
}
