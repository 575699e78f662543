using System.Windows.Forms;
using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    /// <summary>
    /// 从站编辑页基类
    /// </summary>
    public class SlaveTabPageControl : UserControl
    {
        private EcSlave _Slave = null;

        /// <summary>
        /// 当前从站
        /// </summary>
        public EcSlave Slave
        {
            get { return _Slave; }
        }

        /// <summary>
        /// Stores the slave; pages call this first and then fill their controls.
        /// </summary>
        internal virtual void SetSlave(EcSlave slave)
        {
            _Slave = slave;
        }
    }
}
