/*
 * Runs the launcher's main window: a menu, two groups of buttons that start tool helpers or open
 * tool folders in Explorer, and a status panel that shows Y or N for the tools, the work drive and
 * the workbench. On load it blanks the status labels, runs one status check at once, and mounts
 * the work drive when that check found it unmapped and a flag or setting asks for it. A timer then
 * repeats the check, first after 500 ms and then every 10 s, and skips it while the static Hidden
 * flag is set. Hiding switches between the window and the tray icon, whose menu copies the File
 * menu's Hide and Quit items. Closing the form or choosing Quit ends the program through
 * Program.Exit.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Microsoft.OneCode.Utilities;
using LibCommon.Extension_methods;
using Logger     = LibCommon.Logger;
using FileSys    = LibCommon.Helpers.FileSystem.FileSys;
using Launcher;

namespace Launcher.Forms
{
    /// <summary>
    /// Handlers in the upper regions read paths from Config and pass the work to helper classes;
    /// the form keeps little state of its own beyond the status flags and the tick counters.
    /// </summary>
    public class Main : Form
    {
        #region init

        // =====================================================================
        internal static bool Hidden = false;
        /// <summary>
        /// Counts status checks that actually ran; calls skipped while the form is hidden do not
        /// raise it.
        /// </summary>
        private int _ticks = 0;
        /// <summary>
        /// Tick count times the timer interval in force at that moment, in milliseconds. For
        /// example, the check from Load gives 1 × 500 = 500, and the one from Shown gives 2 × 10000
        /// = 20000 if no timer tick came between them, because the interval is raised after the
        /// first check.
        /// </summary>
        private int _time = 0;
        // =====================================================================

        // =====================================================================
        private static bool _statusTools
        { // Tools/addons
            // Read from the registry on every access, so installing or removing the tools shows on
            // the next status check without a restart; true only when the stored path value is a
            // non-empty string.
            get
            {
                return
                    LibCommon.Config.RegGet(
                        @"DayZ Tools",
                        "path",
                        string.Empty) != string.Empty;
            }
        }

        /// <summary>
        /// Rewritten by each status check: true only when the drive root exists and its mapped
        /// source matches the configured work folder. Load reads it to decide whether to mount.
        /// </summary>
        private bool _statusWorkdrive; // Active Workdrive

        /// <summary>
        /// Rewritten by each status check: true only when both the game executable and the
        /// workbench executable exist on disk.
        /// </summary>
        private bool _statusWorkbench; // Workbench

        #region standalone

        /// <summary>
        /// Label text for a passing check; UpdateStatus pairs it with green text and the info
        /// tooltip.
        /// </summary>
        private const string StatusOk = "Y";
        /// <summary>
        /// Label text for a failing check; UpdateStatus pairs it with dark red text and the warning
        /// tooltip.
        /// </summary>
        private const string StatusNok = "N";

        #endregion // standalone
        #endregion // init

        #region properties

        // =====================================================================
        internal string GetStatusWorkbench(ref bool b)
        {
            // Maps the flag to "1" for true and "0" for false; the ref parameter is only read,
            // never written.
            if(!b) return "0";
            return "1";
        } // GetStatysWorkbench ()
        // =====================================================================
        internal string GetStatusTools(ref bool b)
        {
            // Same mapping: false gives "0", true gives "1".
            if(!b) return "0";
            return "1";
        } // GetStatysTools ()
        // =====================================================================
        internal string GetStatusWorkdrive(ref bool b)
        {
            // Same "1"/"0" mapping, for the work drive flag.
            if(!b) return "0";
            return "1";
        } // GetStatysWorkdrive ()
        #endregion // properties

        #region standaards
        // =====================================================================
        private List<Control> _buttonControls = new List<Control>();
        private List<Control> _labelControls = new List<Control>();
        // =====================================================================
        public Main()
        {
            // Logged before InitializeComponent, so the entry appears even if building the
            // controls throws.
            Logger.Log.Debug(@"Initialization Main...");
            InitializeComponent();
            Launcher.Themes.Generic.Initialize(this, Launcher.Themes.FormType.Form);

            // Copy notifyicon shortcuts to NotifyIcon menu
            InitializeToolStripMenuItem(hideToolStripMenuItem1, hideToolStripMenuItem);
            InitializeToolStripMenuItem(quitToolStripMenuItem1, quitToolStripMenuItem);
        }
        // =====================================================================
        private void InitializeToolStripMenuItem(ToolStripMenuItem target, ToolStripMenuItem source)
        {
            // Copies both the shortcut and the caption, so the tray item shows the File menu's
            // text instead of the designer's placeholder "HideText". Later changes to the source
            // item are not tracked, which is why the hide toggle sets both captions itself.
            target.ShortcutKeys = source.ShortcutKeys;
            target.Text = source.Text;
        }
        // =====================================================================
        private void UpdateStatus(Label label, bool ready, string toolTip = @"An error may have occurred")
        {
            // Each label has two tooltips, one styled as a warning. The active one gets the
            // message and the other is set to empty, so only one pops up. For example, ready=false
            // with the default message shows "N" in dark red with a warning tooltip.
            if(ready)
            {
                label.Text = StatusOk;
                label.ForeColor = System.Drawing.Color.Green;
                toolTipInfo.SetToolTip(label, toolTip);
                toolTipError.SetToolTip(label, string.Empty);
            }
            else
            {
                label.Text = StatusNok;
                label.ForeColor = System.Drawing.Color.DarkRed;
                toolTipError.SetToolTip(label, toolTip);
                toolTipInfo.SetToolTip(label, string.Empty);
            }
        }
        // =====================================================================
        private void FormMain_Load(object sender, EventArgs e)
        {
            // Hacks
            foreach(Label l in new[] { labelToolsStatus, labelWorkbenchStatus, labelWorkDriveStatus, labelSteamStatus })
            {
                // Placeholder shown until the first check fills in Y or N. The status check never
                // touches the Steam label, and it is hidden further down.
                l.Text = @"-";
            }

            viewHelpToolStripMenuItem.Enabled = false;

            configureBuldozerToolStripMenuItem.Enabled =
            configureBuldozerToolStripMenuItem.Visible = false;

            // Sets the mount item's caption before any menu is opened.
            mountDrivePToolStripMenuItem_Text();
            // Runs one status check now instead of waiting 500 ms for the timer, so
            // _statusWorkdrive is current when the mount decision below reads it. If this line
            // moved below that block, the decision would read the field's default false.
            statusTick_Tick(null, null);

            notifyIcon.Text = @"DayZ Tools Launcher";
            notifyIcon.BalloonTipTitle = @"DayZ Tools Launcher";

            // Mounts only when the drive is not correctly mapped and either the start-up flag or
            // the setting asks for it. The handler toggles: if the drive root exists but maps
            // somewhere else, it dismounts instead of mounting.
            if(!_statusWorkdrive)
            {
                if(Program.MountProjectDrive
                || Config.MountOnStartup == 1)
                {
                    mountDrivePToolStripMenuItem_Click(null, null);
                }
            }

            labelSteamDesc.Visible = labelSteamStatus.Visible = false;

            // Points the watcher at the top level of the tools folder and narrows the designer's
            // *.ini filter to the single settings file.
            settingsWatcher.Path = Config.ToolsPath;
            settingsWatcher.EnableRaisingEvents = true;
            settingsWatcher.Filter = @"settings.ini";
            settingsWatcher.IncludeSubdirectories = false;
            // 8192 bytes matches the watcher's default buffer size.
            settingsWatcher.InternalBufferSize = 8192;
        }
        // =====================================================================
        private void Main_Shown(object sender, EventArgs e)
        {
            Logger.Log.Debug(@"Main visible");
            // With start-up hiding on, the form hides as soon as it is first shown; Hidden then
            // becomes true, so the status check just below returns at once.
            if(Config.HideOnStartup)
            {
                hideToolStripMenuItem_Click(null, null);
            }
            // A second immediate check, for the usual case where the form stays visible.
            statusTick_Tick(null, null);
            this.AutoSize = true;
        }
        // =====================================================================
        private void ExitMain(object sender = null, FormClosingEventArgs e = null)
        {
            // FormClosing
            // try to dispose all (usercontrols) correct..
            Logger.Log.Debug(@"Disposing Main controls...");
            // The tray icon is hidden first so it does not linger in the notification area after
            // the process ends.
            notifyIcon.Visible = false;
            foreach(var c in this.Controls)
            {
                ((Control)c).Dispose();
            }
            // This FormClosing handler ends the program with the same reason text the Quit item
            // uses.
            Program.Exit("User");
        }
        #endregion // standaards

        #region miscellaneous

        // =====================================================================
        private void statusTick_Tick(object sender, EventArgs e)
        {
            // Skipped entirely while hidden: the labels keep their last values, the tick count
            // does not move and the interval is not changed.
            if(Hidden)
            {
                return;
            }
            // Both flags start false on each run, so any check that is not proven stays at N.
            _statusWorkdrive = _statusWorkbench = false;

            // Message for the case where the drive root does not exist; it is replaced below once
            // the root is found.
            var statusWorkdriveToolTip =
                string.Format("The Project Drive '{0}' isn't mounted.{1}" +
                    "Source: {2}",
                    Config.WorkDriveLetter,
                    Environment.NewLine,
                    Config.WorkDirPath);
            var driveSource = string.Empty;

            // The drive counts as present when its root, for example "P:\" for letter P, is an
            // existing directory. The mount toggle and its caption use the same probe.
            if(string.Format(@"{0}:\",
                Config.WorkDriveLetter).IsDirectory())
            {
                statusWorkdriveToolTip =
                    string.Format(@"The drive {0} is mounted but its configuration seems incorrect.",
                        Config.WorkDriveLetter);

                // A failed mapping lookup is swallowed and leaves driveSource empty. Any exception from the
                // comparison that follows is then also swallowed, and the "seems incorrect"
                // tooltip stays.
                try
                {
                    driveSource = Microsoft.OneCode.Utilities.
                        Subst.GetDriveMapping(Config.WorkDriveLetter);
                }
                catch
                {
                }

                // Start hack
                try
                {
                    // Both sides go through the same ToDirectoryInfo().FullName.Clean() chain so
                    // they are compared in one normalized form; a mapping that still differs after
                    // that leaves the flag false.
                    _statusWorkdrive
                        = driveSource.ToDirectoryInfo().FullName.Clean()
                        == Config.WorkDirPath.ToDirectoryInfo().FullName.Clean();

                    // A match shows the drive and its source on two lines; a mismatch shows both
                    // paths quoted so they can be compared.
                    statusWorkdriveToolTip =
                        _statusWorkdrive
                            ? string.Format("Drive: {0}{2}Source: {1}",
                                Config.WorkDriveLetter,
                                Config.WorkDirPath,
                                Environment.NewLine)
                            : string.Format("The drive {0} is mounted{1}from {2}{3}and not from {4}",
                                Config.WorkDriveLetter,
                                Environment.NewLine,
                                driveSource.AddQuote(),
                                Environment.NewLine,
                                Config.WorkDirPath.AddQuote());
                }
                catch
                {
                }
                // End hack
            }

            // The work drive label is updated on every run, with whichever tooltip the branches
            // above left in place.
            UpdateStatus(labelWorkDriveStatus, _statusWorkdrive, statusWorkdriveToolTip);

            // The game folder is read from the registry for each of these two paths and joined
            // with a backslash. The workbench paths are appended to ToolsBinPath with no
            // separator, so that value must end in a backslash.
            var exeDayZ = string.Format(@"{0}\DayZ_x64.exe",
                Config.GetGamePathFromReg());
            var exeDayZScript = string.Format(@"{0}\dta\scripts.pbo",
                Config.GetGamePathFromReg());

            var exeWorkbench = string.Format(@"{0}Workbench\workbenchApp.exe",
                Config.ToolsBinPath);
            var exeWorkbenchScript = string.Format(@"{0}Workbench\dta\scripts.pbo",
                Config.ToolsBinPath);

            // Both executables must exist for a pass. On failure the game executable is tested
            // first, so when both are missing the tooltip names the game. For example, game
            // present and workbench missing reaches the second branch.
            if(exeDayZ.IsFile() && exeWorkbench.IsFile())
            {
                _statusWorkbench = true;

                // Version details are gathered only on the pass path, from the game executable and
                // from the scripts archive beside each program.
                var gameVersion = FileSys.GetExeVersion(exeDayZ);

                var wbScripts = new LibCommon.Helpers.PBO(exeWorkbenchScript, true);
                var gameScripts  = new LibCommon.Helpers.PBO(exeDayZScript, true);

                // {1} and {2} are both newlines, so the tooltip has four lines: the exe version, a
                // "Script versions:" heading, then the indented game and workbench script
                // versions.
                var statusWorkbenchToolTip =
                    string.Format("Exe version: {0}{1}Script versions: {2}  Game: {3}{1}  Workbench: {4}",
                        gameVersion, Environment.NewLine,
                        Environment.NewLine,
                        gameScripts?.Version,
                        wbScripts?.Version);

                UpdateStatus(labelWorkbenchStatus, _statusWorkbench, statusWorkbenchToolTip);
            }
            else if(!exeDayZ.IsFile())
            {
                UpdateStatus(labelWorkbenchStatus, _statusWorkbench,
                    @"Unable to retrieve information from the game executable");

            }
            else if(!exeWorkbench.IsFile())
            {
                UpdateStatus(labelWorkbenchStatus, _statusWorkbench,
                        @"Unable to retrieve information from the workbench executable");
            }
            else
            {
                UpdateStatus(labelWorkbenchStatus, _statusWorkbench,
                    string.Format(@"Unknown error, {0} may not work.",
                        @"workbenchApp.exe"));
            }

            // The tools check has no message; with an empty string, both tooltips are cleared and
            // the label shows no popup text either way.
            UpdateStatus(labelToolsStatus, _statusTools, string.Empty);

            // The caption is refreshed on every check so it follows mounts and dismounts made
            // outside the launcher.
            mountDrivePToolStripMenuItem_Text();

            // These View items are enabled only while their folder exists, and this is
            // re-evaluated on every check.
            wdToolStripMenuItem           .Enabled =
                Config.WorkDirPath       .IsDirectory();
            gameDirectoryToolStripMenuItem.Enabled =
            gameLogsToolStripMenuItem     .Enabled =
                Config.GamePath          .IsDirectory();

            _ticks++;
            _time = _ticks * statusTick.Interval;

            // Only the first check runs at the designer's 500 ms; after that the timer waits 10 s
            // between checks.
            statusTick.Interval = 10000;
        }
        // =====================================================================
        #endregion // miscellaneous

        #region menu

        #region file

        // =====================================================================
        internal void hideToolStripMenuItem_Click(object sender = null, EventArgs e = null)
        {
            // Hidden flips only after Show or Hide returns. If either throws, the error is logged
            // and both Hidden and the captions stay as they were.
            try
            {
                if(Hidden)
                {
                    this.Show(Owner);
                }
                else
                {
                    this.Hide();
                }
            }
            catch(Exception ex)
            {
                Logger.Log.Error(ex.Message);
                return;
            }
            Hidden = !Hidden;
            // Both the File menu item and its tray copy get the new caption, because the copy made
            // in the constructor is not linked to the original.
            hideToolStripMenuItem1.Text =
            hideToolStripMenuItem.Text = Hidden
                ? @"Show"
                : @"Hide";
            Logger.Log.Debug(string.Format("{0} = {1}", @"Hidden", Hidden));
        }
        // =====================================================================
        private void quitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Quit does not call ExitMain itself; it goes straight to Program.Exit with the same
            // reason text.
            Logger.Log.Debug(@"Exiting from menu");
            Program.Exit("User");
        }
        // =====================================================================

        #endregion // file

        #region view

        // =====================================================================
        private void toolsDirectoryToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Each View item passes a folder path to the same Explorer helper with no existence
            // check here. The work and game items are instead disabled by the status check while
            // their folder is missing.
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsPath);
        }
        // =====================================================================
        private void wdToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.WorkDirPath);
        }
        // =====================================================================
        private void gameDirectoryToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.GamePath);
        }
        // =====================================================================
        private void toolsLogsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // ToolsBinPath is joined with nothing in between, so it needs its trailing backslash.
            // The license path, by contrast, puts a backslash before the part it appends to
            // ToolsPath.
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsBinPath + @"Logs");
        }
        // =====================================================================
        private void gameLogsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Game logs are read from a subfolder of the current user's local application data
            // folder, not from the game install.
            Launcher.Helpers.Windows.ViewInExplorer(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\DayZ");
        }
        // =====================================================================
        #endregion // view

        #region settings

        // =====================================================================
        private void settingsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Modal: the main window is blocked until the settings dialog closes; no owner is
            // passed.
            Settings f = new Settings();
            f.ShowDialog();
        }
        // =====================================================================
        #endregion // settings

        #region tools

        // =====================================================================
        private void mountDrivePToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Toggle: an existing drive root counts as mounted and is dismounted; anything else is
            // mounted. A new helper is created for each click.
            Launcher.Helpers.Tools.Workdrive wd = new Launcher.Helpers.Tools.Workdrive();
            if(string.Format(@"{0}:\",
                Config.WorkDriveLetter).IsDirectory())
            {
                wd.Dismount();
            }
            else
            {
                wd.Mount();
            }
            // The caption is updated at once so the menu matches the new state before the next
            // timer check.
            mountDrivePToolStripMenuItem_Text();
        }
        private void toolsToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
        {
            // Refreshed as the Tools menu opens, because the drive may have changed since the last
            // timer check, up to 10 s ago.
            mountDrivePToolStripMenuItem_Text();
        }
        private void mountDrivePToolStripMenuItem_Text()
        {
            mountDrivePToolStripMenuItem.Text =
                string.Format(@"{0}:\",
                    Config.WorkDriveLetter).IsDirectory()
                    ? string.Format(@"Dismount Drive {0}", Config.WorkDriveLetter)
                    : string.Format(@"Mount Drive {0}", Config.WorkDriveLetter);
        }
        // =====================================================================
        private void extractGameDataToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Tools.Workdrive wd = new Launcher.Helpers.Tools.Workdrive();
            // Masking with Shift ignores the other modifiers, so Ctrl+Shift also selects the purge
            // path.
            var key = Control.ModifierKeys & Keys.Shift;
            if(key == Keys.Shift)
            {
                // Remove and extract
                wd.PurgeAndExtractGameData();
            }
            else
            {
                // Add missing files
                wd.ExtractGameData();
            }
        }
        // =====================================================================
        private void configureBuldozerToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }
        // =====================================================================
        private void generalBinMakeRulesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Tools.Installer i = new Launcher.Helpers.Tools.Installer();
            // The confirmation dialog appears only when rule generation returns true; a false
            // result shows nothing.
            if(i.BinMakeRules())
                new DialogBox(null, @"The ruleset for BinMake has been generated.");
        }
        // =====================================================================
        private void exportSettingsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Nothing is exported unless the user agrees. The two detail lines give the
            // destination under the tools folder and the groups covered.
            if(!Program.UserAnswer("This will export the current settings. do you want to proceed?", new string[]
            {
                string.Format("Destination: {0}\\{1}",
                    @"DayZ Tools",
                    @"Storage\Save"),
                @"Groups: all"
            })) return;
            // The result dialog names ToolsPath plus Storage\Save, the same relative folder named
            // in the confirmation.
            Config.Export();
            new DialogBox(null, string.Format("The settings have been exported to:{0}{1}\\{2}",
                 Environment.NewLine,
                 Config.ToolsPath,
                 @"Storage\Save"), false);
        }
        // =====================================================================
        private void openCmdInToolsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Shift picks the Ps helper and no Shift picks the Cmd helper; both get the tools bin
            // folder. The work drive item below does the same with the work folder path.
            var key = Control.ModifierKeys & Keys.Shift;
            if(key == Keys.Shift)
            {
                // PowerShell
                new Launcher.Helpers.Tools.Ps(
                    Config.ToolsBinPath);
            }
            else
            {
                // Cmd
                new Launcher.Helpers.Tools.Cmd(
                    Config.ToolsBinPath);
            }
        }
        // =====================================================================
        private void openCmdInWorkDriveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var key = Control.ModifierKeys & Keys.Shift;
            if(key == Keys.Shift)
            {
                // PowerShell
                new Launcher.Helpers.Tools.Ps(
                    Config.WorkDirPath);
            }
            else
            {
                // Cmd
                new Launcher.Helpers.Tools.Cmd(
                    Config.WorkDirPath);
            }
        }
        // =====================================================================
        #endregion // tools

        #region help

        private void viewHelpToolStripMenuItem_Click(object sender, EventArgs e)
        {
            
        }

        // =====================================================================
        private void bugReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Hands the address to Process.Start, which opens it in the shell's default handler.
            System.Diagnostics.Process.Start(@"https://feedback.example");
        }
        // =====================================================================
        private void suggestionToolStripMenuItem_Click(object sender, EventArgs e)
        {
            System.Diagnostics.Process.Start(@"https://forums.example/forum/153-modding/");
        }
        // =====================================================================
        private void licenseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsPath + @"\Docs\License");
        }
        // =====================================================================
        private void aboutDayZToolsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Centered on this form, because ShowDialog receives this form as owner.
            AboutBox ab = new AboutBox()
            {
                StartPosition = FormStartPosition.CenterParent,
            };
            ab.ShowDialog(this);
        }
        // =====================================================================
        #endregion // help

        #endregion // menu

        #region notifyicon

        // =====================================================================
        private void notifyIcon_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // Double-clicking the tray icon unhides through the same toggle, which keeps the
            // captions and Hidden consistent. It then brings the window to the front even if it
            // was already visible.
            if(Hidden)
            {
                this.hideToolStripMenuItem_Click();
            }
            NativeMethods.SetForegroundWindow(this.Handle);
        }
        // =====================================================================
        #endregion // notifyicon

        #region buttons

        // =====================================================================
        private void buttonWorkbench_Click(object sender, EventArgs e)
        {
            // A static helper call runs before the Workbench helper is created; the other buttons
            // create their helper directly.
            LibCommon.Helpers.Steam.NoFollow();
            new Launcher.Helpers.Tools.Workbench();
        }
        // =====================================================================
        private void buttonObjectBuilder_Click(object sender, EventArgs e)
        {
            new Launcher.Helpers.Tools.ObjectBuilder();
        }
        // =====================================================================
        private void buttonAddonBuilder_Click(object sender, EventArgs e)
        {
            // Here the Simple helper gets only the tool name; calls further down also pass a
            // folder name and an argument array.
            new Launcher.Helpers.Tools.Simple("AddonBuilder");
        }
        // =====================================================================
        private void buttonTerrainBuilder_Click(object sender, EventArgs e)
        {
            new Launcher.Helpers.Tools.TerrainBuilder();
        }
        // =====================================================================
        private void buttonTerrrainProcessor_Click(object sender, EventArgs e)
        {
            new Launcher.Helpers.Tools.Simple("TerrainProcessor");
        }
        // =====================================================================
        private void buttonPublisher_Click(object sender, EventArgs e)
        {
            new Launcher.Helpers.Tools.Simple("Publisher");
        }
        // =====================================================================
        private void buttonCeEditor_Click(object sender, EventArgs e)
        {
            new Launcher.Helpers.Tools.Simple("CeEditor");
        }

// -----------
        private void buttonBankRev_Click(object sender, EventArgs e)
        {
            // The second argument, PboUtils, is the same subfolder the matching folder button
            // opens; the array holds one empty string.
            new Launcher.Helpers.Tools.Simple("BankRevGui", @"PboUtils",
                new[] {""});
        }
        private void buttonBankRevFolder_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsBinPath + @"PboUtils");
        }
// -----------
        private void buttonImageToPaa_Click(object sender, EventArgs e)
        {
            new Launcher.Helpers.Tools.Simple("ImageToPAAGui", @"ImageToPAA",
                new[] {""});
        }
        private void buttonImageToPaaFolder_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsBinPath + @"ImageToPAA");
        }
// -----------
        private void buttonCfgConvert_Click(object sender, EventArgs e)
        {
            // The Cfg Convert button starts nothing; it opens the same folder as its folder
            // button.
            buttonCfgCOnfigFolder_Click(sender, e);
        }
        private void buttonCfgCOnfigFolder_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsBinPath + @"CfgConvert");
        }
        // -----------
        private void buttonBrivaVia_Click(object sender, EventArgs e)
        {
            new Launcher.Helpers.Tools.Simple("BrivaVia");
        }
        private void buttonBrivaViaFodler_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsBinPath + @"BrivaVia");
        }
        // -----------
        private void buttonTexView_Click(object sender, EventArgs e)
        {
            // Tex View runs from the ImageToPAA folder, so its folder button reuses the Image To
            // PAA handler.
            new Launcher.Helpers.Tools.Simple("TexView", @"ImageToPAA",
                new[] {""});
        }
        private void buttonTexViewFolder_Click(object sender, EventArgs e)
        {
            buttonImageToPaaFolder_Click(sender, e);
        }
        // -----------
        private void buttonNavMeshGenerator_Click(object sender, EventArgs e)
        {
            // Like Cfg Convert, the Nav Mesh Generator button only opens its folder.
            buttonNavMeshGeneratorFolder_Click(sender, e);
        }
        private void buttonNavMeshGeneratorFolder_Click(object sender, EventArgs e)
        {
            Launcher.Helpers.Windows.ViewInExplorer(Config.ToolsBinPath + @"NavMeshGenerator");
        }
        // -----------

        #endregion // buttons


        // =====================================================================
        private void settingsWatcher_Changed(object sender, FileSystemEventArgs e)
        {
        }
        // =====================================================================

        #region designer

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Disposes the container that owns the timer, tray icon, tray menu and tooltips; the base
        /// class disposes the controls in Controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if(disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds and wires every control. The status timer is enabled here at 500 ms, so it starts
        /// counting as soon as the form exists. The watcher's SynchronizingObject is the form, so
        /// its events are raised on the UI thread.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Main));
            this.menuStrip = new System.Windows.Forms.MenuStrip();
            this.fileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.hideToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.quitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolsDirectoryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.wdToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.gameDirectoryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolsLogsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.gameLogsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.settingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.helpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewHelpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sendFeedbackToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.bugReportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.suggestionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.licenseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.aboutDayZToolsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mountDrivePToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.extractGameDataToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.configureBuldozerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.generalBinMakeRulesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.openCmdInToolsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.openCmdInWorkDriveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.exportSettingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.groupBoxTools = new System.Windows.Forms.GroupBox();
            this.buttonCeEditor = new System.Windows.Forms.Button();
            this.buttonPublisher = new System.Windows.Forms.Button();
            this.buttonAddonBuilder = new System.Windows.Forms.Button();
            this.buttonWorkbench = new System.Windows.Forms.Button();
            this.buttonObjectBuilder = new System.Windows.Forms.Button();
            this.buttonTerrrainProcessor = new System.Windows.Forms.Button();
            this.buttonTerrainBuilder = new System.Windows.Forms.Button();
            this.help = new System.Windows.Forms.HelpProvider();
            this.groupBoxStatus = new System.Windows.Forms.GroupBox();
            this.labelSteamStatus = new System.Windows.Forms.Label();
            this.labelWorkbenchStatus = new System.Windows.Forms.Label();
            this.labelWorkDriveStatus = new System.Windows.Forms.Label();
            this.labelToolsStatus = new System.Windows.Forms.Label();
            this.labelSteamDesc = new System.Windows.Forms.Label();
            this.labelWorkDriveDesc = new System.Windows.Forms.Label();
            this.labelToolsDesc = new System.Windows.Forms.Label();
            this.labelWorkbenchDesc = new System.Windows.Forms.Label();
            this.notifyIcon = new System.Windows.Forms.NotifyIcon(this.components);
            this.notifyIconMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.hideToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.quitToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.groupBoxUtils = new System.Windows.Forms.GroupBox();
            this.buttonNavMeshGeneratorFolder = new System.Windows.Forms.Button();
            this.buttonTexViewFolder = new System.Windows.Forms.Button();
            this.buttonBrivaViaFodler = new System.Windows.Forms.Button();
            this.buttonCfgCOnfigFolder = new System.Windows.Forms.Button();
            this.buttonImageToPaaFolder = new System.Windows.Forms.Button();
            this.buttonBankRevFolder = new System.Windows.Forms.Button();
            this.buttonNavMeshGenerator = new System.Windows.Forms.Button();
            this.buttonCfgConvert = new System.Windows.Forms.Button();
            this.buttonBankRev = new System.Windows.Forms.Button();
            this.buttonImageToPaa = new System.Windows.Forms.Button();
            this.buttonTexView = new System.Windows.Forms.Button();
            this.buttonBrivaVia = new System.Windows.Forms.Button();
            this.settingsWatcher = new System.IO.FileSystemWatcher();
            this.statusTick = new System.Windows.Forms.Timer(this.components);
            this.toolTipError = new System.Windows.Forms.ToolTip(this.components);
            this.toolTipInfo = new System.Windows.Forms.ToolTip(this.components);
            this.toolTipButton = new System.Windows.Forms.ToolTip(this.components);
            this.menuStrip.SuspendLayout();
            this.groupBoxTools.SuspendLayout();
            this.groupBoxStatus.SuspendLayout();
            this.notifyIconMenuStrip.SuspendLayout();
            this.groupBoxUtils.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.settingsWatcher)).BeginInit();
            this.SuspendLayout();
            // 
            // menuStrip
            // 
            this.menuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.fileToolStripMenuItem,
                this.viewToolStripMenuItem,
                this.settingsToolStripMenuItem,
                this.helpToolStripMenuItem,
                this.toolsToolStripMenuItem});
            this.menuStrip.Location = new System.Drawing.Point(0, 0);
            this.menuStrip.Name = "menuStrip";
            this.menuStrip.Size = new System.Drawing.Size(400, 24);
            this.menuStrip.TabIndex = 0;
            this.menuStrip.Text = "menuStrip";
            // 
            // fileToolStripMenuItem
            // 
            this.fileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.hideToolStripMenuItem,
                this.quitToolStripMenuItem});
            this.fileToolStripMenuItem.Name = "fileToolStripMenuItem";
            this.fileToolStripMenuItem.Size = new System.Drawing.Size(37, 20);
            this.fileToolStripMenuItem.Text = "File";
            // 
            // hideToolStripMenuItem
            // 
            this.hideToolStripMenuItem.Name = "hideToolStripMenuItem";
            this.hideToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.H;
            this.hideToolStripMenuItem.Size = new System.Drawing.Size(142, 22);
            this.hideToolStripMenuItem.Text = "Hide";
            this.hideToolStripMenuItem.Click += new System.EventHandler(this.hideToolStripMenuItem_Click);
            // 
            // quitToolStripMenuItem
            // 
            this.quitToolStripMenuItem.Name = "quitToolStripMenuItem";
            this.quitToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Q;
            this.quitToolStripMenuItem.Size = new System.Drawing.Size(142, 22);
            this.quitToolStripMenuItem.Text = "Quit";
            this.quitToolStripMenuItem.Click += new System.EventHandler(this.quitToolStripMenuItem_Click);
            // 
            // viewToolStripMenuItem
            // 
            this.viewToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.toolsDirectoryToolStripMenuItem,
                this.wdToolStripMenuItem,
                this.gameDirectoryToolStripMenuItem,
                this.toolStripSeparator1,
                this.toolsLogsToolStripMenuItem,
                this.gameLogsToolStripMenuItem});
            this.viewToolStripMenuItem.Name = "viewToolStripMenuItem";
            this.viewToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
            this.viewToolStripMenuItem.Text = "View";
            // 
            // toolsDirectoryToolStripMenuItem
            // 
            this.toolsDirectoryToolStripMenuItem.Name = "toolsDirectoryToolStripMenuItem";
            this.toolsDirectoryToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
            this.toolsDirectoryToolStripMenuItem.Text = "Tools Directory";
            this.toolsDirectoryToolStripMenuItem.Click += new System.EventHandler(this.toolsDirectoryToolStripMenuItem_Click);
            // 
            // wdToolStripMenuItem
            // 
            this.wdToolStripMenuItem.Name = "wdToolStripMenuItem";
            this.wdToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
            this.wdToolStripMenuItem.Text = "Workdrive Directory";
            this.wdToolStripMenuItem.Click += new System.EventHandler(this.wdToolStripMenuItem_Click);
            // 
            // gameDirectoryToolStripMenuItem
            // 
            this.gameDirectoryToolStripMenuItem.Name = "gameDirectoryToolStripMenuItem";
            this.gameDirectoryToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
            this.gameDirectoryToolStripMenuItem.Text = "Game Directory";
            this.gameDirectoryToolStripMenuItem.Click += new System.EventHandler(this.gameDirectoryToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(176, 6);
            // 
            // toolsLogsToolStripMenuItem
            // 
            this.toolsLogsToolStripMenuItem.Name = "toolsLogsToolStripMenuItem";
            this.toolsLogsToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
            this.toolsLogsToolStripMenuItem.Text = "Tools Logs";
            this.toolsLogsToolStripMenuItem.Click += new System.EventHandler(this.toolsLogsToolStripMenuItem_Click);
            // 
            // gameLogsToolStripMenuItem
            // 
            this.gameLogsToolStripMenuItem.Name = "gameLogsToolStripMenuItem";
            this.gameLogsToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
            this.gameLogsToolStripMenuItem.Text = "Game Logs";
            this.gameLogsToolStripMenuItem.Click += new System.EventHandler(this.gameLogsToolStripMenuItem_Click);
            // 
            // settingsToolStripMenuItem
            // 
            this.settingsToolStripMenuItem.Name = "settingsToolStripMenuItem";
            this.settingsToolStripMenuItem.Size = new System.Drawing.Size(61, 20);
            this.settingsToolStripMenuItem.Text = "Settings";
            this.settingsToolStripMenuItem.Click += new System.EventHandler(this.settingsToolStripMenuItem_Click);
            // 
            // helpToolStripMenuItem
            // 
            this.helpToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.helpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.viewHelpToolStripMenuItem,
                this.sendFeedbackToolStripMenuItem,
                this.toolStripSeparator3,
                this.licenseToolStripMenuItem,
                this.toolStripSeparator2,
                this.aboutDayZToolsToolStripMenuItem});
            this.helpToolStripMenuItem.Name = "helpToolStripMenuItem";
            this.helpToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift | System.Windows.Forms.Keys.H;
            this.helpToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
            this.helpToolStripMenuItem.Text = "Help";
            // 
            // viewHelpToolStripMenuItem
            // 
            this.viewHelpToolStripMenuItem.Name = "viewHelpToolStripMenuItem";
            this.viewHelpToolStripMenuItem.Size = new System.Drawing.Size(168, 22);
            this.viewHelpToolStripMenuItem.Text = "View Help";
            this.viewHelpToolStripMenuItem.Click += new System.EventHandler(this.viewHelpToolStripMenuItem_Click);
            // 
            // sendFeedbackToolStripMenuItem
            // 
            this.sendFeedbackToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.bugReportToolStripMenuItem,
                this.suggestionToolStripMenuItem});
            this.sendFeedbackToolStripMenuItem.Name = "sendFeedbackToolStripMenuItem";
            this.sendFeedbackToolStripMenuItem.Size = new System.Drawing.Size(168, 22);
            this.sendFeedbackToolStripMenuItem.Text = "Send Feedback";
            // 
            // bugReportToolStripMenuItem
            // 
            this.bugReportToolStripMenuItem.Name = "bugReportToolStripMenuItem";
            this.bugReportToolStripMenuItem.Size = new System.Drawing.Size(133, 22);
            this.bugReportToolStripMenuItem.Text = "Bug Report";
            this.bugReportToolStripMenuItem.Click += new System.EventHandler(this.bugReportToolStripMenuItem_Click);
            // 
            // suggestionToolStripMenuItem
            // 
            this.suggestionToolStripMenuItem.Name = "suggestionToolStripMenuItem";
            this.suggestionToolStripMenuItem.Size = new System.Drawing.Size(133, 22);
            this.suggestionToolStripMenuItem.Text = "Suggestion";
            this.suggestionToolStripMenuItem.Click += new System.EventHandler(this.suggestionToolStripMenuItem_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(165, 6);
            // 
            // licenseToolStripMenuItem
            // 
            this.licenseToolStripMenuItem.Name = "licenseToolStripMenuItem";
            this.licenseToolStripMenuItem.Size = new System.Drawing.Size(168, 22);
            this.licenseToolStripMenuItem.Text = "Licenses";
            this.licenseToolStripMenuItem.Click += new System.EventHandler(this.licenseToolStripMenuItem_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(165, 6);
            // 
            // aboutDayZToolsToolStripMenuItem
            // 
            this.aboutDayZToolsToolStripMenuItem.Name = "aboutDayZToolsToolStripMenuItem";
            this.aboutDayZToolsToolStripMenuItem.Size = new System.Drawing.Size(168, 22);
            this.aboutDayZToolsToolStripMenuItem.Text = "About DayZ Tools";
            this.aboutDayZToolsToolStripMenuItem.Click += new System.EventHandler(this.aboutDayZToolsToolStripMenuItem_Click);
            // 
            // toolsToolStripMenuItem
            // 
            this.toolsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.mountDrivePToolStripMenuItem,
                this.extractGameDataToolStripMenuItem,
                this.configureBuldozerToolStripMenuItem,
                this.generalBinMakeRulesToolStripMenuItem,
                this.toolStripSeparator4,
                this.openCmdInToolsToolStripMenuItem,
                this.openCmdInWorkDriveToolStripMenuItem,
                this.toolStripSeparator5,
                this.exportSettingsToolStripMenuItem});
            this.toolsToolStripMenuItem.Name = "toolsToolStripMenuItem";
            this.toolsToolStripMenuItem.Size = new System.Drawing.Size(47, 20);
            this.toolsToolStripMenuItem.Text = "Tools";
            this.toolsToolStripMenuItem.DropDownOpening += new System.EventHandler(this.toolsToolStripMenuItem_DropDownOpening);
            // 
            // mountDrivePToolStripMenuItem
            // 
            this.mountDrivePToolStripMenuItem.Name = "mountDrivePToolStripMenuItem";
            this.mountDrivePToolStripMenuItem.Size = new System.Drawing.Size(206, 22);
            this.mountDrivePToolStripMenuItem.Text = "Mount Drive P";
            this.mountDrivePToolStripMenuItem.Click += new System.EventHandler(this.mountDrivePToolStripMenuItem_Click);
            // 
            // extractGameDataToolStripMenuItem
            // 
            this.extractGameDataToolStripMenuItem.Name = "extractGameDataToolStripMenuItem";
            this.extractGameDataToolStripMenuItem.Size = new System.Drawing.Size(206, 22);
            this.extractGameDataToolStripMenuItem.Text = "Extract Game Data";
            this.extractGameDataToolStripMenuItem.Click += new System.EventHandler(this.extractGameDataToolStripMenuItem_Click);
            // 
            // configureBuldozerToolStripMenuItem
            // 
            this.configureBuldozerToolStripMenuItem.Name = "configureBuldozerToolStripMenuItem";
            this.configureBuldozerToolStripMenuItem.Size = new System.Drawing.Size(206, 22);
            this.configureBuldozerToolStripMenuItem.Text = "Configure Buldozer";
            this.configureBuldozerToolStripMenuItem.Click += new System.EventHandler(this.configureBuldozerToolStripMenuItem_Click);
            // 
            // generalBinMakeRulesToolStripMenuItem
            // 
            this.generalBinMakeRulesToolStripMenuItem.Name = "generalBinMakeRulesToolStripMenuItem";
            this.generalBinMakeRulesToolStripMenuItem.Size = new System.Drawing.Size(206, 22);
            this.generalBinMakeRulesToolStripMenuItem.Text = "Generate Bin Make Rules";
            this.generalBinMakeRulesToolStripMenuItem.Click += new System.EventHandler(this.generalBinMakeRulesToolStripMenuItem_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(203, 6);
            // 
            // openCmdInToolsToolStripMenuItem
            // 
            this.openCmdInToolsToolStripMenuItem.Name = "openCmdInToolsToolStripMenuItem";
            this.openCmdInToolsToolStripMenuItem.Size = new System.Drawing.Size(206, 22);
            this.openCmdInToolsToolStripMenuItem.Text = "Open &Cmd in Tools";
            this.openCmdInToolsToolStripMenuItem.Click += new System.EventHandler(this.openCmdInToolsToolStripMenuItem_Click);
            // 
            // openCmdInWorkDriveToolStripMenuItem
            // 
            this.openCmdInWorkDriveToolStripMenuItem.Name = "openCmdInWorkDriveToolStripMenuItem";
            this.openCmdInWorkDriveToolStripMenuItem.Size = new System.Drawing.Size(206, 22);
            this.openCmdInWorkDriveToolStripMenuItem.Text = "Open &Cmd in Work Drive";
            this.openCmdInWorkDriveToolStripMenuItem.Click += new System.EventHandler(this.openCmdInWorkDriveToolStripMenuItem_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(203, 6);
            // 
            // exportSettingsToolStripMenuItem
            // 
            this.exportSettingsToolStripMenuItem.Name = "exportSettingsToolStripMenuItem";
            this.exportSettingsToolStripMenuItem.Size = new System.Drawing.Size(206, 22);
            this.exportSettingsToolStripMenuItem.Text = "Export Settings";
            this.exportSettingsToolStripMenuItem.Click += new System.EventHandler(this.exportSettingsToolStripMenuItem_Click);
            // 
            // groupBoxTools
            // 
            this.groupBoxTools.Controls.Add(this.buttonCeEditor);
            this.groupBoxTools.Controls.Add(this.buttonPublisher);
            this.groupBoxTools.Controls.Add(this.buttonAddonBuilder);
            this.groupBoxTools.Controls.Add(this.buttonWorkbench);
            this.groupBoxTools.Controls.Add(this.buttonObjectBuilder);
            this.groupBoxTools.Controls.Add(this.buttonTerrrainProcessor);
            this.groupBoxTools.Controls.Add(this.buttonTerrainBuilder);
            this.groupBoxTools.Location = new System.Drawing.Point(7, 24);
            this.groupBoxTools.Name = "groupBoxTools";
            this.groupBoxTools.Size = new System.Drawing.Size(386, 142);
            this.groupBoxTools.TabIndex = 1;
            this.groupBoxTools.TabStop = false;
            this.groupBoxTools.Text = "Tools";
            // 
            // buttonCeEditor
            // 
            this.buttonCeEditor.Location = new System.Drawing.Point(7, 106);
            this.buttonCeEditor.Name = "buttonCeEditor";
            this.buttonCeEditor.Size = new System.Drawing.Size(180, 23);
            this.buttonCeEditor.TabIndex = 7;
            this.buttonCeEditor.Text = "Economy Editor";
            this.buttonCeEditor.UseVisualStyleBackColor = true;
            this.buttonCeEditor.Click += new System.EventHandler(this.buttonCeEditor_Click);
            // 
            // buttonPublisher
            // 
            this.buttonPublisher.Location = new System.Drawing.Point(200, 77);
            this.buttonPublisher.Name = "buttonPublisher";
            this.buttonPublisher.Size = new System.Drawing.Size(180, 23);
            this.buttonPublisher.TabIndex = 6;
            this.buttonPublisher.Text = "Publisher";
            this.buttonPublisher.UseVisualStyleBackColor = true;
            this.buttonPublisher.Click += new System.EventHandler(this.buttonPublisher_Click);
            // 
            // buttonAddonBuilder
            // 
            this.buttonAddonBuilder.Location = new System.Drawing.Point(7, 77);
            this.buttonAddonBuilder.Name = "buttonAddonBuilder";
            this.buttonAddonBuilder.Size = new System.Drawing.Size(180, 23);
            this.buttonAddonBuilder.TabIndex = 5;
            this.buttonAddonBuilder.Text = "Addon Builder";
            this.buttonAddonBuilder.UseVisualStyleBackColor = true;
            this.buttonAddonBuilder.Click += new System.EventHandler(this.buttonAddonBuilder_Click);
            // 
            // buttonWorkbench
            // 
            this.buttonWorkbench.Location = new System.Drawing.Point(7, 19);
            this.buttonWorkbench.Name = "buttonWorkbench";
            this.buttonWorkbench.Size = new System.Drawing.Size(180, 23);
            this.buttonWorkbench.TabIndex = 1;
            this.buttonWorkbench.Text = "Workbench";
            this.buttonWorkbench.UseVisualStyleBackColor = true;
            this.buttonWorkbench.Click += new System.EventHandler(this.buttonWorkbench_Click);
            // 
            // buttonObjectBuilder
            // 
            this.buttonObjectBuilder.Location = new System.Drawing.Point(7, 48);
            this.buttonObjectBuilder.Name = "buttonObjectBuilder";
            this.buttonObjectBuilder.Size = new System.Drawing.Size(180, 23);
            this.buttonObjectBuilder.TabIndex = 3;
            this.buttonObjectBuilder.Text = "Object Builder";
            this.buttonObjectBuilder.UseVisualStyleBackColor = true;
            this.buttonObjectBuilder.Click += new System.EventHandler(this.buttonObjectBuilder_Click);
            // 
            // buttonTerrrainProcessor
            // 
            this.buttonTerrrainProcessor.Location = new System.Drawing.Point(200, 48);
            this.buttonTerrrainProcessor.Name = "buttonTerrrainProcessor";
            this.buttonTerrrainProcessor.Size = new System.Drawing.Size(180, 23);
            this.buttonTerrrainProcessor.TabIndex = 4;
            this.buttonTerrrainProcessor.Text = "Terrain Processor";
            this.buttonTerrrainProcessor.UseVisualStyleBackColor = true;
            this.buttonTerrrainProcessor.Click += new System.EventHandler(this.buttonTerrrainProcessor_Click);
            // 
            // buttonTerrainBuilder
            // 
            this.buttonTerrainBuilder.Location = new System.Drawing.Point(200, 19);
            this.buttonTerrainBuilder.Name = "buttonTerrainBuilder";
            this.buttonTerrainBuilder.Size = new System.Drawing.Size(180, 23);
            this.buttonTerrainBuilder.TabIndex = 2;
            this.buttonTerrainBuilder.Text = "Terrain Builder";
            this.buttonTerrainBuilder.UseVisualStyleBackColor = true;
            this.buttonTerrainBuilder.Click += new System.EventHandler(this.buttonTerrainBuilder_Click);
            // 
            // groupBoxStatus
            // 
            this.groupBoxStatus.Controls.Add(this.labelSteamStatus);
            this.groupBoxStatus.Controls.Add(this.labelWorkbenchStatus);
            this.groupBoxStatus.Controls.Add(this.labelWorkDriveStatus);
            this.groupBoxStatus.Controls.Add(this.labelToolsStatus);
            this.groupBoxStatus.Controls.Add(this.labelSteamDesc);
            this.groupBoxStatus.Controls.Add(this.labelWorkDriveDesc);
            this.groupBoxStatus.Controls.Add(this.labelToolsDesc);
            this.groupBoxStatus.Controls.Add(this.labelWorkbenchDesc);
            this.groupBoxStatus.Location = new System.Drawing.Point(7, 304);
            this.groupBoxStatus.Name = "groupBoxStatus";
            this.groupBoxStatus.Size = new System.Drawing.Size(386, 66);
            this.groupBoxStatus.TabIndex = 2;
            this.groupBoxStatus.TabStop = false;
            this.groupBoxStatus.Text = "Status";
            // 
            // labelSteamStatus
            // 
            this.labelSteamStatus.Location = new System.Drawing.Point(360, 38);
            this.labelSteamStatus.Name = "labelSteamStatus";
            this.labelSteamStatus.Size = new System.Drawing.Size(23, 23);
            this.labelSteamStatus.TabIndex = 10;
            this.labelSteamStatus.Text = "S";
            this.labelSteamStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // labelWorkbenchStatus
            // 
            this.labelWorkbenchStatus.Location = new System.Drawing.Point(360, 15);
            this.labelWorkbenchStatus.Name = "labelWorkbenchStatus";
            this.labelWorkbenchStatus.Size = new System.Drawing.Size(23, 23);
            this.labelWorkbenchStatus.TabIndex = 9;
            this.labelWorkbenchStatus.Text = "S";
            this.labelWorkbenchStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // labelWorkDriveStatus
            // 
            this.labelWorkDriveStatus.Location = new System.Drawing.Point(166, 38);
            this.labelWorkDriveStatus.Name = "labelWorkDriveStatus";
            this.labelWorkDriveStatus.Size = new System.Drawing.Size(23, 23);
            this.labelWorkDriveStatus.TabIndex = 8;
            this.labelWorkDriveStatus.Text = "S";
            this.labelWorkDriveStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // labelToolsStatus
            // 
            this.labelToolsStatus.Location = new System.Drawing.Point(166, 16);
            this.labelToolsStatus.Name = "labelToolsStatus";
            this.labelToolsStatus.Size = new System.Drawing.Size(23, 23);
            this.labelToolsStatus.TabIndex = 7;
            this.labelToolsStatus.Text = "S";
            this.labelToolsStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // labelSteamDesc
            // 
            this.labelSteamDesc.Location = new System.Drawing.Point(204, 38);
            this.labelSteamDesc.Name = "labelSteamDesc";
            this.labelSteamDesc.Size = new System.Drawing.Size(160, 23);
            this.labelSteamDesc.TabIndex = 6;
            this.labelSteamDesc.Text = "Steam";
            this.labelSteamDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelWorkDriveDesc
            // 
            this.labelWorkDriveDesc.Location = new System.Drawing.Point(12, 38);
            this.labelWorkDriveDesc.Name = "labelWorkDriveDesc";
            this.labelWorkDriveDesc.Size = new System.Drawing.Size(160, 23);
            this.labelWorkDriveDesc.TabIndex = 2;
            this.labelWorkDriveDesc.Text = "Workdrive";
            this.labelWorkDriveDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelToolsDesc
            // 
            this.labelToolsDesc.Location = new System.Drawing.Point(12, 16);
            this.labelToolsDesc.Name = "labelToolsDesc";
            this.labelToolsDesc.Size = new System.Drawing.Size(160, 23);
            this.labelToolsDesc.TabIndex = 1;
            this.labelToolsDesc.Text = "Tools";
            this.labelToolsDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelWorkbenchDesc
            // 
            this.labelWorkbenchDesc.Location = new System.Drawing.Point(204, 16);
            this.labelWorkbenchDesc.Name = "labelWorkbenchDesc";
            this.labelWorkbenchDesc.Size = new System.Drawing.Size(160, 23);
            this.labelWorkbenchDesc.TabIndex = 0;
            this.labelWorkbenchDesc.Text = "Workbench";
            this.labelWorkbenchDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // notifyIcon
            // 
            this.notifyIcon.ContextMenuStrip = this.notifyIconMenuStrip;
            this.notifyIcon.Icon = ((System.Drawing.Icon)(resources.GetObject("notifyIcon.Icon")));
            this.notifyIcon.Text = "notifyIcon";
            this.notifyIcon.Visible = true;
            this.notifyIcon.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.notifyIcon_MouseDoubleClick);
            // 
            // notifyIconMenuStrip
            // 
            this.notifyIconMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.hideToolStripMenuItem1,
                this.quitToolStripMenuItem1});
            this.notifyIconMenuStrip.Name = "contextMenuStrip1";
            this.notifyIconMenuStrip.Size = new System.Drawing.Size(121, 48);
            // 
            // hideToolStripMenuItem1
            // 
            this.hideToolStripMenuItem1.Name = "hideToolStripMenuItem1";
            this.hideToolStripMenuItem1.Size = new System.Drawing.Size(120, 22);
            this.hideToolStripMenuItem1.Text = "HideText";
            this.hideToolStripMenuItem1.Click += new System.EventHandler(this.hideToolStripMenuItem_Click);
            // 
            // quitToolStripMenuItem1
            // 
            this.quitToolStripMenuItem1.Name = "quitToolStripMenuItem1";
            this.quitToolStripMenuItem1.Size = new System.Drawing.Size(120, 22);
            this.quitToolStripMenuItem1.Text = "Quit";
            this.quitToolStripMenuItem1.Click += new System.EventHandler(this.quitToolStripMenuItem_Click);
            // 
            // groupBoxUtils
            // 
            this.groupBoxUtils.Controls.Add(this.buttonNavMeshGeneratorFolder);
            this.groupBoxUtils.Controls.Add(this.buttonTexViewFolder);
            this.groupBoxUtils.Controls.Add(this.buttonBrivaViaFodler);
            this.groupBoxUtils.Controls.Add(this.buttonCfgCOnfigFolder);
            this.groupBoxUtils.Controls.Add(this.buttonImageToPaaFolder);
            this.groupBoxUtils.Controls.Add(this.buttonBankRevFolder);
            this.groupBoxUtils.Controls.Add(this.buttonNavMeshGenerator);
            this.groupBoxUtils.Controls.Add(this.buttonCfgConvert);
            this.groupBoxUtils.Controls.Add(this.buttonBankRev);
            this.groupBoxUtils.Controls.Add(this.buttonImageToPaa);
            this.groupBoxUtils.Controls.Add(this.buttonTexView);
            this.groupBoxUtils.Controls.Add(this.buttonBrivaVia);
            this.groupBoxUtils.Location = new System.Drawing.Point(7, 172);
            this.groupBoxUtils.Name = "groupBoxUtils";
            this.groupBoxUtils.Size = new System.Drawing.Size(386, 126);
            this.groupBoxUtils.TabIndex = 7;
            this.groupBoxUtils.TabStop = false;
            this.groupBoxUtils.Text = "Utilities";
            // 
            // buttonNavMeshGeneratorFolder
            // 
            this.buttonNavMeshGeneratorFolder.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonNavMeshGeneratorFolder.BackgroundImage")));
            this.buttonNavMeshGeneratorFolder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonNavMeshGeneratorFolder.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonNavMeshGeneratorFolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonNavMeshGeneratorFolder.Location = new System.Drawing.Point(357, 77);
            this.buttonNavMeshGeneratorFolder.Margin = new System.Windows.Forms.Padding(0);
            this.buttonNavMeshGeneratorFolder.Name = "buttonNavMeshGeneratorFolder";
            this.buttonNavMeshGeneratorFolder.Size = new System.Drawing.Size(23, 23);
            this.buttonNavMeshGeneratorFolder.TabIndex = 112;
            this.buttonNavMeshGeneratorFolder.TabStop = false;
            this.buttonNavMeshGeneratorFolder.UseVisualStyleBackColor = true;
            this.buttonNavMeshGeneratorFolder.Click += new System.EventHandler(this.buttonNavMeshGeneratorFolder_Click);
            // 
            // buttonTexViewFolder
            // 
            this.buttonTexViewFolder.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonTexViewFolder.BackgroundImage")));
            this.buttonTexViewFolder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonTexViewFolder.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonTexViewFolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonTexViewFolder.Location = new System.Drawing.Point(357, 48);
            this.buttonTexViewFolder.Margin = new System.Windows.Forms.Padding(0);
            this.buttonTexViewFolder.Name = "buttonTexViewFolder";
            this.buttonTexViewFolder.Size = new System.Drawing.Size(23, 23);
            this.buttonTexViewFolder.TabIndex = 111;
            this.buttonTexViewFolder.TabStop = false;
            this.buttonTexViewFolder.UseVisualStyleBackColor = true;
            this.buttonTexViewFolder.Click += new System.EventHandler(this.buttonTexViewFolder_Click);
            // 
            // buttonBrivaViaFodler
            // 
            this.buttonBrivaViaFodler.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonBrivaViaFodler.BackgroundImage")));
            this.buttonBrivaViaFodler.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonBrivaViaFodler.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonBrivaViaFodler.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonBrivaViaFodler.Location = new System.Drawing.Point(357, 19);
            this.buttonBrivaViaFodler.Margin = new System.Windows.Forms.Padding(0);
            this.buttonBrivaViaFodler.Name = "buttonBrivaViaFodler";
            this.buttonBrivaViaFodler.Size = new System.Drawing.Size(23, 23);
            this.buttonBrivaViaFodler.TabIndex = 110;
            this.buttonBrivaViaFodler.TabStop = false;
            this.buttonBrivaViaFodler.UseVisualStyleBackColor = true;
            this.buttonBrivaViaFodler.Click += new System.EventHandler(this.buttonBrivaViaFodler_Click);
            // 
            // buttonCfgCOnfigFolder
            // 
            this.buttonCfgCOnfigFolder.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonCfgCOnfigFolder.BackgroundImage")));
            this.buttonCfgCOnfigFolder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonCfgCOnfigFolder.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonCfgCOnfigFolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonCfgCOnfigFolder.Location = new System.Drawing.Point(164, 77);
            this.buttonCfgCOnfigFolder.Margin = new System.Windows.Forms.Padding(0);
            this.buttonCfgCOnfigFolder.Name = "buttonCfgCOnfigFolder";
            this.buttonCfgCOnfigFolder.Size = new System.Drawing.Size(23, 23);
            this.buttonCfgCOnfigFolder.TabIndex = 109;
            this.buttonCfgCOnfigFolder.TabStop = false;
            this.buttonCfgCOnfigFolder.UseVisualStyleBackColor = true;
            this.buttonCfgCOnfigFolder.Click += new System.EventHandler(this.buttonCfgCOnfigFolder_Click);
            // 
            // buttonImageToPaaFolder
            // 
            this.buttonImageToPaaFolder.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonImageToPaaFolder.BackgroundImage")));
            this.buttonImageToPaaFolder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonImageToPaaFolder.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonImageToPaaFolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonImageToPaaFolder.Location = new System.Drawing.Point(164, 48);
            this.buttonImageToPaaFolder.Margin = new System.Windows.Forms.Padding(0);
            this.buttonImageToPaaFolder.Name = "buttonImageToPaaFolder";
            this.buttonImageToPaaFolder.Size = new System.Drawing.Size(23, 23);
            this.buttonImageToPaaFolder.TabIndex = 108;
            this.buttonImageToPaaFolder.TabStop = false;
            this.buttonImageToPaaFolder.UseVisualStyleBackColor = true;
            this.buttonImageToPaaFolder.Click += new System.EventHandler(this.buttonImageToPaaFolder_Click);
            // 
            // buttonBankRevFolder
            // 
            this.buttonBankRevFolder.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonBankRevFolder.BackgroundImage")));
            this.buttonBankRevFolder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonBankRevFolder.Cursor = System.Windows.Forms.Cursors.Hand;
            this.buttonBankRevFolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray;
            this.buttonBankRevFolder.Location = new System.Drawing.Point(164, 19);
            this.buttonBankRevFolder.Margin = new System.Windows.Forms.Padding(0);
            this.buttonBankRevFolder.Name = "buttonBankRevFolder";
            this.buttonBankRevFolder.Size = new System.Drawing.Size(23, 23);
            this.buttonBankRevFolder.TabIndex = 107;
            this.buttonBankRevFolder.TabStop = false;
            this.buttonBankRevFolder.UseVisualStyleBackColor = true;
            this.buttonBankRevFolder.Click += new System.EventHandler(this.buttonBankRevFolder_Click);
            // 
            // buttonNavMeshGenerator
            // 
            this.buttonNavMeshGenerator.Location = new System.Drawing.Point(200, 77);
            this.buttonNavMeshGenerator.Name = "buttonNavMeshGenerator";
            this.buttonNavMeshGenerator.Size = new System.Drawing.Size(157, 23);
            this.buttonNavMeshGenerator.TabIndex = 6;
            this.buttonNavMeshGenerator.Text = "Nav Mesh Generator";
            this.buttonNavMeshGenerator.UseVisualStyleBackColor = true;
            this.buttonNavMeshGenerator.Click += new System.EventHandler(this.buttonNavMeshGenerator_Click);
            // 
            // buttonCfgConvert
            // 
            this.buttonCfgConvert.Location = new System.Drawing.Point(7, 77);
            this.buttonCfgConvert.Name = "buttonCfgConvert";
            this.buttonCfgConvert.Size = new System.Drawing.Size(157, 23);
            this.buttonCfgConvert.TabIndex = 5;
            this.buttonCfgConvert.Text = "Cfg Convert";
            this.buttonCfgConvert.UseVisualStyleBackColor = true;
            this.buttonCfgConvert.Click += new System.EventHandler(this.buttonCfgConvert_Click);
            // 
            // buttonBankRev
            // 
            this.buttonBankRev.Location = new System.Drawing.Point(7, 19);
            this.buttonBankRev.Name = "buttonBankRev";
            this.buttonBankRev.Size = new System.Drawing.Size(157, 23);
            this.buttonBankRev.TabIndex = 1;
            this.buttonBankRev.Text = "BankRev";
            this.buttonBankRev.UseVisualStyleBackColor = true;
            this.buttonBankRev.Click += new System.EventHandler(this.buttonBankRev_Click);
            // 
            // buttonImageToPaa
            // 
            this.buttonImageToPaa.Location = new System.Drawing.Point(7, 48);
            this.buttonImageToPaa.Name = "buttonImageToPaa";
            this.buttonImageToPaa.Size = new System.Drawing.Size(157, 23);
            this.buttonImageToPaa.TabIndex = 3;
            this.buttonImageToPaa.Text = "Image To PAA";
            this.buttonImageToPaa.UseVisualStyleBackColor = true;
            this.buttonImageToPaa.Click += new System.EventHandler(this.buttonImageToPaa_Click);
            // 
            // buttonTexView
            // 
            this.buttonTexView.Location = new System.Drawing.Point(200, 48);
            this.buttonTexView.Name = "buttonTexView";
            this.buttonTexView.Size = new System.Drawing.Size(157, 23);
            this.buttonTexView.TabIndex = 4;
            this.buttonTexView.Text = "Tex View";
            this.buttonTexView.UseVisualStyleBackColor = true;
            this.buttonTexView.Click += new System.EventHandler(this.buttonTexView_Click);
            // 
            // buttonBrivaVia
            // 
            this.buttonBrivaVia.Location = new System.Drawing.Point(200, 19);
            this.buttonBrivaVia.Name = "buttonBrivaVia";
            this.buttonBrivaVia.Size = new System.Drawing.Size(157, 23);
            this.buttonBrivaVia.TabIndex = 2;
            this.buttonBrivaVia.Text = "DS Utils";
            this.buttonBrivaVia.UseVisualStyleBackColor = true;
            this.buttonBrivaVia.Click += new System.EventHandler(this.buttonBrivaVia_Click);
            // 
            // settingsWatcher
            // 
            this.settingsWatcher.EnableRaisingEvents = true;
            this.settingsWatcher.Filter = "*.ini";
            this.settingsWatcher.NotifyFilter = System.IO.NotifyFilters.Attributes | System.IO.NotifyFilters.Size | System.IO.NotifyFilters.LastWrite;
            this.settingsWatcher.SynchronizingObject = this;
            this.settingsWatcher.Changed += new System.IO.FileSystemEventHandler(this.settingsWatcher_Changed);
            // 
            // statusTick
            // 
            this.statusTick.Enabled = true;
            this.statusTick.Interval = 500;
            this.statusTick.Tick += new System.EventHandler(this.statusTick_Tick);
            // 
            // toolTipError
            // 
            this.toolTipError.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.toolTipError.ForeColor = System.Drawing.SystemColors.Highlight;
            this.toolTipError.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning;
            this.toolTipError.ToolTipTitle = "Warning";
            // 
            // toolTipInfo
            // 
            this.toolTipInfo.BackColor = System.Drawing.SystemColors.ControlLightLight;
            // 
            // Main
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(400, 381);
            this.Controls.Add(this.groupBoxUtils);
            this.Controls.Add(this.groupBoxStatus);
            this.Controls.Add(this.groupBoxTools);
            this.Controls.Add(this.menuStrip);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.menuStrip;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Main";
            this.Text = "DayZ Tools";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ExitMain);
            this.Load += new System.EventHandler(this.FormMain_Load);
            this.Shown += new System.EventHandler(this.Main_Shown);
            this.menuStrip.ResumeLayout(false);
            this.menuStrip.PerformLayout();
            this.groupBoxTools.ResumeLayout(false);
            this.groupBoxStatus.ResumeLayout(false);
            this.notifyIconMenuStrip.ResumeLayout(false);
            this.groupBoxUtils.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.settingsWatcher)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.MenuStrip menuStrip;
        private System.Windows.Forms.ToolStripMenuItem fileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem settingsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem toolsDirectoryToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem toolsLogsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem gameLogsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem helpToolStripMenuItem;
        private System.Windows.Forms.GroupBox groupBoxTools;
        private System.Windows.Forms.HelpProvider help;
        private System.Windows.Forms.Button buttonTerrainBuilder;
        private System.Windows.Forms.ToolStripMenuItem toolsToolStripMenuItem;
        private System.Windows.Forms.Button buttonTerrrainProcessor;
        private System.Windows.Forms.ToolStripMenuItem mountDrivePToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem extractGameDataToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem configureBuldozerToolStripMenuItem;
        private System.Windows.Forms.Button buttonObjectBuilder;
        private System.Windows.Forms.Button buttonWorkbench;
        private System.Windows.Forms.GroupBox groupBoxStatus;
        private System.Windows.Forms.ToolStripMenuItem wdToolStripMenuItem;
        /// <summary>
        /// Owned by components; it is made visible here and hidden only in ExitMain.
        /// </summary>
        private System.Windows.Forms.NotifyIcon notifyIcon;
        private System.Windows.Forms.ContextMenuStrip notifyIconMenuStrip;
        private System.Windows.Forms.Label labelWorkDriveDesc;
        private System.Windows.Forms.Label labelToolsDesc;
        private System.Windows.Forms.Label labelWorkbenchDesc;
        private System.Windows.Forms.Label labelSteamDesc;
        private System.Windows.Forms.Label labelSteamStatus;
        private System.Windows.Forms.Label labelWorkbenchStatus;
        private System.Windows.Forms.Label labelWorkDriveStatus;
        private System.Windows.Forms.Label labelToolsStatus;
        private System.Windows.Forms.Button buttonPublisher;
        private System.Windows.Forms.Button buttonAddonBuilder;
        private System.Windows.Forms.GroupBox groupBoxUtils;
        private System.Windows.Forms.Button buttonNavMeshGenerator;
        private System.Windows.Forms.Button buttonCfgConvert;
        private System.Windows.Forms.Button buttonBankRev;
        private System.Windows.Forms.Button buttonImageToPaa;
        private System.Windows.Forms.Button buttonTexView;
        private System.Windows.Forms.Button buttonBrivaVia;
        internal System.Windows.Forms.Button buttonNavMeshGeneratorFolder;
        internal System.Windows.Forms.Button buttonTexViewFolder;
        internal System.Windows.Forms.Button buttonBrivaViaFodler;
        internal System.Windows.Forms.Button buttonCfgCOnfigFolder;
        internal System.Windows.Forms.Button buttonImageToPaaFolder;
        internal System.Windows.Forms.Button buttonBankRevFolder;
        private System.Windows.Forms.ToolStripMenuItem hideToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem quitToolStripMenuItem;
        /// <summary>
        /// Tray copy of the Hide item: the constructor copies its shortcut and caption from the
        /// File menu item, and the hide toggle keeps the caption in step.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem hideToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem quitToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem viewHelpToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem sendFeedbackToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem bugReportToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem suggestionToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem licenseToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem aboutDayZToolsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem openCmdInToolsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem openCmdInWorkDriveToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.Button buttonCeEditor;
        /// <summary>
        /// Set up in two places: the designer enables events and sets a *.ini filter and the change
        /// types, and Load sets the path and narrows the filter.
        /// </summary>
        private System.IO.FileSystemWatcher settingsWatcher;
        /// <summary>
        /// Drives the repeating status check: 500 ms before the first tick, 10 s afterwards.
        /// </summary>
        private System.Windows.Forms.Timer statusTick;
        /// <summary>
        /// Warning-styled tooltip; UpdateStatus gives it the text for failing labels and clears it
        /// for passing ones.
        /// </summary>
        private System.Windows.Forms.ToolTip toolTipError;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripMenuItem exportSettingsToolStripMenuItem;
        /// <summary>
        /// Plain tooltip that receives the text for passing labels.
        /// </summary>
        private System.Windows.Forms.ToolTip toolTipInfo;
        private System.Windows.Forms.ToolTip toolTipButton;
        private System.Windows.Forms.ToolStripMenuItem generalBinMakeRulesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem gameDirectoryToolStripMenuItem;

        #endregion // designer
    }
}
