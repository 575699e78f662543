/*
 * Provides the base class for the tab pages of the motion test window. Each tab keeps the motion
 * controller it was built with, its parent test form, and flags for whether it is the active tab
 * and whether it has loaded. Code in the same assembly assigns ParentForm and IsCurrentTab and
 * calls InvokeTabLoad and InvokeTabClose, which forward to virtual hooks for subclasses to
 * override. The curve and trace helpers pass the work to the shared main form, reached through
 * MotionFormContext. The start helpers do nothing unless the controller exists and is connected,
 * while the stop helpers always run.
 */
using System.Windows.Forms;

using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 运动控制测试界面标签页基类。
    /// </summary>
    public class MotionTestTabFormBase : Form
    {
        #region 成员变量

        // 运动控制卡对象。
        private MotionControllerBase _Motion = null;

        // 父界面。
        private MotionTestForm _ParentForm = null;

        // 标识本标签页是否为当前活动页。
        private bool _IsCurrentTab = false;

        // 标识本标签页是否已加载。
        private bool _IsTabLoaded = false;

        #endregion // 成员变量

        #region 构造函数

        /// <summary>
        /// 初始化 MotionTestTabFormBase 类的新实例。
        /// </summary>
        /// <param name="motion">当前选择的运动控制卡对象。</param>
        protected MotionTestTabFormBase(MotionControllerBase motion)
        {
            // The parameterless constructor leaves this null, and StartCurve and StartTrace then
            // skip all their work.
            _Motion = motion;
        }

        /// <summary>
        /// 初始化 MotionTestTabFormBase 类的新实例。
        /// </summary>
        protected MotionTestTabFormBase()
        {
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
        /// 获取父窗口。
        /// </summary>
        public MainForm MainForm 
        {
            // The main form is read from the shared static context rather than from this tab's
            // owner, so every tab gets the same instance.
            get { return MotionFormContext.MainForm; }
        }

        /// <summary>
        /// 获取父界面。
        /// </summary>
        public MotionTestForm ParentForm
        {
            get { return _ParentForm; }
            // The setter is internal, so only this assembly assigns it. The Show helpers call
            // _ParentForm.Activate, so the parent form must be set before any of them run.
            internal set { _ParentForm = value; }
        }

        /// <summary>
        /// 获取一个值，标识本标签页是否为当前活动页。
        /// </summary>
        public bool IsCurrentTab
        {
            get { return _IsCurrentTab; }
            internal set
            {
                // The guard fires the hook only on a real change, so setting true twice in a row
                // calls OnCurrentTabChanged once.
                if (_IsCurrentTab != value)
                {
                    _IsCurrentTab = value;

                    // The hook runs after the field is updated, so an override that reads
                    // IsCurrentTab sees the new value.
                    OnCurrentTabChanged();
                }
            }
        }

        /// <summary>
        /// 获取一个值，标识本标签页是否已加载。
        /// </summary>
        public bool IsTabLoaded
        {
            // This only becomes true after OnTabLoad returns, and nothing in this class sets it
            // back to false.
            get { return _IsTabLoaded; }
        }

        /// <summary>
        /// 获取当前标签页的标题文本。
        /// 注意：返回空字符串表示采用基类的 Text 属性作为标签页的标题文本，返回非空表示使用该属性返回的值作为标题文本。
        /// </summary>
        public virtual string TabText
        {
            // An empty string here means the form's Text is used as the tab title, and an override
            // returns a non-empty title to replace it.
            get { return ""; }
        }

        #endregion // 属性

        #region 显示/关闭插补曲线界面

        /// <summary>
        /// 显示插补速度曲线显示界面。
        /// </summary>
        /// <param name="daenabled">标识是否需要显示DA曲线。</param>
        protected void ShowCurveSpeedForm(bool daenabled)
        {
            MotionFormContext.MainForm.ShowCurveSpeedForm(Motion, daenabled);
            // After the main form shows the curve window, focus goes back to the parent test form.
            _ParentForm.Activate();
        }

        /// <summary>
        /// 显示插补速度曲线显示界面。
        /// </summary>
        protected void ShowCurveSpeedForm()
        {
            ShowCurveSpeedForm(false);
        }

        /// <summary>
        /// 关闭插补速度曲线显示界面。
        /// </summary>
        protected void CloseCurveSpeedForm()
        {
            MotionFormContext.MainForm.CloseCurveSpeedForm();
        }

        /// <summary>
        /// 显示插补位置曲线显示界面。
        /// </summary>
        protected void ShowCurvePositionForm()
        {
            MotionFormContext.MainForm.ShowCurvePositionForm(Motion);
            _ParentForm.Activate();
        }

        /// <summary>
        /// 关闭插补位置曲线显示界面。
        /// </summary>
        protected void CloseCurvePositionForm()
        {
            MotionFormContext.MainForm.CloseCurvePositionForm();
        }

        /// <summary>
        /// 显示插补轨迹曲线显示界面。
        /// </summary>
        protected void ShowCurvePathForm()
        {
            MotionFormContext.MainForm.ShowCurvePathForm(Motion);
            _ParentForm.Activate();
        }

        /// <summary>
        /// 关闭插补轨迹曲线显示界面。
        /// </summary>
        protected void CloseCurvePathForm()
        {
            MotionFormContext.MainForm.CloseCurvePathForm();
        }

        /// <summary>
        /// 显示运动文件跟踪数据读取界面。
        /// </summary>
        protected void ShowTraceFileForm()
        {
            MotionFormContext.MainForm.ShowTraceFileForm(Motion);
            _ParentForm.Activate();
        }

        /// <summary>
        /// 关闭运动文件跟踪数据读取界面。
        /// </summary>
        protected void CloseTraceFileForm()
        {
            MotionFormContext.MainForm.CloseTraceFileForm();
        }

        /// <summary>
        /// 开始数据读取。
        /// </summary>
        protected void StartCurve()
        {
            // The field is copied to a local, so the null check and the calls below all use the
            // same reference.
            MotionControllerBase motion = _Motion;
            if (motion != null && motion.IsConnected)
            {
                // The readers start in a fixed order: position, speed, path, then trace file.
                MainForm.StartCurvePosition(motion);
                MainForm.StartCurveSpeed(motion);
                MainForm.StartCurvePath(motion);
                MainForm.StartTraceFile(motion);

                // After the readers start, the calling thread is blocked for 100 ms before this
                // method returns.
                System.Threading.Thread.Sleep(100);
            }
        }

        /// <summary>
        /// 开始数据读取。
        /// </summary>
        protected void StartTrace()
        {
            MotionControllerBase motion = _Motion;
            if (motion != null && motion.IsConnected)
            {
                MainForm.StartTraceFile(motion);

                System.Threading.Thread.Sleep(100);
            }
        }

        /// <summary>
        /// 停止数据读取。
        /// </summary>
        protected void StopCurve()
        {
            // The 100 ms wait comes before any reader is stopped, and unlike the start helpers
            // there is no connection check here.
            System.Threading.Thread.Sleep(100);

            MainForm.StopCurvePosition();
            MainForm.StopCurveSpeed();
            MainForm.StopCurvePath();
            MainForm.StopTraceFile();
        }

        /// <summary>
        /// 停止数据读取。
        /// </summary>
        protected void StopTrace()
        {
            System.Threading.Thread.Sleep(100);
            
            MainForm.StopTraceFile();
        }

        #endregion

        #region 属性变更方法

        /// <summary>
        /// 在 IsCurrentTab 属性值变更后调用。
        /// </summary>
        protected virtual void OnCurrentTabChanged() { }

        #endregion // 属性变更方法

        #region 界面加载、关闭事件方法

        /// <summary>
        /// 调用界面的加载方法。
        /// </summary>
        internal void InvokeTabLoad()
        {
            // The hook runs first and the flag is set only if it returns without throwing, so a
            // failed load leaves IsTabLoaded false.
            OnTabLoad();
            _IsTabLoaded = true;
        }

        /// <summary>
        /// 在界面被首次加载时调用。
        /// </summary>
        protected virtual void OnTabLoad() { }

        /// <summary>
        /// 调用界面的关闭方法。
        /// </summary>
        internal void InvokeTabClose()
        {
            // Closing does not reset IsTabLoaded, which stays true after this call.
            OnTabClose();
        }

        /// <summary>
        /// 在主窗口关闭时调用。
        /// </summary>
        protected virtual void OnTabClose() { }
        
        #endregion // 界面加载、关闭事件方法
    }
}
