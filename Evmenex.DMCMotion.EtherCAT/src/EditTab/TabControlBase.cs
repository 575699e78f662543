/*
 * Base for the master and slave editor pages; it holds the ProjectExplorerControl passed to
 * SetExplorer, and Explorer stays null until that call.
 */
using System.Windows.Forms;

namespace Evmenex.DMCMotion.EtherCAT.EditTab
{
    /// <summary>
    /// 编辑控件基类(主站/从站)
    /// </summary>
    public class TabControlBase : UserControl
    {
        private ProjectExplorerControl _Explorer = null;

        /// <summary>
        /// 关联的工程浏览器
        /// </summary>
        public ProjectExplorerControl Explorer
        {
            get { return _Explorer; }
        }

        /// <summary>
        /// 关联Explorer
        /// </summary>
        internal virtual void SetExplorer(ProjectExplorerControl exp)
        {
            _Explorer = exp;
        }
    }
}
