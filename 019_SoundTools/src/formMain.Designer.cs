namespace SoundTools
{
    partial class formMain
    {
        /// <summary>
        /// Variable nécessaire au concepteur.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Nettoyage des ressources utilisées.
        /// </summary>
        /// <param name="disposing">true si les ressources managées doivent être supprimées ; sinon, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Code généré par le Concepteur Windows Form

        /// <summary>
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formMain));
            this.showDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.invertSelectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.checkAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.uncheckAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.refreshUI = new System.Windows.Forms.Timer(this.components);
            this.fileCount = new System.Windows.Forms.Label();
            this.helpTip = new System.Windows.Forms.ToolTip(this.components);
            this.optSubDirs = new System.Windows.Forms.CheckBox();
            this.CheckImageList = new System.Windows.Forms.Button();
            this.optOverride = new System.Windows.Forms.CheckBox();
            this.optStereo = new System.Windows.Forms.CheckBox();
            this.optCompression = new System.Windows.Forms.ComboBox();
            this.btnCon = new System.Windows.Forms.Button();
            this.stdoutBox = new System.Windows.Forms.RichTextBox();
            this.toolTipNOK = new System.Windows.Forms.ToolTip(this.components);
            this.toolTipOK = new System.Windows.Forms.ToolTip(this.components);
            this.icoStatus = new System.Windows.Forms.Label();
            this.fileTableContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.playSoundToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.groupOptions = new System.Windows.Forms.GroupBox();
            this.optWSS = new System.Windows.Forms.RadioButton();
            this.optWAV = new System.Windows.Forms.RadioButton();
            this.resetList = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.optDestDir = new System.Windows.Forms.TextBox();
            this.browse = new System.Windows.Forms.Button();
            this.optDest = new System.Windows.Forms.CheckBox();
            this.fileTable = new System.Windows.Forms.ListView();
            this.colFileName = new System.Windows.Forms.ColumnHeader();
            this.colFileType = new System.Windows.Forms.ColumnHeader();
            this.colFilePath = new System.Windows.Forms.ColumnHeader();
            this.colFileSize = new System.Windows.Forms.ColumnHeader();
            this.colChannels = new System.Windows.Forms.ColumnHeader();
            this.textStatus = new System.Windows.Forms.Label();
            this.barStatus = new System.Windows.Forms.ProgressBar();
            this.btnValidate = new System.Windows.Forms.Button();
            this.browseSource = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnInfo = new System.Windows.Forms.Button();
            this.fileTableContextMenu.SuspendLayout();
            this.groupOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // showDetailsToolStripMenuItem
            // 
            this.showDetailsToolStripMenuItem.Name = "showDetailsToolStripMenuItem";
            this.showDetailsToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.showDetailsToolStripMenuItem.Text = "Show details";
            this.showDetailsToolStripMenuItem.Click += new System.EventHandler(this.showDetailsToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(161, 6);
            // 
            // selectAllToolStripMenuItem
            // 
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            this.selectAllToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.A)));
            this.selectAllToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.selectAllToolStripMenuItem.Text = "Select All";
            this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
            // 
            // invertSelectionToolStripMenuItem
            // 
            this.invertSelectionToolStripMenuItem.Name = "invertSelectionToolStripMenuItem";
            this.invertSelectionToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.invertSelectionToolStripMenuItem.Text = "Invert selection";
            this.invertSelectionToolStripMenuItem.Click += new System.EventHandler(this.invertSelectionToolStripMenuItem_Click);
            // 
            // checkAllToolStripMenuItem
            // 
            this.checkAllToolStripMenuItem.Name = "checkAllToolStripMenuItem";
            this.checkAllToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.checkAllToolStripMenuItem.Text = "Check All";
            this.checkAllToolStripMenuItem.Click += new System.EventHandler(this.checkAllToolStripMenuItem_Click);
            // 
            // uncheckAllToolStripMenuItem
            // 
            this.uncheckAllToolStripMenuItem.Name = "uncheckAllToolStripMenuItem";
            this.uncheckAllToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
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
            this.fileCount.Location = new System.Drawing.Point(615, 467);
            this.fileCount.Name = "fileCount";
            this.fileCount.Size = new System.Drawing.Size(191, 20);
            this.fileCount.TabIndex = 27;
            this.fileCount.Text = "Status...";
            this.fileCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // optSubDirs
            // 
            this.optSubDirs.Location = new System.Drawing.Point(645, 42);
            this.optSubDirs.Name = "optSubDirs";
            this.optSubDirs.Size = new System.Drawing.Size(135, 24);
            this.optSubDirs.TabIndex = 28;
            this.optSubDirs.Text = "Scan sub directories";
            this.helpTip.SetToolTip(this.optSubDirs, "This has an effect on when a new source directory is added");
            this.optSubDirs.UseVisualStyleBackColor = true;
            this.optSubDirs.CheckedChanged += new System.EventHandler(this.optSubDirs_CheckedChanged);
            // 
            // CheckImageList
            // 
            this.CheckImageList.Location = new System.Drawing.Point(6, 118);
            this.CheckImageList.Name = "CheckImageList";
            this.CheckImageList.Size = new System.Drawing.Size(178, 23);
            this.CheckImageList.TabIndex = 15;
            this.CheckImageList.Text = "Check file list";
            this.helpTip.SetToolTip(this.CheckImageList, "Check a few parameter to determine if the members of the file list are valid");
            this.CheckImageList.UseVisualStyleBackColor = true;
            this.CheckImageList.Visible = false;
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
            // optStereo
            // 
            this.optStereo.AutoSize = true;
            this.optStereo.Location = new System.Drawing.Point(6, 156);
            this.optStereo.Name = "optStereo";
            this.optStereo.Size = new System.Drawing.Size(164, 17);
            this.optStereo.TabIndex = 17;
            this.optStereo.Text = "Stereo samples encoding";
            this.helpTip.SetToolTip(this.optStereo, "Will perform a stereo encoding when appropriate");
            this.optStereo.UseVisualStyleBackColor = true;
            this.optStereo.CheckedChanged += new System.EventHandler(this.optStereo_CheckedChanged);
            // 
            // optCompression
            // 
            this.optCompression.FormattingEnabled = true;
            this.optCompression.Items.AddRange(new object[] {
            "8b deltapack (default)",
            "4b deltapack (voice)"});
            this.optCompression.Location = new System.Drawing.Point(6, 179);
            this.optCompression.Name = "optCompression";
            this.optCompression.Size = new System.Drawing.Size(178, 21);
            this.optCompression.TabIndex = 18;
            this.helpTip.SetToolTip(this.optCompression, "Compression method");
            this.optCompression.SelectedIndexChanged += new System.EventHandler(this.optCompression_SelectedIndexChanged);
            // 
            // btnCon
            // 
            this.btnCon.BackgroundImage = global::SoundTools.Properties.Resources._default;
            this.btnCon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnCon.Enabled = false;
            this.btnCon.Location = new System.Drawing.Point(783, 376);
            this.btnCon.Name = "btnCon";
            this.btnCon.Size = new System.Drawing.Size(25, 25);
            this.btnCon.TabIndex = 30;
            this.helpTip.SetToolTip(this.btnCon, "Attach debug console");
            this.btnCon.UseVisualStyleBackColor = true;
            // 
            // stdoutBox
            // 
            this.stdoutBox.BackColor = System.Drawing.SystemColors.Control;
            this.stdoutBox.Font = new System.Drawing.Font("Consolas", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.stdoutBox.Location = new System.Drawing.Point(12, 376);
            this.stdoutBox.Name = "stdoutBox";
            this.stdoutBox.ReadOnly = true;
            this.stdoutBox.Size = new System.Drawing.Size(597, 102);
            this.stdoutBox.TabIndex = 29;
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
            // icoStatus
            // 
            this.icoStatus.Location = new System.Drawing.Point(788, 487);
            this.icoStatus.Name = "icoStatus";
            this.icoStatus.Size = new System.Drawing.Size(20, 20);
            this.icoStatus.TabIndex = 25;
            // 
            // fileTableContextMenu
            // 
            this.fileTableContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.playSoundToolStripMenuItem,
            this.showDetailsToolStripMenuItem,
            this.toolStripSeparator1,
            this.selectAllToolStripMenuItem,
            this.invertSelectionToolStripMenuItem,
            this.checkAllToolStripMenuItem,
            this.uncheckAllToolStripMenuItem});
            this.fileTableContextMenu.Name = "fileTableContextMenu";
            this.fileTableContextMenu.Size = new System.Drawing.Size(165, 142);
            this.fileTableContextMenu.Opening += new System.ComponentModel.CancelEventHandler(this.fileTableContextMenu_Opening);
            // 
            // playSoundToolStripMenuItem
            // 
            this.playSoundToolStripMenuItem.Name = "playSoundToolStripMenuItem";
            this.playSoundToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            this.playSoundToolStripMenuItem.Text = "Play sound";
            this.playSoundToolStripMenuItem.Click += new System.EventHandler(this.playSoundToolStripMenuItem_Click);
            // 
            // groupOptions
            // 
            this.groupOptions.Controls.Add(this.optWSS);
            this.groupOptions.Controls.Add(this.optWAV);
            this.groupOptions.Controls.Add(this.optCompression);
            this.groupOptions.Controls.Add(this.optStereo);
            this.groupOptions.Controls.Add(this.CheckImageList);
            this.groupOptions.Controls.Add(this.optOverride);
            this.groupOptions.Controls.Add(this.resetList);
            this.groupOptions.Controls.Add(this.label1);
            this.groupOptions.Controls.Add(this.optDestDir);
            this.groupOptions.Controls.Add(this.browse);
            this.groupOptions.Controls.Add(this.optDest);
            this.groupOptions.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.groupOptions.Location = new System.Drawing.Point(617, 72);
            this.groupOptions.Name = "groupOptions";
            this.groupOptions.Size = new System.Drawing.Size(191, 298);
            this.groupOptions.TabIndex = 18;
            this.groupOptions.TabStop = false;
            this.groupOptions.Text = "Options";
            // 
            // optWSS
            // 
            this.optWSS.AutoSize = true;
            this.optWSS.Enabled = false;
            this.optWSS.Location = new System.Drawing.Point(7, 230);
            this.optWSS.Name = "optWSS";
            this.optWSS.Size = new System.Drawing.Size(163, 17);
            this.optWSS.TabIndex = 20;
            this.optWSS.TabStop = true;
            this.optWSS.Text = "convert from WSS to WAV";
            this.optWSS.UseVisualStyleBackColor = true;
            this.optWSS.CheckedChanged += new System.EventHandler(this.optSourceFormat_changed);
            // 
            // optWAV
            // 
            this.optWAV.AutoSize = true;
            this.optWAV.Location = new System.Drawing.Point(7, 207);
            this.optWAV.Name = "optWAV";
            this.optWAV.Size = new System.Drawing.Size(163, 17);
            this.optWAV.TabIndex = 19;
            this.optWAV.TabStop = true;
            this.optWAV.Text = "convert from WAV to WSS";
            this.optWAV.UseVisualStyleBackColor = true;
            this.optWAV.CheckedChanged += new System.EventHandler(this.optSourceFormat_changed);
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
            this.browse.BackgroundImage = global::SoundTools.Properties.Resources.folder;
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
            // fileTable
            // 
            this.fileTable.AllowDrop = true;
            this.fileTable.CheckBoxes = true;
            this.fileTable.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFileName,
            this.colFileType,
            this.colFilePath,
            this.colFileSize,
            this.colChannels});
            this.fileTable.ContextMenuStrip = this.fileTableContextMenu;
            this.fileTable.FullRowSelect = true;
            this.fileTable.Location = new System.Drawing.Point(12, 11);
            this.fileTable.Name = "fileTable";
            this.fileTable.Size = new System.Drawing.Size(597, 359);
            this.fileTable.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.fileTable.TabIndex = 24;
            this.fileTable.UseCompatibleStateImageBehavior = false;
            this.fileTable.View = System.Windows.Forms.View.Details;
            this.fileTable.DragDrop += fileTable_DragDrop;
            this.fileTable.DragEnter += dragDropInit;
            this.fileTable.KeyDown += new System.Windows.Forms.KeyEventHandler(this.fileTable_KeyDown);
            this.fileTable.MouseClick += new System.Windows.Forms.MouseEventHandler(this.fileTable_MouseClick);
            // 
            // colFileName
            // 
            this.colFileName.Text = "Name";
            this.colFileName.Width = 180;
            // 
            // colFileType
            // 
            this.colFileType.Text = "Type";
            this.colFileType.Width = 36;
            // 
            // colFilePath
            // 
            this.colFilePath.Text = "Path";
            this.colFilePath.Width = 245;
            // 
            // colFileSize
            // 
            this.colFileSize.Text = "Size";
            // 
            // colChannels
            // 
            this.colChannels.Text = "Channels";
            this.colChannels.Width = 57;
            // 
            // textStatus
            // 
            this.textStatus.AutoEllipsis = true;
            this.textStatus.Font = new System.Drawing.Font("Consolas", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.textStatus.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.textStatus.Location = new System.Drawing.Point(615, 487);
            this.textStatus.Name = "textStatus";
            this.textStatus.Size = new System.Drawing.Size(162, 20);
            this.textStatus.TabIndex = 23;
            this.textStatus.Text = "Status...";
            this.textStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // barStatus
            // 
            this.barStatus.Location = new System.Drawing.Point(12, 484);
            this.barStatus.Name = "barStatus";
            this.barStatus.Size = new System.Drawing.Size(597, 20);
            this.barStatus.Step = 1;
            this.barStatus.TabIndex = 22;
            // 
            // btnValidate
            // 
            this.btnValidate.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.btnValidate.Location = new System.Drawing.Point(614, 406);
            this.btnValidate.Name = "btnValidate";
            this.btnValidate.Size = new System.Drawing.Size(194, 56);
            this.btnValidate.TabIndex = 19;
            this.btnValidate.Text = "&Process files";
            this.btnValidate.UseVisualStyleBackColor = true;
            this.btnValidate.Click += new System.EventHandler(this.btnValidate_Click);
            // 
            // browseSource
            // 
            this.browseSource.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.browseSource.Font = new System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.browseSource.Image = global::SoundTools.Properties.Resources.folder;
            this.browseSource.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.browseSource.Location = new System.Drawing.Point(617, 11);
            this.browseSource.Name = "browseSource";
            this.browseSource.Size = new System.Drawing.Size(191, 28);
            this.browseSource.TabIndex = 26;
            this.browseSource.Text = "Add a source directory";
            this.browseSource.UseVisualStyleBackColor = true;
            this.browseSource.Click += new System.EventHandler(this.browseSource_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.BackgroundImage = global::SoundTools.Properties.Resources.ico_help;
            this.btnHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnHelp.Location = new System.Drawing.Point(752, 376);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(25, 25);
            this.btnHelp.TabIndex = 20;
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // btnInfo
            // 
            this.btnInfo.BackgroundImage = global::SoundTools.Properties.Resources.ico_info;
            this.btnInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnInfo.Enabled = false;
            this.btnInfo.FlatAppearance.BorderSize = 0;
            this.btnInfo.Location = new System.Drawing.Point(721, 376);
            this.btnInfo.Name = "btnInfo";
            this.btnInfo.Size = new System.Drawing.Size(25, 25);
            this.btnInfo.TabIndex = 21;
            this.btnInfo.UseVisualStyleBackColor = true;
            // 
            // formMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(820, 519);
            this.Controls.Add(this.fileCount);
            this.Controls.Add(this.btnCon);
            this.Controls.Add(this.stdoutBox);
            this.Controls.Add(this.optSubDirs);
            this.Controls.Add(this.browseSource);
            this.Controls.Add(this.icoStatus);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.groupOptions);
            this.Controls.Add(this.btnInfo);
            this.Controls.Add(this.fileTable);
            this.Controls.Add(this.textStatus);
            this.Controls.Add(this.barStatus);
            this.Controls.Add(this.btnValidate);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "formMain";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "Sound Tools - WSS <-> WAV converter";
            this.Load += new System.EventHandler(this.formMain_Load);
            this.fileTableContextMenu.ResumeLayout(false);
            this.groupOptions.ResumeLayout(false);
            this.groupOptions.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ToolStripMenuItem showDetailsToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem invertSelectionToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem checkAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uncheckAllToolStripMenuItem;
        private System.Windows.Forms.Timer refreshUI;
        private System.Windows.Forms.Label fileCount;
        private System.Windows.Forms.ToolTip helpTip;
        private System.Windows.Forms.Button btnCon;
        private System.Windows.Forms.CheckBox optSubDirs;
        private System.Windows.Forms.Button CheckImageList;
        private System.Windows.Forms.CheckBox optOverride;
        private System.Windows.Forms.RichTextBox stdoutBox;
        private System.Windows.Forms.ToolTip toolTipNOK;
        private System.Windows.Forms.ToolTip toolTipOK;
        private System.Windows.Forms.Button browseSource;
        private System.Windows.Forms.Label icoStatus;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.ContextMenuStrip fileTableContextMenu;
        private System.Windows.Forms.GroupBox groupOptions;
        private System.Windows.Forms.Button resetList;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox optDestDir;
        private System.Windows.Forms.Button browse;
        private System.Windows.Forms.CheckBox optDest;
        private System.Windows.Forms.Button btnInfo;
        private System.Windows.Forms.ListView fileTable;
        private System.Windows.Forms.ColumnHeader colFileName;
        private System.Windows.Forms.ColumnHeader colFileType;
        private System.Windows.Forms.ColumnHeader colFilePath;
        private System.Windows.Forms.ColumnHeader colFileSize;
        private System.Windows.Forms.Label textStatus;
        private System.Windows.Forms.ProgressBar barStatus;
        private System.Windows.Forms.Button btnValidate;
        private System.Windows.Forms.ColumnHeader colChannels;
        private System.Windows.Forms.CheckBox optStereo;
        private System.Windows.Forms.ComboBox optCompression;
        private System.Windows.Forms.RadioButton optWSS;
        private System.Windows.Forms.RadioButton optWAV;
        private System.Windows.Forms.ToolStripMenuItem playSoundToolStripMenuItem;
    }
}
