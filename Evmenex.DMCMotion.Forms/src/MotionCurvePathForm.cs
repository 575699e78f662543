/*
 * A path window that draws the command and encoder positions of the three axes chosen in
 * MotionContext.Config as 3D points. The tool bar gets four view buttons and three path
 * checkboxes. A checkbox change copies all three states to the drawer and redraws, and a view
 * button switches the view and redraws even when sampling is stopped. Sample reads the axis
 * numbers from the configuration on every call, so a configuration change applies from the next
 * sample. Clearing and drawing are passed straight to the panel's drawer, and InitCurves keeps the
 * base version.
 */
using System;
using System.Windows.Forms;
using DY.Drawing;
using DY.Drawing.Graphic3DEntities;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Forms.Controls;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 轨迹曲线：设置中 X/Y/Z 轴的指令轨迹和反馈轨迹，可按 3D/XY/YZ/ZX 查看
    /// </summary>
    public class MotionCurvePathForm : MotionCurveFormBase
    {
        /// <summary>
        /// 轨迹面板
        /// </summary>
        private MotionPathPanel _PathPanel = new MotionPathPanel();

        private CheckBox _CheckBoxPath = new CheckBox();
        private CheckBox _CheckBoxFeedbackPath = new CheckBox();
        private CheckBox _CheckBoxTheoryPath = new CheckBox();

        public MotionCurvePathForm()
        {
            this.Text = AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionCurvePathForm_1", "轨迹曲线");

            this._PathPanel.Name = "motionPathPanel1";
            this._PathPanel.Dock = DockStyle.Fill;
            this.Controls.Add(this._PathPanel);
            // Same docking order as the 2D base, so the panel fills the space below the tool bar.
            this._PathPanel.BringToFront();

            AddViewButton(global::Evmenex.DMCMotion.Forms.Properties.Resources.v3d, "3D", Graphic3DViews.View3D);
            AddViewButton(global::Evmenex.DMCMotion.Forms.Properties.Resources.vxy, "XY", Graphic3DViews.XY);
            AddViewButton(global::Evmenex.DMCMotion.Forms.Properties.Resources.vyz, "YZ", Graphic3DViews.YZ);
            AddViewButton(global::Evmenex.DMCMotion.Forms.Properties.Resources.vzx, "ZX", Graphic3DViews.ZX);

            MotionPathViewDrawer drawer = this._PathPanel.Drawer;
            // Each checkbox starts with the drawer's current visibility flag.
            AddPathCheckBox(_CheckBoxPath, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionCurvePathForm_2", "指令"), drawer.PathVisible);
            AddPathCheckBox(_CheckBoxFeedbackPath, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionCurvePathForm_3", "反馈"), drawer.FeedbackPathVisible);
            AddPathCheckBox(_CheckBoxTheoryPath, AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.MotionCurvePathForm_4", "理论"), drawer.TheoryPathVisible);
        }

        private void AddViewButton(System.Drawing.Image image, string text, Graphic3DViews view)
        {
            // Each lambda captures its own view value, so each button keeps its own view.
            Button button = AddToolButton(text, (sender, e) =>
            {
                this._PathPanel.Drawer.View = view;
                this._PathPanel.Drawer.Draw();
            });
            button.Image = image;
            button.TextImageRelation = TextImageRelation.ImageBeforeText;
        }

        private void AddPathCheckBox(CheckBox checkBox, string text, bool visible)
        {
            checkBox.AutoSize = true;
            checkBox.Text = text;
            checkBox.Checked = visible;
            // The handler is attached after Checked is set, so the initial state does not cause a
            // redraw.
            checkBox.CheckedChanged += new EventHandler(checkBox_CheckedChanged);
            this.ToolPanel.Controls.Add(checkBox);
        }

        private void checkBox_CheckedChanged(object sender, EventArgs e)
        {
            MotionPathViewDrawer drawer = this._PathPanel.Drawer;
            // One handler serves all three checkboxes, so all three flags are copied whichever one
            // changed.
            drawer.PathVisible = _CheckBoxPath.Checked;
            drawer.FeedbackPathVisible = _CheckBoxFeedbackPath.Checked;
            drawer.TheoryPathVisible = _CheckBoxTheoryPath.Checked;
            drawer.Draw();
        }

        protected override void ClearCurves()
        {
            this._PathPanel.Drawer.ClearPath();
        }

        protected override void DrawCurves()
        {
            this._PathPanel.Drawer.Draw();
        }

        /// <summary>
        /// 追加指令和反馈轨迹点，轴号超出本卡时该坐标取 0
        /// </summary>
        protected override void Sample(MotionControllerBase motion, double time)
        {
            MotionConfig config = MotionContext.Config;
            int[] axes = new int[] { config.PathAxisX, config.PathAxisY, config.PathAxisZ };
            double[] pos = new double[3];
            double[] enc = new double[3];
            for (int i = 0; i < 3; i++)
            {
                // Example: with AxisNum 4 and PathAxisZ -1, Z stays 0 for both points and the path
                // lies flat in the XY plane.
                if (axes[i] < 0 || axes[i] >= motion.AxisFeature.AxisNum)
                    continue;
                // The command position goes into pos and the encoder position into enc, read for
                // the same axis.
                motion.GetPosition(axes[i], ref pos[i]);
                motion.GetEncoderPosition(axes[i], ref enc[i]);
            }
            // One point is appended to the command path and one to the feedback path on each
            // sample; the theory path gets none here.
            this._PathPanel.Drawer.AppendPath(new Point3D(pos[0], pos[1], pos[2]));
            this._PathPanel.Drawer.AppendFeedbackPath(new Point3D(enc[0], enc[1], enc[2]));
        }
    }
}
