/*
 * Dialog for direct access to servo parameters through the MotionControllerBase passed to the
 * constructor. The user enters an axis, an index and a subindex. The buttons then read or write
 * the parameter value, read its attribute into the same value box, store the slave's parameters to
 * EEPROM, or reset the driver. Each button calls the matching controller method with the current
 * numeric fields.
 */
using System;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.RTEX
{
    /// <summary>
    /// 伺服参数设置
    /// </summary>
    public class RTEXServSetForm : System.Windows.Forms.Form
    {
        #region 自动生成代码
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private Evmenex.DMCMotion.Motions.MotionControllerBase _Motion = null;

        /// <summary>
        /// The controller is kept for every button handler and is not checked there, so it must be
        /// non-null for any button to work.
        /// </summary>
        public RTEXServSetForm(Evmenex.DMCMotion.Motions.MotionControllerBase motion)
        {
            //
            // Windows 窗体设计器支持所必需的
            //
            InitializeComponent();
            _Motion = motion;
        }

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要使用代码编辑器修改
        /// 此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RTEXServSetForm));
            this.label1 = new System.Windows.Forms.Label();
            this.numericUpDown_axis = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.numericUpDown_index = new System.Windows.Forms.NumericUpDown();
            this.label3 = new System.Windows.Forms.Label();
            this.numericUpDown_subindex = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.numericUpDown_value = new System.Windows.Forms.NumericUpDown();
            this.button_read = new System.Windows.Forms.Button();
            this.button_write = new System.Windows.Forms.Button();
            this.button_read_attr = new System.Windows.Forms.Button();
            this.button_write_eeprom = new System.Windows.Forms.Button();
            this.button_driverreset = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_axis)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_index)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_subindex)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_value)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // numericUpDown_axis
            // 
            resources.ApplyResources(this.numericUpDown_axis, "numericUpDown_axis");
            this.numericUpDown_axis.Name = "numericUpDown_axis";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // numericUpDown_index
            // 
            resources.ApplyResources(this.numericUpDown_index, "numericUpDown_index");
            this.numericUpDown_index.Maximum = new decimal(new int[] {
            100000000,
            0,
            0,
            0});
            this.numericUpDown_index.Name = "numericUpDown_index";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // numericUpDown_subindex
            // 
            resources.ApplyResources(this.numericUpDown_subindex, "numericUpDown_subindex");
            this.numericUpDown_subindex.Maximum = new decimal(new int[] {
            100000000,
            0,
            0,
            0});
            this.numericUpDown_subindex.Name = "numericUpDown_subindex";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // numericUpDown_value
            // 
            resources.ApplyResources(this.numericUpDown_value, "numericUpDown_value");
            this.numericUpDown_value.Maximum = new decimal(new int[] {
            1316134912,
            2328,
            0,
            0});
            this.numericUpDown_value.Minimum = new decimal(new int[] {
            1316134912,
            2328,
            0,
            -2147483648});
            this.numericUpDown_value.Name = "numericUpDown_value";
            // 
            // button_read
            // 
            resources.ApplyResources(this.button_read, "button_read");
            this.button_read.Name = "button_read";
            this.button_read.UseVisualStyleBackColor = true;
            this.button_read.Click += new System.EventHandler(this.button_read_Click);
            // 
            // button_write
            // 
            resources.ApplyResources(this.button_write, "button_write");
            this.button_write.Name = "button_write";
            this.button_write.UseVisualStyleBackColor = true;
            this.button_write.Click += new System.EventHandler(this.button_write_Click);
            // 
            // button_read_attr
            // 
            resources.ApplyResources(this.button_read_attr, "button_read_attr");
            this.button_read_attr.Name = "button_read_attr";
            this.button_read_attr.UseVisualStyleBackColor = true;
            this.button_read_attr.Click += new System.EventHandler(this.button_read_attr_Click);
            // 
            // button_write_eeprom
            // 
            resources.ApplyResources(this.button_write_eeprom, "button_write_eeprom");
            this.button_write_eeprom.Name = "button_write_eeprom";
            this.button_write_eeprom.UseVisualStyleBackColor = true;
            this.button_write_eeprom.Click += new System.EventHandler(this.button_write_eeprom_Click);
            // 
            // button_driverreset
            // 
            resources.ApplyResources(this.button_driverreset, "button_driverreset");
            this.button_driverreset.Name = "button_driverreset";
            this.button_driverreset.UseVisualStyleBackColor = true;
            this.button_driverreset.Click += new System.EventHandler(this.button_driverreset_Click);
            // 
            // RTEXServSetForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.button_driverreset);
            this.Controls.Add(this.button_write_eeprom);
            this.Controls.Add(this.button_read_attr);
            this.Controls.Add(this.button_write);
            this.Controls.Add(this.button_read);
            this.Controls.Add(this.numericUpDown_value);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.numericUpDown_subindex);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.numericUpDown_index);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.numericUpDown_axis);
            this.Controls.Add(this.label1);
            this.Name = "RTEXServSetForm";
            this.ShowIcon = false;
            this.Load += new System.EventHandler(this.RTEXServSetForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_axis)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_index)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_subindex)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown_value)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.NumericUpDown numericUpDown_axis;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.NumericUpDown numericUpDown_index;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown numericUpDown_subindex;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.NumericUpDown numericUpDown_value;
        private System.Windows.Forms.Button button_read;
        private System.Windows.Forms.Button button_write;
        private System.Windows.Forms.Button button_read_attr;
        private System.Windows.Forms.Button button_write_eeprom;
        private System.Windows.Forms.Button button_driverreset;
        #endregion

        /// <summary>
        /// Each field is converted with Decimal.ToInt32, which truncates fractions and throws
        /// OverflowException outside the int range. The value returned through ref replaces the
        /// value box contents.
        /// </summary>
        private void button_read_Click(object sender, System.EventArgs e)
        {
            int axis = Decimal.ToInt32(numericUpDown_axis.Value);
            int index = Decimal.ToInt32(numericUpDown_index.Value);
            int subindex = Decimal.ToInt32(numericUpDown_subindex.Value);
            int val = 0;
            _Motion.RTEXReadParamter(axis, index, subindex, ref val);
            numericUpDown_value.Value = val;
        }

        private void button_write_Click(object sender, System.EventArgs e)
        {
            int axis = Decimal.ToInt32(numericUpDown_axis.Value);
            int index = Decimal.ToInt32(numericUpDown_index.Value);
            int subindex = Decimal.ToInt32(numericUpDown_subindex.Value);
            int val = Decimal.ToInt32(numericUpDown_value.Value);
            _Motion.RTEXWriteParamter(axis, index, subindex, val);
        }

        /// <summary>
        /// The attribute is read as uint and shown in the value box, so after this the box holds
        /// the attribute rather than the parameter value.
        /// </summary>
        private void button_read_attr_Click(object sender, System.EventArgs e)
        {
            int axis = Decimal.ToInt32(numericUpDown_axis.Value);
            int index = Decimal.ToInt32(numericUpDown_index.Value);
            int subindex = Decimal.ToInt32(numericUpDown_subindex.Value);
            uint attr = 0;
            _Motion.RTEXReadParamterAttr(axis, index, subindex, ref attr);
            numericUpDown_value.Value = attr;
        }

        /// <summary>
        /// Only the axis field is used here; index, subindex and value are ignored.
        /// </summary>
        private void button_write_eeprom_Click(object sender, System.EventArgs e)
        {
            int axis = Decimal.ToInt32(numericUpDown_axis.Value);
            _Motion.RTEXWriteSlaveEEPROM(axis);
        }

        /// <summary>
        /// Like the EEPROM write, this sends only the axis number.
        /// </summary>
        private void button_driverreset_Click(object sender, System.EventArgs e)
        {
            int axis = Decimal.ToInt32(numericUpDown_axis.Value);
            _Motion.RTEXDriverReset(axis);
        }

        private void RTEXServSetForm_Load(object sender, System.EventArgs e)
        {
        }
    }
}
