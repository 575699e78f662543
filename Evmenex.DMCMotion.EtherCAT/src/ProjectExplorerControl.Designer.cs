namespace Evmenex.DMCMotion.EtherCAT
{
    partial class ProjectExplorerControl
    {
        /// <summary> 
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            this.components = new System.ComponentModel.Container();
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.contextMenuStrip2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_project_open1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_masteradd_1 = new System.Windows.Forms.ToolStripMenuItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_project_open = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_project_save = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_project_saveas = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_project_close = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_masteradd = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_masterremove = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_scan = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_slaveappend = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_slaveinsert = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_slaveremove = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_edit = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_eni_exp = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_eni_imp = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_eni_download = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_eni_upload = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem_test = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem5 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem_rename = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStrip2.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // treeView1
            // 
            this.treeView1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.treeView1.ContextMenuStrip = this.contextMenuStrip2;
            this.treeView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeView1.FullRowSelect = true;
            this.treeView1.HideSelection = false;
            this.treeView1.ImageIndex = 0;
            this.treeView1.ImageList = this.imageList1;
            this.treeView1.Location = new System.Drawing.Point(0, 0);
            this.treeView1.Name = "treeView1";
            this.treeView1.SelectedImageIndex = 0;
            this.treeView1.Size = new System.Drawing.Size(315, 488);
            this.treeView1.TabIndex = 0;
            this.treeView1.BeforeCollapse += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView1_BeforeCollapse);
            this.treeView1.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView1_BeforeExpand);
            this.treeView1.DoubleClick += new System.EventHandler(this.treeView1_DoubleClick);
            this.treeView1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.treeView1_MouseClick);
            this.treeView1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeView1_MouseDown);
            // 
            // contextMenuStrip2
            // 
            this.contextMenuStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_project_open1,
            this.toolStripSeparator7,
            this.toolStripMenuItem_masteradd_1});
            this.contextMenuStrip2.Name = "contextMenuStrip2";
            this.contextMenuStrip2.Size = new System.Drawing.Size(134, 54);
            // 
            // toolStripMenuItem_project_open1
            // 
            this.toolStripMenuItem_project_open1.Name = "toolStripMenuItem_project_open1";
            this.toolStripMenuItem_project_open1.Size = new System.Drawing.Size(133, 22);
            this.toolStripMenuItem_project_open1.Text = "打开工程...";
            this.toolStripMenuItem_project_open1.Click += new System.EventHandler(this.toolStripMenuItem_project_open1_Click);
            // 
            // toolStripSeparator7
            // 
            this.toolStripSeparator7.Name = "toolStripSeparator7";
            this.toolStripSeparator7.Size = new System.Drawing.Size(130, 6);
            // 
            // toolStripMenuItem_masteradd_1
            // 
            this.toolStripMenuItem_masteradd_1.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.append;
            this.toolStripMenuItem_masteradd_1.Name = "toolStripMenuItem_masteradd_1";
            this.toolStripMenuItem_masteradd_1.Size = new System.Drawing.Size(133, 22);
            this.toolStripMenuItem_masteradd_1.Text = "添加主站";
            this.toolStripMenuItem_masteradd_1.Click += new System.EventHandler(this.toolStripMenuItem_masteradd_Click);
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_project_open,
            this.toolStripMenuItem_project_save,
            this.toolStripMenuItem_project_saveas,
            this.toolStripMenuItem_project_close,
            this.toolStripSeparator6,
            this.toolStripMenuItem_masteradd,
            this.toolStripMenuItem_masterremove,
            this.toolStripMenuItem_scan,
            this.toolStripSeparator1,
            this.toolStripMenuItem_slaveappend,
            this.toolStripMenuItem_slaveinsert,
            this.toolStripMenuItem_slaveremove,
            this.toolStripSeparator2,
            this.toolStripMenuItem_rename,
            this.toolStripMenuItem_edit,
            this.toolStripSeparator3,
            this.toolStripMenuItem_eni_exp,
            this.toolStripMenuItem_eni_imp,
            this.toolStripSeparator4,
            this.toolStripMenuItem_eni_download,
            this.toolStripMenuItem_eni_upload,
            this.toolStripSeparator5,
            this.toolStripMenuItem_test});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(153, 436);
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // toolStripMenuItem_project_open
            // 
            this.toolStripMenuItem_project_open.Name = "toolStripMenuItem_project_open";
            this.toolStripMenuItem_project_open.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_project_open.Text = "打开工程";
            this.toolStripMenuItem_project_open.Click += new System.EventHandler(this.toolStripMenuItem_project_open_Click);
            // 
            // toolStripMenuItem_project_save
            // 
            this.toolStripMenuItem_project_save.Name = "toolStripMenuItem_project_save";
            this.toolStripMenuItem_project_save.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_project_save.Text = "保存工程";
            this.toolStripMenuItem_project_save.Click += new System.EventHandler(this.toolStripMenuItem_project_save_Click);
            // 
            // toolStripMenuItem_project_saveas
            // 
            this.toolStripMenuItem_project_saveas.Name = "toolStripMenuItem_project_saveas";
            this.toolStripMenuItem_project_saveas.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_project_saveas.Text = "工程另存为...";
            this.toolStripMenuItem_project_saveas.Click += new System.EventHandler(this.toolStripMenuItem_project_saveas_Click);
            // 
            // toolStripMenuItem_project_close
            // 
            this.toolStripMenuItem_project_close.Name = "toolStripMenuItem_project_close";
            this.toolStripMenuItem_project_close.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_project_close.Text = "关闭工程";
            this.toolStripMenuItem_project_close.Click += new System.EventHandler(this.toolStripMenuItem_project_close_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            this.toolStripSeparator6.Size = new System.Drawing.Size(149, 6);
            // 
            // toolStripMenuItem_masteradd
            // 
            this.toolStripMenuItem_masteradd.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.append;
            this.toolStripMenuItem_masteradd.Name = "toolStripMenuItem_masteradd";
            this.toolStripMenuItem_masteradd.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_masteradd.Text = "添加主站";
            this.toolStripMenuItem_masteradd.Click += new System.EventHandler(this.toolStripMenuItem_masteradd_Click);
            // 
            // toolStripMenuItem_masterremove
            // 
            this.toolStripMenuItem_masterremove.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.remove;
            this.toolStripMenuItem_masterremove.Name = "toolStripMenuItem_masterremove";
            this.toolStripMenuItem_masterremove.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_masterremove.Text = "移除主站";
            this.toolStripMenuItem_masterremove.Click += new System.EventHandler(this.toolStripMenuItem_masterremove_Click);
            // 
            // toolStripMenuItem_scan
            // 
            this.toolStripMenuItem_scan.Name = "toolStripMenuItem_scan";
            this.toolStripMenuItem_scan.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_scan.Text = "扫描设备";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(149, 6);
            // 
            // toolStripMenuItem_slaveappend
            // 
            this.toolStripMenuItem_slaveappend.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.append;
            this.toolStripMenuItem_slaveappend.Name = "toolStripMenuItem_slaveappend";
            this.toolStripMenuItem_slaveappend.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_slaveappend.Text = "添加从站";
            this.toolStripMenuItem_slaveappend.Click += new System.EventHandler(this.toolStripMenuItem_slaveappend_Click);
            // 
            // toolStripMenuItem_slaveinsert
            // 
            this.toolStripMenuItem_slaveinsert.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.insert;
            this.toolStripMenuItem_slaveinsert.Name = "toolStripMenuItem_slaveinsert";
            this.toolStripMenuItem_slaveinsert.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_slaveinsert.Text = "插入从站";
            this.toolStripMenuItem_slaveinsert.Click += new System.EventHandler(this.toolStripMenuItem_slaveinsert_Click);
            // 
            // toolStripMenuItem_slaveremove
            // 
            this.toolStripMenuItem_slaveremove.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.remove;
            this.toolStripMenuItem_slaveremove.Name = "toolStripMenuItem_slaveremove";
            this.toolStripMenuItem_slaveremove.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_slaveremove.Text = "移除从站";
            this.toolStripMenuItem_slaveremove.Click += new System.EventHandler(this.toolStripMenuItem_slaveremove_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(149, 6);
            // 
            // toolStripMenuItem_edit
            // 
            this.toolStripMenuItem_edit.Name = "toolStripMenuItem_edit";
            this.toolStripMenuItem_edit.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_edit.Text = "编辑";
            this.toolStripMenuItem_edit.Click += new System.EventHandler(this.toolStripMenuItem_edit_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(149, 6);
            // 
            // toolStripMenuItem_eni_exp
            // 
            this.toolStripMenuItem_eni_exp.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.export;
            this.toolStripMenuItem_eni_exp.Name = "toolStripMenuItem_eni_exp";
            this.toolStripMenuItem_eni_exp.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_eni_exp.Text = "导出ENI文件";
            this.toolStripMenuItem_eni_exp.Click += new System.EventHandler(this.toolStripMenuItem_eni_exp_Click);
            // 
            // toolStripMenuItem_eni_imp
            // 
            this.toolStripMenuItem_eni_imp.Image = global::Evmenex.DMCMotion.EtherCAT.Properties.Resources.open;
            this.toolStripMenuItem_eni_imp.Name = "toolStripMenuItem_eni_imp";
            this.toolStripMenuItem_eni_imp.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_eni_imp.Text = "导入ENI文件";
            this.toolStripMenuItem_eni_imp.Click += new System.EventHandler(this.toolStripMenuItem_eni_imp_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(149, 6);
            // 
            // toolStripMenuItem_eni_download
            // 
            this.toolStripMenuItem_eni_download.Name = "toolStripMenuItem_eni_download";
            this.toolStripMenuItem_eni_download.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_eni_download.Text = "下载ENI文件";
            // 
            // toolStripMenuItem_eni_upload
            // 
            this.toolStripMenuItem_eni_upload.Name = "toolStripMenuItem_eni_upload";
            this.toolStripMenuItem_eni_upload.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_eni_upload.Text = "上传ENI文件";
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(149, 6);
            // 
            // toolStripMenuItem_test
            // 
            this.toolStripMenuItem_test.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem1,
            this.toolStripMenuItem2,
            this.toolStripMenuItem3,
            this.toolStripMenuItem4,
            this.toolStripMenuItem5,
            this.toolStripMenuItem6});
            this.toolStripMenuItem_test.Name = "toolStripMenuItem_test";
            this.toolStripMenuItem_test.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_test.Text = "设备调试";
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem1.Text = "单轴运动";
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem2.Text = "轴状态";
            // 
            // toolStripMenuItem3
            // 
            this.toolStripMenuItem3.Name = "toolStripMenuItem3";
            this.toolStripMenuItem3.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem3.Text = "通用输入IO";
            // 
            // toolStripMenuItem4
            // 
            this.toolStripMenuItem4.Name = "toolStripMenuItem4";
            this.toolStripMenuItem4.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem4.Text = "通用输出IO";
            // 
            // toolStripMenuItem5
            // 
            this.toolStripMenuItem5.Name = "toolStripMenuItem5";
            this.toolStripMenuItem5.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem5.Text = "专用输入IO";
            // 
            // toolStripMenuItem6
            // 
            this.toolStripMenuItem6.Name = "toolStripMenuItem6";
            this.toolStripMenuItem6.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem6.Text = "专用输出IO";
            // 
            // toolStripMenuItem_rename
            // 
            this.toolStripMenuItem_rename.Name = "toolStripMenuItem_rename";
            this.toolStripMenuItem_rename.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItem_rename.Text = "重命名";
            // 
            // ProjectExplorerControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.treeView1);
            this.Name = "ProjectExplorerControl";
            this.Size = new System.Drawing.Size(315, 488);
            this.Load += new System.EventHandler(this.ProjectExplorerControl_Load);
            this.contextMenuStrip2.ResumeLayout(false);
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TreeView treeView1;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_masterremove;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_slaveappend;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_slaveinsert;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_slaveremove;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_edit;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip2;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_masteradd;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_masteradd_1;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_eni_exp;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_eni_imp;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_eni_download;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_eni_upload;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_test;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem2;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem3;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem4;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem5;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem6;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_project_open;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_project_save;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_project_saveas;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_project_open1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_project_close;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator7;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_scan;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_rename;
    }
}
