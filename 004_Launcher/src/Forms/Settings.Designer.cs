namespace Launcher.Forms
{
    partial class Settings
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Settings));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonSave = new System.Windows.Forms.Button();
            this.tabPageWorkbench = new System.Windows.Forms.TabPage();
            this.tabPageGeneral = new System.Windows.Forms.TabPage();
            this.checkBoxDriveSession = new System.Windows.Forms.CheckBox();
            this.mountNever = new System.Windows.Forms.RadioButton();
            this.mountTools = new System.Windows.Forms.RadioButton();
            this.label5 = new System.Windows.Forms.Label();
            this.textBoxGamePath = new System.Windows.Forms.TextBox();
            this.checkBoxGameDefault = new System.Windows.Forms.CheckBox();
            this.buttonGameBrowse = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.textBoxDrivePath = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBoxDriveLetter = new System.Windows.Forms.ComboBox();
            this.checkBoxDriveDefault = new System.Windows.Forms.CheckBox();
            this.buttonDriveBrowse = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.tabPageBuldozer = new System.Windows.Forms.TabPage();
            this.tabPageLauncher = new System.Windows.Forms.TabPage();
            this.checkBoxRunOnStartup = new System.Windows.Forms.CheckBox();
            this.label6 = new System.Windows.Forms.Label();
            this.checkBoxHide = new System.Windows.Forms.CheckBox();
            this.browseFolder = new System.Windows.Forms.FolderBrowserDialog();
            this.toolTipDefault = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.tabPageGeneral.SuspendLayout();
            this.tabControl.SuspendLayout();
            this.tabPageLauncher.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 96F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200F));
            this.tableLayoutPanel1.Controls.Add(this.buttonCancel, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.buttonSave, 2, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 301);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(496, 38);
            this.tableLayoutPanel1.TabIndex = 2;
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonCancel.Location = new System.Drawing.Point(3, 3);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(194, 32);
            this.buttonCancel.TabIndex = 0;
            this.buttonCancel.Text = "&Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonSave
            // 
            this.buttonSave.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonSave.Location = new System.Drawing.Point(299, 3);
            this.buttonSave.Name = "buttonSave";
            this.buttonSave.Size = new System.Drawing.Size(194, 32);
            this.buttonSave.TabIndex = 1;
            this.buttonSave.Text = "&Apply";
            this.buttonSave.UseVisualStyleBackColor = true;
            this.buttonSave.Click += new System.EventHandler(this.buttonSave_Click);
            // 
            // tabPageWorkbench
            // 
            this.tabPageWorkbench.Location = new System.Drawing.Point(4, 22);
            this.tabPageWorkbench.Name = "tabPageWorkbench";
            this.tabPageWorkbench.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageWorkbench.Size = new System.Drawing.Size(488, 275);
            this.tabPageWorkbench.TabIndex = 2;
            this.tabPageWorkbench.Text = "Workbench";
            this.tabPageWorkbench.UseVisualStyleBackColor = true;
            // 
            // tabPageGeneral
            // 
            this.tabPageGeneral.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageGeneral.Controls.Add(this.checkBoxDriveSession);
            this.tabPageGeneral.Controls.Add(this.mountNever);
            this.tabPageGeneral.Controls.Add(this.mountTools);
            this.tabPageGeneral.Controls.Add(this.label5);
            this.tabPageGeneral.Controls.Add(this.textBoxGamePath);
            this.tabPageGeneral.Controls.Add(this.checkBoxGameDefault);
            this.tabPageGeneral.Controls.Add(this.buttonGameBrowse);
            this.tabPageGeneral.Controls.Add(this.label4);
            this.tabPageGeneral.Controls.Add(this.textBoxDrivePath);
            this.tabPageGeneral.Controls.Add(this.label3);
            this.tabPageGeneral.Controls.Add(this.label2);
            this.tabPageGeneral.Controls.Add(this.comboBoxDriveLetter);
            this.tabPageGeneral.Controls.Add(this.checkBoxDriveDefault);
            this.tabPageGeneral.Controls.Add(this.buttonDriveBrowse);
            this.tabPageGeneral.Controls.Add(this.label1);
            this.tabPageGeneral.Location = new System.Drawing.Point(4, 22);
            this.tabPageGeneral.Name = "tabPageGeneral";
            this.tabPageGeneral.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageGeneral.Size = new System.Drawing.Size(488, 275);
            this.tabPageGeneral.TabIndex = 0;
            this.tabPageGeneral.Text = "General";
            // 
            // checkBoxDriveSession
            // 
            this.checkBoxDriveSession.AutoSize = true;
            this.checkBoxDriveSession.Location = new System.Drawing.Point(280, 27);
            this.checkBoxDriveSession.Name = "checkBoxDriveSession";
            this.checkBoxDriveSession.Size = new System.Drawing.Size(187, 17);
            this.checkBoxDriveSession.TabIndex = 130;
            this.checkBoxDriveSession.Text = "Mount the project drive on Startup";
            this.checkBoxDriveSession.UseVisualStyleBackColor = true;
            // 
            // mountNever
            // 
            this.mountNever.Checked = true;
            this.mountNever.Location = new System.Drawing.Point(280, 201);
            this.mountNever.Name = "mountNever";
            this.mountNever.Size = new System.Drawing.Size(200, 20);
            this.mountNever.TabIndex = 128;
            this.mountNever.TabStop = true;
            this.mountNever.Text = "Never";
            this.mountNever.UseVisualStyleBackColor = true;
            this.mountNever.CheckedChanged += new System.EventHandler(this.ProjectDriveMountOption);
            // 
            // mountTools
            // 
            this.mountTools.Location = new System.Drawing.Point(11, 201);
            this.mountTools.Name = "mountTools";
            this.mountTools.Size = new System.Drawing.Size(200, 20);
            this.mountTools.TabIndex = 127;
            this.mountTools.TabStop = true;
            this.mountTools.Text = "Startup of the Tools";
            this.mountTools.UseVisualStyleBackColor = true;
            this.mountTools.CheckedChanged += new System.EventHandler(this.ProjectDriveMountOption);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(8, 185);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(180, 13);
            this.label5.TabIndex = 126;
            this.label5.Text = "Automatic mount of the Project Drive";
            // 
            // textBoxGamePath
            // 
            this.textBoxGamePath.Location = new System.Drawing.Point(11, 136);
            this.textBoxGamePath.Name = "textBoxGamePath";
            this.textBoxGamePath.Size = new System.Drawing.Size(448, 20);
            this.textBoxGamePath.TabIndex = 121;
            this.textBoxGamePath.Validated += new System.EventHandler(this.textBoxGamePath_Validated);
            // 
            // checkBoxGameDefault
            // 
            this.checkBoxGameDefault.AutoSize = true;
            this.checkBoxGameDefault.Location = new System.Drawing.Point(420, 116);
            this.checkBoxGameDefault.Name = "checkBoxGameDefault";
            this.checkBoxGameDefault.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.checkBoxGameDefault.Size = new System.Drawing.Size(60, 17);
            this.checkBoxGameDefault.TabIndex = 120;
            this.checkBoxGameDefault.Text = "Default";
            this.checkBoxGameDefault.UseVisualStyleBackColor = true;
            this.checkBoxGameDefault.CheckedChanged += new System.EventHandler(this.checkBoxGameDefault_CheckedChanged);
            // 
            // buttonGameBrowse
            // 
            this.buttonGameBrowse.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonGameBrowse.BackgroundImage")));
            this.buttonGameBrowse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonGameBrowse.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonGameBrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonGameBrowse.Location = new System.Drawing.Point(461, 136);
            this.buttonGameBrowse.Margin = new System.Windows.Forms.Padding(0);
            this.buttonGameBrowse.Name = "buttonGameBrowse";
            this.buttonGameBrowse.Size = new System.Drawing.Size(20, 20);
            this.buttonGameBrowse.TabIndex = 119;
            this.buttonGameBrowse.TabStop = false;
            this.buttonGameBrowse.UseVisualStyleBackColor = true;
            this.buttonGameBrowse.Click += new System.EventHandler(this.buttonGameBrowse_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(8, 120);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(135, 13);
            this.label4.TabIndex = 118;
            this.label4.Text = "Path to the Game Directory";
            // 
            // textBoxDrivePath
            // 
            this.textBoxDrivePath.Location = new System.Drawing.Point(11, 78);
            this.textBoxDrivePath.Name = "textBoxDrivePath";
            this.textBoxDrivePath.Size = new System.Drawing.Size(448, 20);
            this.textBoxDrivePath.TabIndex = 117;
            this.textBoxDrivePath.Validated += new System.EventHandler(this.textBoxDrivePath_Validated);
            // 
            // label3
            // 
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.label3.Location = new System.Drawing.Point(7, 3);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(474, 25);
            this.label3.TabIndex = 116;
            this.label3.Text = "Work Drive";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(8, 28);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(62, 13);
            this.label2.TabIndex = 115;
            this.label2.Text = "Drive Letter";
            // 
            // comboBoxDriveLetter
            // 
            this.comboBoxDriveLetter.FormattingEnabled = true;
            this.comboBoxDriveLetter.Items.AddRange(new object[] {
            "P:\\"});
            this.comboBoxDriveLetter.Location = new System.Drawing.Point(127, 25);
            this.comboBoxDriveLetter.Name = "comboBoxDriveLetter";
            this.comboBoxDriveLetter.Size = new System.Drawing.Size(66, 21);
            this.comboBoxDriveLetter.TabIndex = 114;
            this.comboBoxDriveLetter.SelectionChangeCommitted += new System.EventHandler(this.setting_Validated);
            // 
            // checkBoxDriveDefault
            // 
            this.checkBoxDriveDefault.AutoSize = true;
            this.checkBoxDriveDefault.Location = new System.Drawing.Point(420, 58);
            this.checkBoxDriveDefault.Name = "checkBoxDriveDefault";
            this.checkBoxDriveDefault.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.checkBoxDriveDefault.Size = new System.Drawing.Size(60, 17);
            this.checkBoxDriveDefault.TabIndex = 113;
            this.checkBoxDriveDefault.Text = "Default";
            this.checkBoxDriveDefault.UseVisualStyleBackColor = true;
            this.checkBoxDriveDefault.CheckedChanged += new System.EventHandler(this.checkBoxDriveDefault_CheckedChanged);
            // 
            // buttonDriveBrowse
            // 
            this.buttonDriveBrowse.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonDriveBrowse.BackgroundImage")));
            this.buttonDriveBrowse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonDriveBrowse.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonDriveBrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonDriveBrowse.Location = new System.Drawing.Point(461, 78);
            this.buttonDriveBrowse.Margin = new System.Windows.Forms.Padding(0);
            this.buttonDriveBrowse.Name = "buttonDriveBrowse";
            this.buttonDriveBrowse.Size = new System.Drawing.Size(20, 20);
            this.buttonDriveBrowse.TabIndex = 111;
            this.buttonDriveBrowse.TabStop = false;
            this.buttonDriveBrowse.UseVisualStyleBackColor = true;
            this.buttonDriveBrowse.Click += new System.EventHandler(this.buttonDriveBrowse_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(8, 62);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(123, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Path to the Project Drive";
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabPageGeneral);
            this.tabControl.Controls.Add(this.tabPageWorkbench);
            this.tabControl.Controls.Add(this.tabPageBuldozer);
            this.tabControl.Controls.Add(this.tabPageLauncher);
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.Location = new System.Drawing.Point(0, 0);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(496, 301);
            this.tabControl.TabIndex = 1;
            // 
            // tabPageBuldozer
            // 
            this.tabPageBuldozer.Location = new System.Drawing.Point(4, 22);
            this.tabPageBuldozer.Name = "tabPageBuldozer";
            this.tabPageBuldozer.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageBuldozer.Size = new System.Drawing.Size(488, 275);
            this.tabPageBuldozer.TabIndex = 3;
            this.tabPageBuldozer.Text = "Buldozer";
            this.tabPageBuldozer.UseVisualStyleBackColor = true;
            // 
            // tabPageLauncher
            // 
            this.tabPageLauncher.Controls.Add(this.checkBoxRunOnStartup);
            this.tabPageLauncher.Controls.Add(this.label6);
            this.tabPageLauncher.Controls.Add(this.checkBoxHide);
            this.tabPageLauncher.Location = new System.Drawing.Point(4, 22);
            this.tabPageLauncher.Name = "tabPageLauncher";
            this.tabPageLauncher.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageLauncher.Size = new System.Drawing.Size(488, 275);
            this.tabPageLauncher.TabIndex = 4;
            this.tabPageLauncher.Text = "Launcher";
            this.tabPageLauncher.UseVisualStyleBackColor = true;
            // 
            // checkBoxRunOnStartup
            // 
            this.checkBoxRunOnStartup.AutoSize = true;
            this.checkBoxRunOnStartup.Location = new System.Drawing.Point(8, 33);
            this.checkBoxRunOnStartup.Name = "checkBoxRunOnStartup";
            this.checkBoxRunOnStartup.Size = new System.Drawing.Size(98, 17);
            this.checkBoxRunOnStartup.TabIndex = 118;
            this.checkBoxRunOnStartup.Text = "Run on Startup";
            this.checkBoxRunOnStartup.UseVisualStyleBackColor = true;
            // 
            // label6
            // 
            this.label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.label6.Location = new System.Drawing.Point(3, 3);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(474, 27);
            this.label6.TabIndex = 117;
            this.label6.Text = "Tools Launcher";
            // 
            // checkBoxHide
            // 
            this.checkBoxHide.AutoSize = true;
            this.checkBoxHide.Location = new System.Drawing.Point(8, 56);
            this.checkBoxHide.Name = "checkBoxHide";
            this.checkBoxHide.Size = new System.Drawing.Size(96, 17);
            this.checkBoxHide.TabIndex = 0;
            this.checkBoxHide.Text = "Start minimized";
            this.checkBoxHide.UseVisualStyleBackColor = true;
            // 
            // browseFolder
            // 
            this.browseFolder.RootFolder = System.Environment.SpecialFolder.MyComputer;
            // 
            // toolTipDefault
            // 
            this.toolTipDefault.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.toolTipDefault.ForeColor = System.Drawing.SystemColors.Highlight;
            this.toolTipDefault.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info;
            // 
            // Settings
            // 
            this.AcceptButton = this.buttonSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(496, 339);
            this.Controls.Add(this.tabControl);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Settings";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Settings";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Settings_FormClosing);
            this.Load += new System.EventHandler(this.Settings_Load);
            this.Shown += new System.EventHandler(this.Settings_Shown);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tabPageGeneral.ResumeLayout(false);
            this.tabPageGeneral.PerformLayout();
            this.tabControl.ResumeLayout(false);
            this.tabPageLauncher.ResumeLayout(false);
            this.tabPageLauncher.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonSave;
        private System.Windows.Forms.TabPage tabPageWorkbench;
        private System.Windows.Forms.TabPage tabPageGeneral;
        private System.Windows.Forms.TabControl tabControl;
        private System.Windows.Forms.TabPage tabPageBuldozer;
        private System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button buttonDriveBrowse;
        private System.Windows.Forms.CheckBox checkBoxDriveDefault;
        private System.Windows.Forms.FolderBrowserDialog browseFolder;
        private System.Windows.Forms.TextBox textBoxDrivePath;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox comboBoxDriveLetter;
        private System.Windows.Forms.TextBox textBoxGamePath;
        private System.Windows.Forms.CheckBox checkBoxGameDefault;
        internal System.Windows.Forms.Button buttonGameBrowse;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.RadioButton mountNever;
        private System.Windows.Forms.RadioButton mountTools;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TabPage tabPageLauncher;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.CheckBox checkBoxHide;
        private System.Windows.Forms.ToolTip toolTipDefault;
        private System.Windows.Forms.CheckBox checkBoxDriveSession;
        private System.Windows.Forms.CheckBox checkBoxRunOnStartup;
    }
}
