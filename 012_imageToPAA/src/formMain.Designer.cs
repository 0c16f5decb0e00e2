using imageToPAA.Properties;

namespace imageToPAA
{
    internal partial class formMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formMain));
            this.groupOptions = new System.Windows.Forms.GroupBox();
            this.CheckImageList = new System.Windows.Forms.Button();
            this.optOverride = new System.Windows.Forms.CheckBox();
            this.optCheckName = new System.Windows.Forms.CheckBox();
            this.resetList = new System.Windows.Forms.Button();
            this.optTGA = new System.Windows.Forms.CheckBox();
            this.optPNG = new System.Windows.Forms.CheckBox();
            this.optJPG = new System.Windows.Forms.CheckBox();
            this.label1 = new System.Windows.Forms.Label();
            this.optDestDir = new System.Windows.Forms.TextBox();
            this.browse = new System.Windows.Forms.Button();
            this.optDest = new System.Windows.Forms.CheckBox();
            this.btnValidate = new System.Windows.Forms.Button();
            this.barStatus = new System.Windows.Forms.ProgressBar();
            this.textStatus = new System.Windows.Forms.Label();
            this.fileTable = new System.Windows.Forms.ListView();
            this.colFileName = new System.Windows.Forms.ColumnHeader();
            this.colFileType = new System.Windows.Forms.ColumnHeader();
            this.colFilePath = new System.Windows.Forms.ColumnHeader();
            this.colFileSize = new System.Windows.Forms.ColumnHeader();
            this.fileTableContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.openWithTexViewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.detailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.invertSelectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.checkAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.uncheckAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.refreshUI = new System.Windows.Forms.Timer(this.components);
            this.fileCount = new System.Windows.Forms.Label();
            this.helpTip = new System.Windows.Forms.ToolTip(this.components);
            this.btnCon = new System.Windows.Forms.Button();
            this.optSubDirs = new System.Windows.Forms.CheckBox();
            this.stdoutBox = new System.Windows.Forms.RichTextBox();
            this.processImage = new System.ComponentModel.BackgroundWorker();
            this.toolTipNOK = new System.Windows.Forms.ToolTip(this.components);
            this.toolTipOK = new System.Windows.Forms.ToolTip(this.components);
            this.browseSource = new System.Windows.Forms.Button();
            this.icoStatus = new System.Windows.Forms.Label();
            this.btnInfo = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.groupOptions.SuspendLayout();
            this.fileTableContextMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupOptions
            // 
            this.groupOptions.Controls.Add(this.CheckImageList);
            this.groupOptions.Controls.Add(this.optOverride);
            this.groupOptions.Controls.Add(this.optCheckName);
            this.groupOptions.Controls.Add(this.resetList);
            this.groupOptions.Controls.Add(this.optTGA);
            this.groupOptions.Controls.Add(this.optPNG);
            this.groupOptions.Controls.Add(this.optJPG);
            this.groupOptions.Controls.Add(this.label1);
            this.groupOptions.Controls.Add(this.optDestDir);
            this.groupOptions.Controls.Add(this.browse);
            this.groupOptions.Controls.Add(this.optDest);
            this.groupOptions.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.groupOptions.Location = new System.Drawing.Point(617, 75);
            this.groupOptions.Name = "groupOptions";
            this.groupOptions.Size = new System.Drawing.Size(191, 298);
            this.groupOptions.TabIndex = 4;
            this.groupOptions.TabStop = false;
            this.groupOptions.Text = "Options";
            // 
            // CheckImageList
            // 
            this.CheckImageList.Location = new System.Drawing.Point(6, 148);
            this.CheckImageList.Name = "CheckImageList";
            this.CheckImageList.Size = new System.Drawing.Size(178, 23);
            this.CheckImageList.TabIndex = 15;
            this.CheckImageList.Text = "Check image list";
            this.helpTip.SetToolTip(this.CheckImageList, "Check a few parameter to determine if the members of the file list are valid");
            this.CheckImageList.UseVisualStyleBackColor = true;
            this.CheckImageList.Click += new System.EventHandler(this.CheckImageList_Click);
            // 
            // optOverride
            // 
            this.optOverride.AutoEllipsis = true;
            this.optOverride.Location = new System.Drawing.Point(6, 88);
            this.optOverride.Name = "optOverride";
            this.optOverride.Size = new System.Drawing.Size(178, 24);
            this.optOverride.TabIndex = 14;
            this.optOverride.Text = "Override existing files";
            this.helpTip.SetToolTip(this.optOverride, "If the destination file exists, it will be overridden");
            this.optOverride.UseVisualStyleBackColor = true;
            this.optOverride.CheckedChanged += new System.EventHandler(this.optOverride_CheckedChanged);
            // 
            // optCheckName
            // 
            this.optCheckName.AutoEllipsis = true;
            this.optCheckName.Location = new System.Drawing.Point(6, 118);
            this.optCheckName.Name = "optCheckName";
            this.optCheckName.Size = new System.Drawing.Size(178, 24);
            this.optCheckName.TabIndex = 13;
            this.optCheckName.Text = "Strict naming chart";
            this.helpTip.SetToolTip(this.optCheckName, "See info to know more");
            this.optCheckName.UseVisualStyleBackColor = true;
            this.optCheckName.CheckedChanged += new System.EventHandler(this.option_CheckedChanged);
            // 
            // resetList
            // 
            this.resetList.Location = new System.Drawing.Point(6, 263);
            this.resetList.Name = "resetList";
            this.resetList.Size = new System.Drawing.Size(178, 23);
            this.resetList.TabIndex = 11;
            this.resetList.Text = "Reset list";
            this.resetList.UseVisualStyleBackColor = true;
            this.resetList.Click += new System.EventHandler(this.resetList_Click);
            // 
            // optTGA
            // 
            this.optTGA.AutoEllipsis = true;
            this.optTGA.Location = new System.Drawing.Point(6, 237);
            this.optTGA.Name = "optTGA";
            this.optTGA.Size = new System.Drawing.Size(178, 24);
            this.optTGA.TabIndex = 10;
            this.optTGA.Text = "Exclude *.tga";
            this.helpTip.SetToolTip(this.optTGA, "Exclude TGAs from the list to process");
            this.optTGA.UseVisualStyleBackColor = true;
            this.optTGA.CheckedChanged += new System.EventHandler(this.option_CheckedChanged);
            // 
            // optPNG
            // 
            this.optPNG.AutoEllipsis = true;
            this.optPNG.Location = new System.Drawing.Point(6, 207);
            this.optPNG.Name = "optPNG";
            this.optPNG.Size = new System.Drawing.Size(178, 24);
            this.optPNG.TabIndex = 9;
            this.optPNG.Text = "Exclude *.png";
            this.helpTip.SetToolTip(this.optPNG, "Exclude PNGs from the list to process");
            this.optPNG.UseVisualStyleBackColor = true;
            this.optPNG.CheckedChanged += new System.EventHandler(this.option_CheckedChanged);
            // 
            // optJPG
            // 
            this.optJPG.AutoEllipsis = true;
            this.optJPG.Location = new System.Drawing.Point(6, 177);
            this.optJPG.Name = "optJPG";
            this.optJPG.Size = new System.Drawing.Size(178, 24);
            this.optJPG.TabIndex = 8;
            this.optJPG.Text = "Exclude *.jpg";
            this.helpTip.SetToolTip(this.optJPG, "Exclude JPGs from the list to process");
            this.optJPG.UseVisualStyleBackColor = true;
            this.optJPG.CheckedChanged += new System.EventHandler(this.option_CheckedChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Consolas", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.label1.Location = new System.Drawing.Point(3, 11);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(154, 14);
            this.label1.TabIndex = 7;
            this.label1.Text = "Destination directory";
            // 
            // optDestDir
            // 
            this.optDestDir.Enabled = false;
            this.optDestDir.Location = new System.Drawing.Point(6, 61);
            this.optDestDir.Name = "optDestDir";
            this.optDestDir.Size = new System.Drawing.Size(179, 20);
            this.optDestDir.TabIndex = 6;
            this.optDestDir.TextChanged += new System.EventHandler(this.optDestDir_TextChanged);
            // 
            // browse
            // 
            this.browse.BackgroundImage = global::imageToPAA.Properties.Resources.folder;
            this.browse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.browse.Location = new System.Drawing.Point(160, 32);
            this.browse.Name = "browse";
            this.browse.Size = new System.Drawing.Size(25, 25);
            this.browse.TabIndex = 5;
            this.browse.UseVisualStyleBackColor = true;
            this.browse.Click += new System.EventHandler(this.browse_Click);
            // 
            // optDest
            // 
            this.optDest.AutoSize = true;
            this.optDest.Location = new System.Drawing.Point(6, 37);
            this.optDest.Name = "optDest";
            this.optDest.Size = new System.Drawing.Size(92, 17);
            this.optDest.TabIndex = 4;
            this.optDest.Text = "use custom?";
            this.optDest.UseVisualStyleBackColor = true;
            this.optDest.CheckedChanged += new System.EventHandler(this.optDest_CheckedChanged);
            // 
            // btnValidate
            // 
            this.btnValidate.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.btnValidate.Location = new System.Drawing.Point(614, 409);
            this.btnValidate.Name = "btnValidate";
            this.btnValidate.Size = new System.Drawing.Size(194, 56);
            this.btnValidate.TabIndex = 5;
            this.btnValidate.Text = "&Process files";
            this.btnValidate.UseVisualStyleBackColor = true;
            this.btnValidate.Click += new System.EventHandler(this.btnValidate_Click);
            // 
            // barStatus
            // 
            this.barStatus.Location = new System.Drawing.Point(12, 487);
            this.barStatus.Name = "barStatus";
            this.barStatus.Size = new System.Drawing.Size(597, 20);
            this.barStatus.Step = 1;
            this.barStatus.TabIndex = 8;
            // 
            // textStatus
            // 
            this.textStatus.AutoEllipsis = true;
            this.textStatus.Font = new System.Drawing.Font("Consolas", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.textStatus.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.textStatus.Location = new System.Drawing.Point(615, 490);
            this.textStatus.Name = "textStatus";
            this.textStatus.Size = new System.Drawing.Size(162, 20);
            this.textStatus.TabIndex = 9;
            this.textStatus.Text = "Status...";
            this.textStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // fileTable
            // 
            this.fileTable.AllowDrop = true;
            this.fileTable.CheckBoxes = true;
            this.fileTable.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFileName,
            this.colFileType,
            this.colFilePath,
            this.colFileSize});
            this.fileTable.ContextMenuStrip = this.fileTableContextMenu;
            this.fileTable.FullRowSelect = true;
            this.fileTable.Location = new System.Drawing.Point(12, 14);
            this.fileTable.Name = "fileTable";
            this.fileTable.Size = new System.Drawing.Size(597, 359);
            this.fileTable.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.fileTable.TabIndex = 10;
            this.fileTable.UseCompatibleStateImageBehavior = false;
            this.fileTable.View = System.Windows.Forms.View.Details;
            this.fileTable.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.fileTable_ColumnClick);
            this.fileTable.DragDrop += new System.Windows.Forms.DragEventHandler(this.fileTable_DragDrop);
            this.fileTable.DragEnter += new System.Windows.Forms.DragEventHandler(this.dragDropInit);
            this.fileTable.KeyDown += new System.Windows.Forms.KeyEventHandler(this.fileTable_KeyDown);
            this.fileTable.MouseClick += new System.Windows.Forms.MouseEventHandler(this.fileTable_MouseClick);
            // 
            // colFileName
            // 
            this.colFileName.Text = "Name";
            this.colFileName.Width = 193;
            // 
            // colFileType
            // 
            this.colFileType.Text = "Type";
            this.colFileType.Width = 36;
            // 
            // colFilePath
            // 
            this.colFilePath.Text = "Path";
            this.colFilePath.Width = 300;
            // 
            // colFileSize
            // 
            this.colFileSize.Text = "Size";
            // 
            // fileTableContextMenu
            // 
            this.fileTableContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.openWithTexViewToolStripMenuItem,
            this.detailsToolStripMenuItem,
            this.showDetailsToolStripMenuItem,
            this.toolStripSeparator1,
            this.selectAllToolStripMenuItem,
            this.invertSelectionToolStripMenuItem,
            this.checkAllToolStripMenuItem,
            this.uncheckAllToolStripMenuItem});
            this.fileTableContextMenu.Name = "fileTableContextMenu";
            this.fileTableContextMenu.Size = new System.Drawing.Size(175, 164);
            this.fileTableContextMenu.Closed += new System.Windows.Forms.ToolStripDropDownClosedEventHandler(this.fileTableContextMenu_Closed);
            this.fileTableContextMenu.Opening += new System.ComponentModel.CancelEventHandler(this.fileTableContextMenu_Opening);
            // 
            // openWithTexViewToolStripMenuItem
            // 
            this.openWithTexViewToolStripMenuItem.Image = global::imageToPAA.Properties.Resources.tv2;
            this.openWithTexViewToolStripMenuItem.Name = "openWithTexViewToolStripMenuItem";
            this.openWithTexViewToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.openWithTexViewToolStripMenuItem.Text = "Open with TexView";
            this.openWithTexViewToolStripMenuItem.Click += new System.EventHandler(this.openInTexViewToolStripMenuItem_Click);
            // 
            // detailsToolStripMenuItem
            // 
            this.detailsToolStripMenuItem.Font = new System.Drawing.Font("Consolas", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.detailsToolStripMenuItem.Name = "detailsToolStripMenuItem";
            this.detailsToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.detailsToolStripMenuItem.Text = "details";
            // 
            // showDetailsToolStripMenuItem
            // 
            this.showDetailsToolStripMenuItem.Name = "showDetailsToolStripMenuItem";
            this.showDetailsToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.showDetailsToolStripMenuItem.Text = "Show details";
            this.showDetailsToolStripMenuItem.Click += new System.EventHandler(this.showDetailsToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(171, 6);
            // 
            // selectAllToolStripMenuItem
            // 
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            this.selectAllToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.A)));
            this.selectAllToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.selectAllToolStripMenuItem.Text = "Select All";
            this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
            // 
            // invertSelectionToolStripMenuItem
            // 
            this.invertSelectionToolStripMenuItem.Name = "invertSelectionToolStripMenuItem";
            this.invertSelectionToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.invertSelectionToolStripMenuItem.Text = "Invert selection";
            this.invertSelectionToolStripMenuItem.Click += new System.EventHandler(this.invertSelectionToolStripMenuItem_Click);
            // 
            // checkAllToolStripMenuItem
            // 
            this.checkAllToolStripMenuItem.Name = "checkAllToolStripMenuItem";
            this.checkAllToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.checkAllToolStripMenuItem.Text = "Check All";
            this.checkAllToolStripMenuItem.Click += new System.EventHandler(this.checkAllToolStripMenuItem_Click);
            // 
            // uncheckAllToolStripMenuItem
            // 
            this.uncheckAllToolStripMenuItem.Name = "uncheckAllToolStripMenuItem";
            this.uncheckAllToolStripMenuItem.Size = new System.Drawing.Size(174, 22);
            this.uncheckAllToolStripMenuItem.Text = "Uncheck all";
            this.uncheckAllToolStripMenuItem.Click += new System.EventHandler(this.uncheckAllToolStripMenuItem_Click);
            // 
            // refreshUI
            // 
            this.refreshUI.Enabled = true;
            this.refreshUI.Tick += new System.EventHandler(this.refreshUI_Tick);
            // 
            // fileCount
            // 
            this.fileCount.AutoEllipsis = true;
            this.fileCount.Font = new System.Drawing.Font("Consolas", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.fileCount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.fileCount.Location = new System.Drawing.Point(615, 470);
            this.fileCount.Name = "fileCount";
            this.fileCount.Size = new System.Drawing.Size(191, 20);
            this.fileCount.TabIndex = 13;
            this.fileCount.Text = "Status...";
            this.fileCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnCon
            // 
            this.btnCon.BackgroundImage = global::imageToPAA.Properties.Resources._default;
            this.btnCon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnCon.Enabled = false;
            this.btnCon.Location = new System.Drawing.Point(783, 379);
            this.btnCon.Name = "btnCon";
            this.btnCon.Size = new System.Drawing.Size(25, 25);
            this.btnCon.TabIndex = 17;
            this.helpTip.SetToolTip(this.btnCon, "Attach debug console");
            this.btnCon.UseVisualStyleBackColor = true;
            this.btnCon.Click += new System.EventHandler(this.btnCon_Click);
            // 
            // optSubDirs
            // 
            this.optSubDirs.Location = new System.Drawing.Point(645, 45);
            this.optSubDirs.Name = "optSubDirs";
            this.optSubDirs.Size = new System.Drawing.Size(135, 24);
            this.optSubDirs.TabIndex = 15;
            this.optSubDirs.Text = "Scan sub directories";
            this.helpTip.SetToolTip(this.optSubDirs, "This has an effect on when a new source directory is added");
            this.optSubDirs.UseVisualStyleBackColor = true;
            this.optSubDirs.CheckedChanged += new System.EventHandler(this.optSubDirs_CheckedChanged);
            // 
            // stdoutBox
            // 
            this.stdoutBox.BackColor = System.Drawing.SystemColors.Control;
            this.stdoutBox.Font = new System.Drawing.Font("Consolas", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.stdoutBox.Location = new System.Drawing.Point(12, 379);
            this.stdoutBox.Name = "stdoutBox";
            this.stdoutBox.ReadOnly = true;
            this.stdoutBox.Size = new System.Drawing.Size(597, 102);
            this.stdoutBox.TabIndex = 16;
            this.stdoutBox.Text = "";
            // 
            // toolTipNOK
            // 
            this.toolTipNOK.Active = false;
            this.toolTipNOK.BackColor = System.Drawing.Color.Orange;
            this.toolTipNOK.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning;
            this.toolTipNOK.ToolTipTitle = "Warning";
            // 
            // toolTipOK
            // 
            this.toolTipOK.Active = false;
            this.toolTipOK.BackColor = System.Drawing.Color.OliveDrab;
            this.toolTipOK.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info;
            this.toolTipOK.ToolTipTitle = "Info";
            // 
            // browseSource
            // 
            this.browseSource.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.browseSource.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.browseSource.Image = global::imageToPAA.Properties.Resources.folder;
            this.browseSource.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.browseSource.Location = new System.Drawing.Point(617, 14);
            this.browseSource.Name = "browseSource";
            this.browseSource.Size = new System.Drawing.Size(191, 28);
            this.browseSource.TabIndex = 12;
            this.browseSource.Text = "Add a source directory";
            this.browseSource.UseVisualStyleBackColor = true;
            this.browseSource.Click += new System.EventHandler(this.browseSource_Click);
            // 
            // icoStatus
            // 
            this.icoStatus.Image = global::imageToPAA.Properties.Resources.taskCanceled_ca;
            this.icoStatus.Location = new System.Drawing.Point(788, 490);
            this.icoStatus.Name = "icoStatus";
            this.icoStatus.Size = new System.Drawing.Size(20, 20);
            this.icoStatus.TabIndex = 11;
            // 
            // btnInfo
            // 
            this.btnInfo.BackgroundImage = global::imageToPAA.Properties.Resources.ico_info;
            this.btnInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnInfo.FlatAppearance.BorderSize = 0;
            this.btnInfo.Location = new System.Drawing.Point(721, 379);
            this.btnInfo.Name = "btnInfo";
            this.btnInfo.Size = new System.Drawing.Size(25, 25);
            this.btnInfo.TabIndex = 7;
            this.btnInfo.UseVisualStyleBackColor = true;
            this.btnInfo.Click += new System.EventHandler(this.btnInfo_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.BackgroundImage = global::imageToPAA.Properties.Resources.ico_help;
            this.btnHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnHelp.Location = new System.Drawing.Point(752, 379);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(25, 25);
            this.btnHelp.TabIndex = 6;
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // formMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(820, 519);
            this.Controls.Add(this.btnCon);
            this.Controls.Add(this.stdoutBox);
            this.Controls.Add(this.optSubDirs);
            this.Controls.Add(this.fileCount);
            this.Controls.Add(this.browseSource);
            this.Controls.Add(this.icoStatus);
            this.Controls.Add(this.fileTable);
            this.Controls.Add(this.textStatus);
            this.Controls.Add(this.barStatus);
            this.Controls.Add(this.btnInfo);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.btnValidate);
            this.Controls.Add(this.groupOptions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "formMain";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "ImageToPAA - Convert TGA/PNG/JPG to PAA";
            this.Load += new System.EventHandler(this.formMain_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.formMain_KeyDown);
            this.groupOptions.ResumeLayout(false);
            this.groupOptions.PerformLayout();
            this.fileTableContextMenu.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupOptions;
        private System.Windows.Forms.Button btnValidate;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Button btnInfo;
        private System.Windows.Forms.TextBox optDestDir;
        private System.Windows.Forms.Button browse;
        private System.Windows.Forms.CheckBox optDest;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ProgressBar barStatus;
        private System.Windows.Forms.Label textStatus;
        private System.Windows.Forms.CheckBox optJPG;
        private System.Windows.Forms.CheckBox optTGA;
        private System.Windows.Forms.CheckBox optPNG;

        #region Variables for replacement (Debug Mode)

        private System.Windows.Forms.ListView fileTable;
        private System.Windows.Forms.ColumnHeader colFileName;
        private System.Windows.Forms.ColumnHeader colFilePath;
        private System.Windows.Forms.ColumnHeader colFileType;
        private System.Windows.Forms.Label icoStatus;
        private System.Windows.Forms.Button browseSource;
        private System.Windows.Forms.Timer refreshUI;
        private System.Windows.Forms.Label fileCount;
        private System.Windows.Forms.Button resetList;

        #endregion Variables for replacement (Debug Mode)

        private System.Windows.Forms.CheckBox optCheckName;
        private System.Windows.Forms.ToolTip helpTip;
        private System.Windows.Forms.CheckBox optSubDirs;
        private System.Windows.Forms.RichTextBox stdoutBox;
        private System.Windows.Forms.ContextMenuStrip fileTableContextMenu;
        private System.Windows.Forms.CheckBox optOverride;
        private System.ComponentModel.BackgroundWorker processImage;
        private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem invertSelectionToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem checkAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uncheckAllToolStripMenuItem;
        private System.Windows.Forms.ColumnHeader colFileSize;
        private System.Windows.Forms.ToolStripMenuItem openWithTexViewToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem detailsToolStripMenuItem;
        private System.Windows.Forms.Button CheckImageList;
        private System.Windows.Forms.ToolStripMenuItem showDetailsToolStripMenuItem;
        private System.Windows.Forms.ToolTip toolTipNOK;
        private System.Windows.Forms.ToolTip toolTipOK;
        private System.Windows.Forms.Button btnCon;
    }
}
