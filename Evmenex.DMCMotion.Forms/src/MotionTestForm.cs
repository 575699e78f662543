/*
 * Hosts the motion test pages as borderless child forms, one per tab page, and adds a page only
 * when the controller reports the feature that page tests. The _Tabs list and the tab pages are
 * filled in the same order, so a selected index maps straight to a page. Loading the form or
 * switching tabs runs UpdateCurrentTab, which marks one page current and loads it the first time
 * it is shown. On closing, every page is told to close and the shared gear config is saved.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 运动测试界面，以标签页承载各测试页。
    /// </summary>
    public class MotionTestForm : Form
    {
        #region 成员变量

        // 运动控制卡对象。
        private MotionControllerBase _Motion = null;

        // 龙门模式配置，由各测试页的龙门设置共用。
        private MotionTestGearEditForm.GearConfig _GearConfig = null;

        // 测试页列表，与标签页一一对应。
        private List<MotionTestTabFormBase> _Tabs = new List<MotionTestTabFormBase>();

        private TabControl tabControl1;

        #endregion // 成员变量

        #region 构造函数

        /// <summary>
        /// 初始化 MotionTestForm 类的新实例。
        /// </summary>
        /// <param name="motion">当前选择的运动控制卡对象。</param>
        public MotionTestForm(MotionControllerBase motion)
        {
            _Motion = motion;
            _GearConfig = MotionTestGearEditForm.GearConfig.Load();

            InitializeComponent();

            // Each tab form is built only when the card has the feature it tests.
            AddTab(new MotionTestSingleAxisForm(motion));
            // With no controller only the single-axis page is added, since every feature check
            // below reads motion.
            if (motion != null)
            {
                if (motion.LinerFeature.Enabled)
                {
                    AddTab(new MotionTestMutiAxisForm(motion));
                    AddTab(new MotionTestContinuousForm(motion));
                }
                if (motion.PVTFeature.Enabled)
                    AddTab(new MotionTestPVTForm(motion));
                if (motion.PWMFeature.Enabled)
                    AddTab(new MotionTestPWMForm(motion));
                if (motion.ADFeature.Enabled)
                    AddTab(new MotionTestADForm(motion));
                if (motion.LTCFeature.Enabled)
                {
                    // The extended latch page replaces the basic one, so at most one latch page is
                    // added.
                    if (motion.LTCFeature.LTCExEnabled)
                        AddTab(new MotionTestHighLatchExForm(motion));
                    else
                        AddTab(new MotionTestHighLatchForm(motion));
                }
                if (motion.HomeLatchFeature.Enabled)
                    AddTab(new MotionTestHomeLatchForm(motion));
                if (motion.CompareFeature.Enabled)
                    AddTab(new MotionTestSingleAxisCompareForm(motion));
                // Both flags must be set; the basic compare-H case adds no page.
                if (motion.CompareHFeature.Enabled && motion.CompareHFeature.CompareExEnabled)
                    AddTab(new MotionTestHighCompareExForm(motion));
            }
        }

        private void InitializeComponent()
        {
            this.tabControl1 = new TabControl();
            this.SuspendLayout();
            this.tabControl1.Dock = DockStyle.Fill;
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndexChanged += new EventHandler(this.tabControl1_SelectedIndexChanged);
            this.ClientSize = new Size(1024, 720);
            this.Controls.Add(this.tabControl1);
            this.Name = "MotionTestForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionTestForm_1", "运动测试");
            this.Load += new EventHandler(this.MotionTestForm_Load);
            this.FormClosing += new FormClosingEventHandler(this.MotionTestForm_FormClosing);
            this.ResumeLayout(false);
        }

        #endregion // 构造函数

        #region 属性

        /// <summary>
        /// 获取运动控制卡对象。
        /// </summary>
        public MotionControllerBase Motion
        {
            get { return _Motion; }
        }

        /// <summary>
        /// 获取龙门模式配置。
        /// </summary>
        public MotionTestGearEditForm.GearConfig GearConfig
        {
            get { return _GearConfig; }
        }

        /// <summary>
        /// 获取测试页列表。
        /// </summary>
        public IList<MotionTestTabFormBase> Tabs
        {
            get { return _Tabs.AsReadOnly(); }
        }

        /// <summary>
        /// 获取或设置当前测试页。
        /// </summary>
        public MotionTestTabFormBase CurrentTab
        {
            get
            {
                int i = tabControl1.SelectedIndex;
                // SelectedIndex is -1 when nothing is selected, for example before any page
                // exists, so null is returned then.
                return (i >= 0 && i < _Tabs.Count) ? _Tabs[i] : null;
            }
            set
            {
                // A null or foreign page gives -1 and the selection is left as it is.
                int i = _Tabs.IndexOf(value);
                if (i >= 0) tabControl1.SelectedIndex = i;
            }
        }

        #endregion // 属性

        #region 标签页

        /// <summary>
        /// 将测试页放入一个新的标签页。
        /// </summary>
        private void AddTab(MotionTestTabFormBase tab)
        {
            tab.ParentForm = this;
            // WinForms refuses to add a top-level form as a child control, so TopLevel must be
            // cleared before page.Controls.Add.
            tab.TopLevel = false;
            tab.FormBorderStyle = FormBorderStyle.None;
            tab.Dock = DockStyle.Fill;

            // Falls back to the form's Text when the page gives no TabText.
            TabPage page = new TabPage(string.IsNullOrEmpty(tab.TabText) ? tab.Text : tab.TabText);
            page.Controls.Add(tab);
            tabControl1.TabPages.Add(page);
            // Added right after its tab page so the list index and tab index stay equal.
            _Tabs.Add(tab);
            tab.Show();
        }

        /// <summary>
        /// 更新各测试页的活动状态，并在首次显示时加载测试页。
        /// </summary>
        private void UpdateCurrentTab()
        {
            MotionTestTabFormBase current = CurrentTab;
            foreach (MotionTestTabFormBase tab in _Tabs)
            {
                // Others are cleared before the current one is set, so at most one page is marked
                // current at a time.
                if (tab != current) tab.IsCurrentTab = false;
            }
            if (current == null) return;

            // Load work runs only while IsTabLoaded is false, and always before the page is marked
            // current.
            if (!current.IsTabLoaded)
            {
                current.InvokeTabLoad();
            }
            current.IsCurrentTab = true;
        }

        private void MotionTestForm_Load(object sender, EventArgs e)
        {
            UpdateCurrentTab();
        }

        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateCurrentTab();
        }

        private void MotionTestForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Every tab is told, loaded or not: some start work when first shown and check
            // IsTabLoaded themselves before saving.
            foreach (MotionTestTabFormBase tab in _Tabs)
            {
                tab.InvokeTabClose();
            }
            // Saved after every page has closed.
            _GearConfig.Save();
        }

        #endregion // 标签页
    }
}
