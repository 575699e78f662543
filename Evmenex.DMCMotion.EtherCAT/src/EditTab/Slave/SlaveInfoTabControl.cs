/*
 * Shows the identity of one EtherCAT slave as read-only text: name, description, vendor, product
 * code and revision number. The layout comes from the designer-generated InitializeComponent and
 * the resource file. SetSlave is the only place the text is filled, and it clears every box when
 * the base class holds no slave.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using EcCore;

namespace Evmenex.DMCMotion.EtherCAT.EditTab.Slave
{
    public class SlaveInfoTabControl : SlaveTabPageControl
    {
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.TextBox textBox_name;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox textBox_description;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox_revisionnum;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox textBox_productcode;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox textBox_vendor;
        private System.Windows.Forms.Label label4;
        private System.ComponentModel.IContainer components = null;

        public SlaveInfoTabControl()
        {
            InitializeComponent();
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SlaveInfoTabControl));
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.textBox_revisionnum = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.textBox_productcode = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.textBox_vendor = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.textBox_description = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox_name = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.textBox_revisionnum);
            this.groupBox2.Controls.Add(this.label6);
            this.groupBox2.Controls.Add(this.textBox_productcode);
            this.groupBox2.Controls.Add(this.label5);
            this.groupBox2.Controls.Add(this.textBox_vendor);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.textBox_description);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.textBox_name);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // textBox_revisionnum
            // 
            resources.ApplyResources(this.textBox_revisionnum, "textBox_revisionnum");
            this.textBox_revisionnum.Name = "textBox_revisionnum";
            this.textBox_revisionnum.ReadOnly = true;
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // textBox_productcode
            // 
            resources.ApplyResources(this.textBox_productcode, "textBox_productcode");
            this.textBox_productcode.Name = "textBox_productcode";
            this.textBox_productcode.ReadOnly = true;
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // textBox_vendor
            // 
            resources.ApplyResources(this.textBox_vendor, "textBox_vendor");
            this.textBox_vendor.Name = "textBox_vendor";
            this.textBox_vendor.ReadOnly = true;
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // textBox_description
            // 
            resources.ApplyResources(this.textBox_description, "textBox_description");
            this.textBox_description.Name = "textBox_description";
            this.textBox_description.ReadOnly = true;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // textBox_name
            // 
            resources.ApplyResources(this.textBox_name, "textBox_name");
            this.textBox_name.Name = "textBox_name";
            this.textBox_name.ReadOnly = true;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // SlaveInfoTabControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox2);
            this.Name = "SlaveInfoTabControl";
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        internal override void SetSlave(EcSlave slave)
        {
            base.SetSlave(slave);
            // This checks the Slave property that base.SetSlave stores, not the argument, so the
            // base call has to come first.
            if (this.Slave == null)
            {
                this.textBox_name.Text = "";
                this.textBox_description.Text = "";
                this.textBox_vendor.Text = "";
                this.textBox_productcode.Text = "";
                this.textBox_revisionnum.Text = "";
            }
            else
            {
                this.textBox_name.Text = slave.Name;
                this.textBox_description.Text = slave.Description;
                // Without a vendor name, only the decimal id is shown. With a name, the id appears
                // in hex padded to at least two digits and then in decimal: id 2 gives the name
                // followed by (0x02 / 2).
                this.textBox_vendor.Text = string.IsNullOrEmpty(Slave.VendorName) ? Slave.VendorId.ToString() : string.Format("{0} (0x{1:X2} / {1})", Slave.VendorName, Slave.VendorId);
                // Unpadded hex followed by decimal: product code 4660 shows as 0x1234 (4660), and
                // the revision number uses the same form.
                this.textBox_productcode.Text = string.Format("0x{0:X} ({0})", Slave.ProductCode);
                this.textBox_revisionnum.Text = string.Format("0x{0:X} ({0})", Slave.RevisionNo);
            }
        }
    }
}
