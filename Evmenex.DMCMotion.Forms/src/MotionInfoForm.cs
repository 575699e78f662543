/*
 * Shows a fixed-size dialog of read-only facts about one motion controller. The constructor stores
 * the controller, and the Load handler fills the labels. The software version is always shown.
 * Everything else needs a non-null controller: the window title, the board image, firmware,
 * library and hardware versions, card number, axis and IO counts, driver type and release version.
 * A label fed by a version query changes only when that query returns Success, so on failure it
 * keeps the text the resources gave it.
 */
using System;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Core;

namespace Evmenex.DMCMotion.Forms
{
    public class MotionInfoForm : Form
    {
        #region win form
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label11;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MotionInfoForm));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // MotionInfoForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.label11);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label10);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MotionInfoForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.MotionInfoForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// May be null; Load then fills only the software version label and leaves the rest as
        /// loaded from resources.
        /// </summary>
        private MotionControllerBase _Motion = null;
        #endregion


        /// <summary>
        /// InitializeComponent has to run before the icon is set, because it builds the controls
        /// and applies the resources.
        /// </summary>
        public MotionInfoForm(MotionControllerBase motion)
        {
            InitializeComponent();

            this.Icon = global::Evmenex.DMCMotion.Forms.Properties.Resources.LeadCNC;

            _Motion = motion;
        }

        private void MotionInfoForm_Load(object sender, EventArgs e)
        {
            // Set before the null check, so this line appears even when no controller was passed
            // in.
            label11.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_1", "软件版本:{0}"), MotionContext.Version);

            if (_Motion != null)
            {
                this.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_2", "板卡信息 {0}"), _Motion.Name);

                pictureBox1.Image = _Motion.ControllerFeature.Appearance;

                // One result variable is reused for the three version queries, and each is checked
                // right after its own call.
                MotionControllerResult result = 0;
                uint cardsoftvertype = 0;
                uint cardsoftver = 0;
                result = _Motion.GetCardSoftVersion(ref cardsoftvertype, ref cardsoftver);
                if (result == MotionControllerResult.Success)
                {
                    // The firmware type is shown in hex and the version in decimal; for example a
                    // type of 26 prints as "1A".
                    label1.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_3", "固件类型:{0}"), cardsoftvertype.ToString("X")); 
                    label2.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_4", "固件版本:{0}"), cardsoftver.ToString());
                }

                uint cardlibver = 0;
                result = _Motion.GetCardLibVersion(ref cardlibver);
                if (result == MotionControllerResult.Success)
                {
                    label3.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_5", "库 版 本:{0}"), cardlibver.ToString());
                }

                // The same variable is reset and reused to receive the hardware version.
                cardlibver = 0;
                result = _Motion.GetCardVersion(ref cardlibver);
                if (result == MotionControllerResult.Success)
                {
                    // The controller feature chooses the base: 16 gives hex, so 255 shows as "FF",
                    // and any other value shows "255".
                    if (_Motion.ControllerFeature.CardVersionDisplay == 16)
                    {
                        label4.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_6", "硬件版本:{0}"), cardlibver.ToString("X"));
                    }
                    else
                    {
                        label4.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_6", "硬件版本:{0}"), cardlibver.ToString());
                    }
                }

                // These counts come straight from the feature objects with no result check, unlike
                // the queries above.
                label5.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_8", "卡号:{0}"), _Motion.ControllerFeature.CardId);
                label6.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_9", "轴数:{0}"), _Motion.AxisFeature.AxisNum);
                label7.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_10", "输入IO数:{0}"), _Motion.IOFeature.InNum);
                label8.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_11", "输出IO数:{0}"), _Motion.IOFeature.OutNum);

                var str = "";
                // Only the five listed driver types get fixed text; any other value shows the
                // string from GetString.
                switch (MotionContext.DriverType)
                {
                    case MotionContext.DriverTypes.Win7_32:
                        str = "WIN7 X32";
                        break;
                    case MotionContext.DriverTypes.Win7_64:
                        str = "WIN7 X64";
                        break;
                    case MotionContext.DriverTypes.Win8_64:
                        str = "WIN8 X64";
                        break;
                    case MotionContext.DriverTypes.Win10_32:
                        str = "WIN10 X32";
                        break;
                    case MotionContext.DriverTypes.Win10_64:
                        str = "WIN10 X64";
                        break;
                    default:
                        str = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_12", "未知");
                        break;
                }
                label9.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_13", "驱动类型:{0}"), str);

                // Reset so that a call that leaves the ref argument untouched shows an empty value
                // rather than the driver name from above; the return value of GetReleaseVersion is
                // not checked.
                str = "";
                _Motion.GetReleaseVersion(ref str);

                label10.Text = string.Format(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionInfoForm_14", "发布版本:{0}"), str);
            }
        }
    }
}
