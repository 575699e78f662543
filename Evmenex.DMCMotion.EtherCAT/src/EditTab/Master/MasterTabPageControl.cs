/*
 * Base class for master editor pages that holds the device being edited, the owning master tab and
 * the project explorer. The internal setters store them and read-only properties expose them.
 * SetDevice and SetExplorer are virtual so pages can refresh their content when the data arrives.
 */
using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Master
{
    /// <summary>
    /// 主站编辑页基类
    /// </summary>
    public class MasterTabPageControl : UserControl
    {
        private EcDevice _Device = null;
        private MasterTabControl _ParentTab = null;
        private ProjectExplorerControl _Explorer = null;

        /// <summary>
        /// 当前设备
        /// </summary>
        public EcDevice Device
        {
            get { return _Device; }
        }

        /// <summary>
        /// 所属的主站编辑控件
        /// </summary>
        public MasterTabControl ParentTab
        {
            get { return _ParentTab; }
        }

        public ProjectExplorerControl Explorer
        {
            get { return _Explorer; }
        }

        /// <summary>
        /// Overrides in the pages call this first, so Device is already set before they rebuild
        /// their views.
        /// </summary>
        internal virtual void SetDevice(EcDevice dev)
        {
            _Device = dev;
        }

        internal void SetParent(MasterTabControl parent)
        {
            _ParentTab = parent;
        }

        internal virtual void SetExplorer(ProjectExplorerControl exp)
        {
            _Explorer = exp;
        }
    }
}
