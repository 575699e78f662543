namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    partial class SlaveTabControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SlaveTabControl));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.slavePropertiesTabControl1 = new SlavePropertiesTabControl();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.slavePDOTabControl1 = new SlavePDOTabControl();
            this.tabPage5 = new System.Windows.Forms.TabPage();
            this.slaveVariablesTabControl1 = new SlaveVariablesTabControl();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.slaveInitCommandsTabControl1 = new SlaveInitCommandsTabControl();
            this.tabPage7 = new System.Windows.Forms.TabPage();
            this.slaveAdvancedOptionsTabControl1 = new SlaveAdvancedOptionsTabControl();
            this.tabPage6 = new System.Windows.Forms.TabPage();
            this.slaveDCTabControl1 = new SlaveDCTabControl();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.slaveInfoTabControl1 = new SlaveInfoTabControl();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.tabPage5.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.tabPage7.SuspendLayout();
            this.tabPage6.SuspendLayout();
            this.tabPage4.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Controls.Add(this.tabPage5);
            this.tabControl1.Controls.Add(this.tabPage3);
            this.tabControl1.Controls.Add(this.tabPage7);
            this.tabControl1.Controls.Add(this.tabPage6);
            this.tabControl1.Controls.Add(this.tabPage4);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.slavePropertiesTabControl1);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // slavePropertiesTabControl1
            // 
            resources.ApplyResources(this.slavePropertiesTabControl1, "slavePropertiesTabControl1");
            this.slavePropertiesTabControl1.Name = "slavePropertiesTabControl1";
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.slavePDOTabControl1);
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // slavePDOTabControl1
            // 
            resources.ApplyResources(this.slavePDOTabControl1, "slavePDOTabControl1");
            this.slavePDOTabControl1.Name = "slavePDOTabControl1";
            // 
            // tabPage5
            // 
            this.tabPage5.Controls.Add(this.slaveVariablesTabControl1);
            resources.ApplyResources(this.tabPage5, "tabPage5");
            this.tabPage5.Name = "tabPage5";
            this.tabPage5.UseVisualStyleBackColor = true;
            // 
            // slaveVariablesTabControl1
            // 
            resources.ApplyResources(this.slaveVariablesTabControl1, "slaveVariablesTabControl1");
            this.slaveVariablesTabControl1.Name = "slaveVariablesTabControl1";
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.slaveInitCommandsTabControl1);
            resources.ApplyResources(this.tabPage3, "tabPage3");
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // slaveInitCommandsTabControl1
            // 
            resources.ApplyResources(this.slaveInitCommandsTabControl1, "slaveInitCommandsTabControl1");
            this.slaveInitCommandsTabControl1.Name = "slaveInitCommandsTabControl1";
            // 
            // tabPage7
            // 
            resources.ApplyResources(this.tabPage7, "tabPage7");
            this.tabPage7.Controls.Add(this.slaveAdvancedOptionsTabControl1);
            this.tabPage7.Name = "tabPage7";
            this.tabPage7.UseVisualStyleBackColor = true;
            // 
            // slaveAdvancedOptionsTabControl1
            // 
            resources.ApplyResources(this.slaveAdvancedOptionsTabControl1, "slaveAdvancedOptionsTabControl1");
            this.slaveAdvancedOptionsTabControl1.Name = "slaveAdvancedOptionsTabControl1";
            // 
            // tabPage6
            // 
            this.tabPage6.Controls.Add(this.slaveDCTabControl1);
            resources.ApplyResources(this.tabPage6, "tabPage6");
            this.tabPage6.Name = "tabPage6";
            this.tabPage6.UseVisualStyleBackColor = true;
            // 
            // slaveDCTabControl1
            // 
            resources.ApplyResources(this.slaveDCTabControl1, "slaveDCTabControl1");
            this.slaveDCTabControl1.Name = "slaveDCTabControl1";
            // 
            // tabPage4
            // 
            this.tabPage4.Controls.Add(this.slaveInfoTabControl1);
            resources.ApplyResources(this.tabPage4, "tabPage4");
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.UseVisualStyleBackColor = true;
            // 
            // slaveInfoTabControl1
            // 
            resources.ApplyResources(this.slaveInfoTabControl1, "slaveInfoTabControl1");
            this.slaveInfoTabControl1.Name = "slaveInfoTabControl1";
            // 
            // SlaveTabControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "SlaveTabControl";
            this.Load += new System.EventHandler(this.SlaveTabControl_Load);
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.tabPage5.ResumeLayout(false);
            this.tabPage3.ResumeLayout(false);
            this.tabPage7.ResumeLayout(false);
            this.tabPage6.ResumeLayout(false);
            this.tabPage4.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private SlavePropertiesTabControl slavePropertiesTabControl1;
        private System.Windows.Forms.TabPage tabPage3;
        private SlaveInitCommandsTabControl slaveInitCommandsTabControl1;
        private System.Windows.Forms.TabPage tabPage4;
        private SlaveInfoTabControl slaveInfoTabControl1;
        private SlavePDOTabControl slavePDOTabControl1;
        private System.Windows.Forms.TabPage tabPage5;
        private SlaveVariablesTabControl slaveVariablesTabControl1;
        private System.Windows.Forms.TabPage tabPage6;
        private SlaveDCTabControl slaveDCTabControl1;
        private System.Windows.Forms.TabPage tabPage7;
        private SlaveAdvancedOptionsTabControl slaveAdvancedOptionsTabControl1;
    }
}
