/*
 * Hosts one tab page per slave view and passes the chosen slave to each of them.
 */
using System;
using System.Windows.Forms;

using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    public partial class SlaveTabControl : TabControlBase
    {
        /// <summary>
        /// Slave last passed to SetSlave; null until SetSlave is first called.
        /// </summary>
        private EcSlave _Slave = null;

        public EcSlave Slave
        {
            get
            {
                return _Slave;
            }
        }

        public SlaveTabControl()
        {
            InitializeComponent();
        }

        private void SlaveTabControl_Load(object sender, EventArgs e)
        {
        }

        internal override void SetExplorer(ProjectExplorerControl exp)
        {
            base.SetExplorer(exp);
        }
		
        /// <summary>
        /// Stores the slave and forwards the same instance to all seven child tab controls, so
        /// every page works on the same slave.
        /// </summary>
        internal void SetSlave(EcSlave slave)
        {
            _Slave = slave;
            slavePropertiesTabControl1.SetSlave(slave);
            slavePDOTabControl1.SetSlave(slave);
            slaveInitCommandsTabControl1.SetSlave(slave);
            slaveInfoTabControl1.SetSlave(slave);
            slaveVariablesTabControl1.SetSlave(slave);
            slaveDCTabControl1.SetSlave(slave);
            slaveAdvancedOptionsTabControl1.SetSlave(slave);
        }
    }
}
