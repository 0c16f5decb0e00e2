using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using LibCommon;
using LibCommon.Extension_methods;

using static Launcher.Helpers.Windows;
using static Launcher.Helpers.Tools;
using Launcher.Themes;

namespace Launcher.Forms
{
    public partial class Settings : Form
    {
        private bool _restart;
        private StartUpItem _startUpWorkdrive;
        private StartUpItem _startUpLauncher;
        private bool _dismountPAction;
        private bool _dismountPNotif;
        private bool _settingChanged;

        public Settings()
        {
            Logger.Log.Debug("Initialization Settings...");

            InitializeComponent();

            // Apply Theme's colors and font
            Generic.Initialize(this, FormType.Form);
        }

        private void Settings_Load(object sender, EventArgs e)
        {
            checkBoxDriveSession.Enabled = false;

            // General
            comboBoxDriveLetter.Text = $@"{Config.IniGet("ProjectDrive", "letter", "")}:\";
            // The Default box is the inverse of the stored "user" flag.
            checkBoxDriveDefault.Checked = !Config.IniGet("ProjectDrive", "user", "").ToBool(false);
            textBoxDrivePath.Text = Config.WorkDirPath;
            comboBoxDriveLetter.Text = $@"{Config.WorkDriveLetter}:\";

            // Offers only letters with no drive present: "A:".."Z:" minus each drive name without
            // its backslash, so with C:\ and D:\ mounted the list holds A:\, B:\, E:\ … Z:\.
            Enumerable.Range(65, 26).Select(i => $"{(char)i}:").Except(DriveInfo.GetDrives().Select(s => s.Name.Replace("\\", ""))).ForEach(
                x => comboBoxDriveLetter.Items.Add($@"{x}\")
            );

            checkBoxGameDefault.Checked = !Config.IniGet("Game", "user", "").ToBool(false);
            textBoxGamePath.Text = Config.GamePath;

            browseFolder.Description = "";
            browseFolder.RootFolder = Environment.SpecialFolder.MyComputer;

            mountNever.Checked = (Config.MountOnStartup == 0);
            mountTools.Checked = !mountNever.Checked;

            checkBoxHide.Checked = Config.HideOnStartup;

            toolTipDefault.SetToolTip(checkBoxDriveDefault, "Default: DayZ Projects");
            // Restart handlers are attached only after the fields are filled above, so loading
            // values into them does not count as a change.
            checkBoxDriveDefault.CheckedChanged += TriggerRestart;
            textBoxDrivePath.TextChanged += TriggerRestart;
            comboBoxDriveLetter.TextChanged += TriggerRestart;

            toolTipDefault.SetToolTip(checkBoxGameDefault, $"From the Steam install");
            checkBoxGameDefault.CheckedChanged += TriggerRestart;
            textBoxGamePath.TextChanged += TriggerRestart;

            _startUpWorkdrive = WorkdriveStartUpItem();
            checkBoxDriveSession.Checked = _startUpWorkdrive.IsStartUpItem;

            _startUpLauncher = new StartUpItem("DayZ Tools Launcher", $@"{Config.ToolsBinPath}Launcher\DayZToolsLauncher.exe", "");
            checkBoxRunOnStartup.Checked = _startUpLauncher.IsStartUpItem;

            // hide features
            tabPageWorkbench.Enabled = tabPageWorkbench.Visible = false;
            // Disposing a tab page removes it from the tab control, leaving only the General and
            // Launcher tabs.
            tabPageWorkbench.Dispose();
            tabPageBuldozer.Enabled = tabPageBuldozer.Visible = false;
            tabPageBuldozer.Dispose();
        }

        private void Settings_Save()
        {
            // Every INI write must sit between the unlock and the later LockSettingFile call.
            Config.UnlockSettings();

            Config.HideOnStartup = checkBoxHide.Checked;
            Config.IniSet("Tools", "Hide", checkBoxHide.Checked.BoolToInt().ToString());
            // This is not read from the radios; ProjectDriveMountOption has already stored the
            // choice in Config.MountOnStartup.
            Config.IniSet("Tools", "Mount", Config.MountOnStartup.ToString());

            bool isUserDefined = !checkBoxDriveDefault.Checked;
            Config.IniSet("ProjectDrive", "User", isUserDefined.BoolToInt().ToString());
            Config.IniSet("ProjectDrive", "Path", textBoxDrivePath.Text);
            // Keeps only the upper-cased first character, e.g. "p:\" is stored as "P".
            Config.IniSet("ProjectDrive", "Letter", comboBoxDriveLetter.Text.GetFirst(1).ToUpper());

            isUserDefined = !checkBoxGameDefault.Checked;
            Config.IniSet("Game", "User", isUserDefined.BoolToInt().ToString());
            Config.IniSet("Game", "Path", textBoxGamePath.Text);

            if (checkBoxRunOnStartup.Checked)
                _startUpLauncher.Add();
            else if (_startUpLauncher.IsStartUpItem)
                _startUpLauncher.Remove();

            Config.LockSettingFile();

            // Update runs only after the file is locked again, once all keys are written.
            Config.Update();

            // A startup entry is removed only if one exists.
            if (checkBoxDriveSession.Checked)
            {
                _startUpWorkdrive = WorkdriveStartUpItem();
                _startUpWorkdrive.Add();
            }
            else if (_startUpWorkdrive.IsStartUpItem)
                _startUpWorkdrive.Remove();
        }

        /// <summary>
        /// The startup command is built from the current letter and path, e.g. "/y /Silent
        /// /nowarnings /mount P: " followed by the work folder path.
        /// </summary>
        private static StartUpItem WorkdriveStartUpItem()
        {
            return new StartUpItem("DayZ Project Drive", $@"{Config.ToolsBinPath}Workdrive\workdrive.exe", string.Join(" ", new string[] { "/y", "/Silent", "/nowarnings", "/mount", $"{Config.WorkDriveLetter}:", Config.WorkDirPath.AddQuote() }));
        }

        private void Settings_Shown(object sender, EventArgs e)
        {
            Logger.Log.Debug("Settings visible");
        }

        private void Settings_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            Logger.Log.Debug("Close and Discard Settings...");

            Close();
        }

