/*
 * Lets the user manage a slave's input and output PDO lists through two list views that share one
 * set of add, delete, edit and move buttons. SetSlave fills both lists from the slave, and picking
 * a PDO in one list clears the other list's selection and recomputes the enabled buttons. Each
 * button handler looks for a selection in the inputs list first, then in the outputs list. It then
 * changes the slave's PdosData or opens SlavePDOEditForm, and reloads only the affected list.
 * Linked copy slaves and safety slaves get every editing button disabled.
 */
using System;
using System.Windows.Forms;
using EcCore;
using static EcEniEngine.EcEniSlave;
using DY.Core.Forms;


namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    public partial class SlavePDOTabControl : SlaveTabPageControl
    {
        /// <summary>
        /// Subscribes to both lists' selection events so the two selections stay exclusive and the
        /// button states follow whichever list the user last picked from.
        /// </summary>
        public SlavePDOTabControl()
        {
            InitializeComponent();
            this.pdoListView_inputs.SelectedPdoChanged += new EventHandler(pdoListView_inputs_SelectedPdoChanged);
            this.pdoListView_outputs.SelectedPdoChanged += new EventHandler(pdoListView_outputs_SelectedPdoChanged);
        }

        void pdoListView_outputs_SelectedPdoChanged(object sender, EventArgs e)
        {
            // The inputs selection is cleared because every button handler checks the inputs list
            // before the outputs list, so a leftover input selection would win over this one.
            this.pdoListView_inputs.UnselectAllPdos();
            this.RefreshButton(this.pdoListView_outputs.GetCurrentPdo());
            
        }

        void pdoListView_inputs_SelectedPdoChanged(object sender, EventArgs e)
        {
            this.pdoListView_outputs.UnselectAllPdos();
            this.RefreshButton(this.pdoListView_inputs.GetCurrentPdo());

        }

        private void SlavePDOTabControl_Load(object sender, EventArgs e)
        {
          
        }

        /// <summary>
        /// The base call runs first, and both lists are then filled from this.Slave. The second
        /// argument of SetPdos is true for the inputs list and false for the outputs list.
        /// </summary>
        internal override void  SetSlave(EcSlave slave)
        {
            base.SetSlave(slave);
            this.pdoListView_inputs.SetPdos(this.Slave, true);
            this.pdoListView_outputs.SetPdos(this.Slave,false);


        }

        /// <summary>
        /// The pdo may be null when nothing is selected, and then only the add button can end up
        /// enabled, because every other check returns false for null.
        /// </summary>
        private void RefreshButton(EcSlaveCfgPdo.Pdo pdo)
        {
            this.button_add.Enabled = this.CanAdd();
            this.button_del.Enabled = this.CanDelete(pdo);
            this.button_edit.Enabled = this.CanEdit(pdo);
            this.button_moveup.Enabled = this.CanMoveUp(pdo);
            this.button_movedown.Enabled = this.CanMoveDown(pdo);
        }

        /// <summary>
        /// Add ignores the selection. It is enabled when a slave is set, the slave is neither a
        /// linked copy nor a safety slave, and the slave supports EFeature.RxPdoCustomMap.
        /// </summary>
        private bool CanAdd()
        { 
         
            if(this.Slave == null)
                return false;

            if((this.Slave.LinkedCopyLinkSlave)||(this.Slave.IsSafetySlave))
                return false ;

            return this.Slave.IsSupportedByEniSlave(EFeature.RxPdoCustomMap);
        }

        /// <summary>
        /// Unlike add and delete, edit has no feature check, so a selected PDO stays editable on a
        /// slave without RxPdoCustomMap support.
        /// </summary>
        private bool CanEdit(EcSlaveCfgPdo.Pdo pdo)
        { 
          if(this.Slave == null)
                return false;
            
            if((this.Slave.LinkedCopyLinkSlave)||(this.Slave.IsSafetySlave))
                return false ;

            if(pdo == null)
                return false;

           return true;

        }

        private bool CanDelete(EcSlaveCfgPdo.Pdo pdo)
        { 
            if(this.Slave == null )
                return false;

            if((this.Slave.LinkedCopyLinkSlave)||(this.Slave.IsSafetySlave))
                return false ;

            if(pdo == null)
                return false;

            if(!this.Slave.IsSupportedByEniSlave(EFeature.RxPdoCustomMap))
                return false ; 


            // A null Mandatory counts as not mandatory, so a PDO with no flag can be deleted and
            // only Mandatory == true blocks it.
            return !(pdo.Mandatory ?? false);
        
        }

        /// <summary>
        /// Builds on CanEdit, then lets PdosData.MovePdo decide with offset -1 and last argument
        /// true. The click handler makes the same call with false.
        /// </summary>
        private bool CanMoveUp(EcSlaveCfgPdo.Pdo pdo)
        { 
           if(!this.CanEdit(pdo))
                return false;


           if(pdo == null)
                return false;

           return this.Slave.PdosData.MovePdo(pdo,-1,true);


            
        }

        /// <summary>
        /// Mirrors CanMoveUp with offset +1, so the move-down button state comes from MovePdo(pdo,
        /// 1, true).
        /// </summary>
        private bool CanMoveDown(EcSlaveCfgPdo.Pdo pdo)
        { 
          
          if(pdo == null)
                return false;

          if(!this.CanEdit(pdo))
                return false;

          return this.Slave.PdosData.MovePdo(pdo,1,true);

        }
       
        /// <summary>
        /// After the move, only the list the PDO came from is reloaded.
        /// </summary>
        private void button_moveup_Click(object sender, EventArgs e)
        {
            EcSlaveCfgPdo.Pdo pdo = this.pdoListView_inputs.GetCurrentPdo();
            if (pdo != null)
            {
                this.Slave.PdosData.MovePdo(pdo, -1, false);
                 this.pdoListView_inputs.SetPdos(this.Slave, true);
                return;

            }

            pdo = this.pdoListView_outputs.GetCurrentPdo();

            if (pdo != null)
            {
                this.Slave.PdosData.MovePdo(pdo, -1, false);
                this.pdoListView_outputs.SetPdos(this.Slave, false);
                return;

            }


        }

        private void button_movedown_Click(object sender, EventArgs e)
        {

            EcSlaveCfgPdo.Pdo pdo = this.pdoListView_inputs.GetCurrentPdo();
            if (pdo != null)
            {
                this.Slave.PdosData.MovePdo(pdo, 1, false);
                this.pdoListView_inputs.SetPdos(this.Slave, true);
                return;

            }

            pdo = this.pdoListView_outputs.GetCurrentPdo();

            if (pdo != null)
            {
                this.Slave.PdosData.MovePdo(pdo, 1, false);
                this.pdoListView_outputs.SetPdos(this.Slave, false);
                return;

            }

        }

        /// <summary>
        /// The input flag comes out opposite to the list holding the selection. A selection in the
        /// inputs list gives false, one in the outputs list gives true, and with no selection the
        /// flag stays false. After OK, false reloads the inputs list and true reloads the outputs
        /// list, so with nothing selected the inputs list is the one refreshed.
        /// </summary>
        private void button_add_Click(object sender, EventArgs e)
        {
            bool input = false;
            EcSlaveCfgPdo.Pdo pdo = this.pdoListView_inputs.GetCurrentPdo();
            if (pdo != null)
            {
                input = false;
                     
            }
            else
            {

                pdo = this.pdoListView_outputs.GetCurrentPdo();
               
                if (pdo != null)
                {
                    input = true;
                  
                }
            }

            SlavePDOEditForm dlg = new SlavePDOEditForm(this.Slave,input);
            DialogResult result = dlg.ShowDialog();
            if (result == DialogResult.OK)
            {
                if (!input)
                {
                    this.pdoListView_inputs.SetPdos(this.Slave, true);
                }
                else
                {
                    this.pdoListView_outputs.SetPdos(this.Slave, false);
                }
            }

        }

        /// <summary>
        /// Asks for a confirmation that names the selected PDO. Declining returns with no change,
        /// and the list is reloaded only when PdosData.Delete returns true.
        /// </summary>
        private void button_del_Click(object sender, EventArgs e)
        {
              EcSlaveCfgPdo.Pdo pdo = this.pdoListView_inputs.GetCurrentPdo();
              if (pdo != null)
              {
                 if (!MessageBoxEx.ShowSystemQuestion(string.Format("是否删除选择的项:{0}",pdo.Name)))
                  {
                   return ;
                  }

                  bool ret =  this.Slave.PdosData.Delete(pdo);
                 if (ret)
                 {
                     this.pdoListView_inputs.SetPdos(this.Slave, true);
                 
                 }

              }
              else
              {
                pdo = this.pdoListView_outputs.GetCurrentPdo();
                if (pdo != null)
                {
                    if (!MessageBoxEx.ShowSystemQuestion(string.Format("是否删除选择的项:{0}", pdo.Name)))
                    {
                        return;
                    }

                    bool ret = this.Slave.PdosData.Delete(pdo);
                    if (ret)
                    {
                        this.pdoListView_outputs.SetPdos(this.Slave, false);
                    }
                
                }

              }

        }

        /// <summary>
        /// Opens the edit dialog for the selected PDO and reloads that list only when the dialog
        /// returns OK; cancelling reloads neither list.
        /// </summary>
        private void button_edit_Click(object sender, EventArgs e)
        {
            EcSlaveCfgPdo.Pdo pdo = this.pdoListView_inputs.GetCurrentPdo();
            if (pdo != null)
            {
                SlavePDOEditForm dlg = new SlavePDOEditForm(this.Slave, pdo);
                DialogResult result = dlg.ShowDialog();
                if (result == DialogResult.OK)
                {
                    this.pdoListView_inputs.SetPdos(this.Slave, true);
                }
                return;

            }

            pdo = this.pdoListView_outputs.GetCurrentPdo();
            if (pdo != null)
            {
                SlavePDOEditForm dlg = new SlavePDOEditForm(this.Slave, pdo);
                DialogResult result = dlg.ShowDialog();
                if (result == DialogResult.OK)
                {
                    this.pdoListView_outputs.SetPdos(this.Slave, false);
                }
                return;

            }
       }



    }
}