        private void buttonSave_Click(object sender, EventArgs e)
        {
            bool StartApplying = false;

            // _restart is set by any edit to the drive letter, drive path, game path or their
            // Default boxes.
            if (_restart) 
            {
                DialogResult dialogResult = MessageBox.Show($"Some of the changes require a restart of the launcher. Do you want to restart {Application.ProductName} now?", "Restart Needed", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);

                switch (dialogResult)
                {
                    case DialogResult.Yes:
                        StartApplying = true;
                        Logger.Log.Debug("Applied with restart");
                        break;
                    case DialogResult.No:
                        StartApplying = true;
                        // Saves without restarting; clearing the flag skips RestartApp below.
                        _restart = false;
                        Logger.Log.Debug("Applied without restart");
                        break;
                    case DialogResult.Cancel:
                        Logger.Log.Debug("Discarded changes");
                        return;
                }
            } 
            else
                StartApplying = true;

            if (StartApplying)
            {
                Logger.Log.Debug("Close and Save Settings...");

                Settings_Save();

                // applied changes tha doesn't required an app restart
                if (_dismountPAction)
                {
                    Workdrive wd = new Workdrive();
                    wd.Dismount();
                    wd.Mount();
                }

                // The dialog closes before any restart is requested.
                Close();

                if (_restart)
                    Program.RestartApp("New settings applied, reloading app to take them into account.");
            }
            else
                Logger.Log.Info("Canceled App");
        }

        private void checkBoxDriveDefault_CheckedChanged(object sender, EventArgs e)
        {
            textBoxDrivePath.Enabled = comboBoxDriveLetter.Enabled = !checkBoxDriveDefault.Checked;
        }

        private void TriggerRestart(object sender, EventArgs e)
        {
            _restart = true;
        }

        private void checkBoxGameDefault_CheckedChanged(object sender, EventArgs e)
        {
            textBoxGamePath.Enabled = !checkBoxGameDefault.Checked;
        }

        private void ProjectDriveMountOption(object sender, EventArgs e)
        {
            // The value depends only on which radio raised the event, not on whether it is now
            // checked.
            Config.MountOnStartup = (sender == mountTools) ? 1 : 0;
        }

        private void buttonGameBrowse_Click(object sender, EventArgs e)
        {
            // The browser starts at the current path only if that folder exists.
            if (textBoxGamePath.Text.IsDirectory())
                browseFolder.SelectedPath = textBoxGamePath.Text;

            browseFolder.ShowNewFolderButton = true;

            if (browseFolder.ShowDialog() == DialogResult.OK && browseFolder.SelectedPath.IsDirectory())
                textBoxGamePath.Text = browseFolder.SelectedPath;
        }

        private void buttonDriveBrowse_Click(object sender, EventArgs e)
        {
            if (textBoxDrivePath.Text.IsDirectory())
                browseFolder.SelectedPath = textBoxDrivePath.Text;

            browseFolder.ShowNewFolderButton = true;

            if (browseFolder.ShowDialog() == DialogResult.OK && browseFolder.SelectedPath.IsDirectory())
                textBoxDrivePath.Text = browseFolder.SelectedPath;
        }

        private void setting_Validated(object sender, EventArgs e)
        {
            // The flag is only ever set, never cleared.
            if (_settingChanged)
                return;
            
            _settingChanged = true;
        }

        private void textBoxDrivePath_Validated(object sender, EventArgs e)
        {
            if (textBoxDrivePath.Text.IsDirectory())
            {
                setting_Validated(sender, e);
                return;
            }

            // An invalid path only shows a dialog, and the text box keeps what was typed.
            new DialogBox("Work drive", $"Invalid path to the Project Drive:{Environment.NewLine}{textBoxDrivePath.Text}", true, true);
        }

        private void textBoxGamePath_Validated(object sender, EventArgs e)
        {
            if (textBoxGamePath.Text.IsDirectory())
            {
                setting_Validated(sender, e);
                return;
            }

            new DialogBox("Game directory", $"Invalid path to the game:{Environment.NewLine}{textBoxGamePath.Text}", true, true);
        }
    }
}
