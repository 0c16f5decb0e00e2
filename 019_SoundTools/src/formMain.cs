/*
 * Drives a Windows Forms front end that queues sound files in a list view and converts each
 * checked one by launching an external command-line tool. Files arrive by folder browse or drag
 * and drop through ScanFolder and addFile, which filter by the selected format and skip paths
 * already listed. btnValidate_Click runs the checked rows one at a time. It waits for each tool
 * process while pumping UI messages, moves the output when a destination folder is set, and
 * colours each row by outcome. A timer recounts checked rows to drive the queue label, button
 * state and progress maximum, and option changes are persisted through param once the form has
 * loaded.
 */
using LibCommon;
using log4net;
using Sound;
using SoundTools.Properties;
using SoundTools.Utils;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using LibCommon.Helpers;

namespace SoundTools
{
    public partial class formMain : Form
    {
        /// <summary>
        /// Serves two roles: the number of timer ticks the post-run refresh pause lasts, and the
        /// largest interval refreshUI_Tick assigns for very large queues.
        /// </summary>
        const int SkipRefreshUITicksMax = 500;

        /// <summary>
        /// Run states; getStateImage maps them to status icons, and btnValidate_Click uses working
        /// and canceled to decide whether a click starts a run or asks to stop one.
        /// </summary>
        public enum appState
        {
            unchanged,
            ready,
            canceled,
            succeeded,
            failed,
            busy,
            working
        }

        /// <summary>
        /// Static, so it is shared by every formMain instance: unchanged between runs, working
        /// during a run, and canceled once a stop has been asked for.
        /// </summary>
        private static formMain.appState ApplicationState = formMain.appState.unchanged;
        /* Result datagridview state */
        public static Color foregroundOK = Color.Black;
        public static Color backgroundOK = Color.White;
        public static Color foregroundUNK = Color.Orange;
        public static Color backgroundUNK = Color.White;
        public static Color foregroundNOK = Color.Red;
        public static Color backgroundNOK = Color.White;
        /// <summary>
        /// Excluded and Included tint the name cell when cleanList_Click unchecks or checks a row
        /// by format; the ProceededOK and ProceededNOK pair marks rows after a run.
        /// </summary>
        public static Color foregroundExcluded = Color.Gray;
        public static Color foregroundIncluded = Color.Black;
        public static Color foregroundProceededOK = Color.DarkGreen;
        public static Color foregroundProceededNOK = Color.DarkRed;


        /// <summary>
        /// Index of the first focused row found when the context menu opens; it keeps its previous
        /// value when no row has focus.
        /// </summary>
        private int fileTableSelectedItem = -1;
        /// <summary>
        /// Row under the last right-click, or -1 when no row was hit.
        /// </summary>
        private int fileTableContextMenuSelectedIndex = -1;
        /// <summary>
        /// Checked-row count from the last refresh tick, used as the progress bar maximum when a
        /// run starts.
        /// </summary>
        private int fileToProcessCount = 0;
        /// <summary>
        /// Counts files the tool was launched for during the current run; reset at run start.
        /// </summary>
        private int fileProcessedCount = 0;
        /// <summary>
        /// Set from optSubDirs; until that handler runs it holds the enum default,
        /// TopDirectoryOnly, so folder scans stay flat.
        /// </summary>
        public System.IO.SearchOption optSearchOption;
        /// <summary>
        /// Mirrors optOverride; when false, a checked file whose result already exists is skipped.
        /// </summary>
        public bool boptOverride;
        private int fileErrorCount = 0;
        private int fileSuccessCount = 0;
        /// <summary>
        /// False while formMain_Load restores saved options, so the change handlers that fire then
        /// do not write the values back to param.
        /// </summary>
        private bool bFormReady = false;
        /// <summary>
        /// Full path of the row last right-clicked, used as the argument of the play command.
        /// </summary>
        internal static string currentSound = null;

        /// <summary>
        /// The numeric values are what gets persisted under optSourceFormat: WAV is 0 and WSS is 1.
        /// </summary>
        public enum sourceFormat
        {
            WAV,
            WSS
        }

        /// <summary>
        /// Attached to each tool process's OutputDataReceived. Non-empty lines are handed to
        /// SetText, and the null sent when the stream closes is dropped.
        /// </summary>
        internal void StdOutHandler(object sendingProcess, DataReceivedEventArgs outLine)
        {
            if (!String.IsNullOrEmpty(outLine.Data))
            {
                SetText(outLine.Data);
            }
        }

        /// <summary>
        /// Set after a run so that refreshUI_Tick stops overwriting the final status for
        /// SkipRefreshUITicksMax ticks.
        /// </summary>
        private bool bSkipRefreshUI = false;
        /// <summary>
        /// Countdown for that pause; it equals the maximum whenever no pause is running.
        /// </summary>
        private int SkipRefreshUITicks = SkipRefreshUITicksMax;

        private void SetText(string text)
        {
        }

        /// <summary>
        /// optOverride starts checked; formMain_Load later replaces this with the saved value,
        /// which defaults to true.
        /// </summary>
        public formMain()
        {
            InitializeComponent();
            optOverride.Checked = true;
        }

        /// <summary>
        /// Picking a folder fills the destination box and turns the destination option on;
        /// cancelling the dialog leaves both as they were.
        /// </summary>
        private void browse_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog folderDialog = new FolderBrowserDialog();
            if (folderDialog.ShowDialog() == DialogResult.OK)
            {
                optDestDir.Text = folderDialog.SelectedPath;
                optDest.Checked = true;
            }
        }

             
        /// <summary>
        /// Opens at the last saved source folder. The chosen path is saved even when it is not a
        /// directory, but only a directory is scanned, and the destination box text is saved before
        /// the scan.
        /// </summary>
        private void browseSource_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog folderDialog = new FolderBrowserDialog();
            folderDialog.SelectedPath = param.Get("srcDir", "");
            if (folderDialog.ShowDialog() == DialogResult.OK)
            {
                if (fileSys.isDirectory(folderDialog.SelectedPath))
                {
                    param.Set("optDestDir", optDestDir.Text);
                    ScanFolder(folderDialog.SelectedPath);
                }

                param.Set("srcDir", folderDialog.SelectedPath);
            }

        }

        /// <summary>
        /// Adds every matching file under pPath, recursing when optSearchOption says so, and
        /// reports counts. Rows hold name, extension, full path, size and channel count in that
        /// order; other methods read SubItems[0] to [3] by these positions.
        /// </summary>
        internal void ScanFolder(string pPath)
        {
            int added = 0;
            int duplicate = 0;
            displayStatus("Searching for files to add...", appState.busy);

            // GetFiles is given *.* and the search option, so the format filter is applied per
            // file below.
            string[] files = LibCommon.Helpers.FileSystem.GetFiles(pPath, "*.*", this.optSearchOption);
            foreach (string path in files)
            {
                string fileName = Path.GetFileNameWithoutExtension(path);
                string fileExt = Path.GetExtension(path);
                string fullPath = Path.GetFullPath(path);
                string fileSize = Common.getFormattedFileSize(path);
                string fileChannel = "-";

                // The channel column is filled only in WAV mode; WSS rows show a dash.
                if (optWAV.Checked)
                {
                    WAVFormat audioFormat = WAVFile.GetAudioFormat(fullPath);
                    fileChannel = audioFormat.NumChannels.ToString();
                }

                Boolean isDuplicate = false;

                // && binds tighter than ||, so a file passes when it matches either enabled,
                // checked format. The extension test is case-sensitive: a file ending in .WAV
                // fails it.
                Boolean isValid = optWAV.Checked && fileExt == ".wav" && optWAV.Enabled || optWSS.Checked && fileExt == ".wss" && optWSS.Enabled;

                // Duplicates are found by exact string match on the full-path column, with one
                // linear pass over the table per file.
                for (int i = 0; i < fileTable.Items.Count; i++)
                {

                    if (fullPath == fileTable.Items[i].SubItems[2].Text)
                    {
                        duplicate++;
                        isDuplicate = true;
                    }

                }
                if (isValid && !isDuplicate)
                {
                    ListViewItem newItem = new ListViewItem(new[] {
                                        fileName,
                                        fileExt,
                                        fullPath,
                                        fileSize,
                                        fileChannel
                    });

                    fileTable.Items.Add(newItem);
                    newItem.Checked = true;

                    added++;
                }
            }

            // With nothing added and no duplicates, a message box is shown instead of a summary,
            // and the status bar keeps the busy searching text.
            if (added == 0 && duplicate == 0)
            {
                MessageBox.Show("No valid file was found", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);
                return;
            }

            if (duplicate > 0)
            {
                // Example: 3 added and 2 duplicates from C:\snd gives Added: 3 files (2
                // duplicate(s)) from "C:\snd". With 1 added the plural s is dropped, and 0 added
                // also reads file.
                displayStatus(String.Format("Added: {0} file{3} ({1} duplicate(s)) from \"{2}\"", added, duplicate, pPath, added > 1 ? "s" : ""), appState.ready);
            }
            else
            {
                displayStatus(String.Format("Added: {0} file{2} from \"{1}\"", added, pPath, added > 1 ? "s" : ""), appState.ready);
            }
        }

        /// <summary>
        /// Single-file version of ScanFolder's per-file step, used for dropped files. It applies
        /// the same format and duplicate rules but posts one status line per call.
        /// </summary>
        internal void addFile(string item)
        {

            string fileName = Path.GetFileNameWithoutExtension(item);
            string fileExt = Path.GetExtension(item);
            string fullPath = Path.GetFullPath(item);
            string fileSize = Common.getFormattedFileSize(item);
            string fileChannel = "-";

            if (optWAV.Checked)
            {
                WAVFormat audioFormat = WAVFile.GetAudioFormat(fullPath);
                fileChannel = audioFormat.NumChannels.ToString();
            }

            Boolean isValid = false;
            Boolean isDuplicate = false;

            if (optWAV.Checked && fileExt == ".wav" && optWAV.Enabled)
            {
                isValid = true;
            }

            if (optWSS.Checked && fileExt == ".wss" && optWSS.Enabled)
            {
                isValid = true;
            }

            for (var i = 0; i < fileTable.Items.Count; i++)
            {
                if (fullPath == fileTable.Items[i].SubItems[2].Text)
                {
                    isDuplicate = true;
                }
            }

            if (isValid && !isDuplicate)
            {
                ListViewItem newItem = new ListViewItem(new[] {
                                        fileName,
                                        fileExt,
                                        fullPath,
                                        fileSize,
                                        fileChannel
                 });

                fileTable.Items.Add(newItem);
                newItem.Checked = true;
            }

            // A duplicate takes precedence in the message even when the file would not have been
            // valid.
            displayStatus(isDuplicate ? "File skipped (duplicate)" : (isValid ? "Added: 1 file" : "No file added"), appState.ready);
        }

        /// <summary>
        /// Two-argument calls bind to this overload rather than the one with the optional flag,
        /// because C# prefers the candidate that needs no default arguments. It sets icon and text,
        /// echoes to an attached console, appends to the output box, logs, and scrolls the box to
        /// the end.
        /// </summary>
        internal void displayStatus(string text, appState state)
        {

            icoStatus.Image = getStateImage(state);
            textStatus.Text = text;

            if (config.AttachedConsole)
                Console.WriteLine(text);

            stdoutBox.AppendText(text + Environment.NewLine);
            Logger.Log.Info(text);

            textBoxScrollToEnd(stdoutBox);
        }

        /// <summary>
        /// Writes text without a line break and leaves the icon and scroll position alone, so
        /// several calls can build one output line.
        /// </summary>
        internal void AppendStatus(string text)
        {

            if (config.AttachedConsole)
                Console.Write(text);

            Logger.Log.Info(text);
            stdoutBox.AppendText(text);

        }

        /// <summary>
        /// Placing the caret at the end of the text and scrolling to it keeps the newest line
        /// visible.
        /// </summary>
        private void textBoxScrollToEnd(RichTextBox _textBox)
        {
            _textBox.SelectionStart = _textBox.Text.Length;
            _textBox.ScrollToCaret();
        }

        /// <summary>
        /// Several states share icons: canceled and busy use the canceled image, while working,
        /// failed and unchanged all fall to the failed image.
        /// </summary>
        internal Bitmap getStateImage(appState state)
        {
            switch (state)
            {
                case appState.ready:
                    return Resources.taskAssigned_ca;

                case appState.canceled:
                case appState.busy:
                    return Resources.taskCanceled_ca;

                case appState.succeeded:
                    return Resources.taskSucceeded_ca;

                case appState.working:
                default:
                    return Resources.taskFailed_ca;
            }
        }

        /// <summary>
        /// No rows are removed here. Each row is checked when its extension matches the selected
        /// format and unchecked otherwise, with its name cell greyed when excluded; rows with any
        /// other extension are always unchecked.
        /// </summary>
        private void cleanList_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < fileTable.Items.Count; i++)
            {
                Boolean state = false;
                
                switch (fileTable.Items[i].SubItems[1].Text)
                {
                    case ".wss":
                        state = optWSS.Checked;
                        break;
                    case ".wav":
                        state = optWAV.Checked;
                        break;
                    default:
                        break;
                }

                fileTable.Items[i].Checked = state;
                fileTable.Items[i].SubItems[0].ForeColor = state ? foregroundIncluded : foregroundExcluded;
            }
        }

        /// <summary>
        /// Writes the format radio buttons and the three toggles to param under each control's
        /// Name, plus the compression index under optCompession, the key formMain_Load reads back.
        /// Before the form is ready it writes nothing.
        /// </summary>
        private void updateOptions()
        {
            if (!bFormReady)
            {
                return;
            }

            var param_booleans = new RadioButton[]{
                optWAV,
                optWSS
            };

            foreach (var item in param_booleans)
            {
                string key = item.Name;
                Boolean value = item.Checked;
                param.Set(key, value.ToString());
            }

            var param_toggles = new CheckBox[] {
                optOverride,
                optStereo,
                optSubDirs
            };
            
            foreach (var item in param_toggles)
            {
                param.Set(item.Name, item.Checked.ToString());
            }

            param.Set("optCompession", optCompression.SelectedIndex.ToString());
        }

        /// <summary>
        /// Colours the box red while its text is not an existing directory; only a valid path is
        /// saved, and only once the form is ready.
        /// </summary>
        private void optDestDir_TextChanged(object sender, EventArgs e)
        {
            if (fileSys.isDirectory(optDestDir.Text))
            {
                optDestDir.ForeColor = formMain.foregroundOK;
                optDestDir.BackColor = formMain.backgroundOK;

                if (bFormReady)
                {
                    param.Set("optDestDir", optDestDir.Text);
                }
            }
            else
            {
                optDestDir.ForeColor = formMain.foregroundNOK;
                optDestDir.BackColor = formMain.backgroundNOK;
            }
        }
        /// <summary>
        /// This handler and the ones below save their control under the key formMain_Load reads,
        /// skipping the save during loading.
        /// </summary>
        private void optCompression_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bFormReady) {
                param.Set("optCompession", optCompression.SelectedIndex.ToString());
            }
        }

        private void optStereo_CheckedChanged(object sender, EventArgs e)
        {
            if (bFormReady) {
                param.Set("optStereo", optStereo.Checked.ToString());
            }
        }

        private void optOverride_CheckedChanged(object sender, EventArgs e)
        {
            // boptOverride is updated even during loading, so the run logic sees the restored
            // value.
            this.boptOverride = optOverride.Checked;

            if (bFormReady)
            {
                param.Set("optOverride", optOverride.Checked.ToString());
            }
        }

        private void optSubDirs_CheckedChanged(object sender, EventArgs e)
        {

            if (bFormReady)
            {
                param.Set("optSubDirs", optSubDirs.Checked.ToString());
            }

            // Updated on every change, including during loading, so ScanFolder uses the restored
            // subfolder setting.
            optSearchOption = optSubDirs.Checked ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly;
        }

        private void optDest_CheckedChanged(object sender, EventArgs e)
        {
            if (bFormReady)
            {
                param.Set("optDest", optDest.Checked.ToString());
            }
            // The destination box is editable only while the destination option is on.
            optDestDir.Enabled = optDest.Checked;
        }

        /// <summary>
        /// Records the chosen format as 0 or 1, then re-runs cleanList_Click so the queue's checks
        /// follow the new format, and persists the options.
        /// </summary>
        private void optSourceFormat_changed(object sender, EventArgs e) {

            int sourceFormatIndex = (int)sourceFormat.WAV;
            if (optWSS.Checked)
            {
                config.toolname = "WAVToWSS.exe";
                sourceFormatIndex = (int)sourceFormat.WSS;
            }
            else
            {
                config.toolname = "WSSDecoder.exe";
            }

            param.Set("optSourceFormat", sourceFormatIndex.ToString());

            // cleanList_Click does not read its sender or arguments.
            cleanList_Click(new object(), EventArgs.Empty);
            updateOptions();
        }

        /// <summary>
        /// Restores the idle layout: options and browse controls are shown, and the table is
        /// narrowed back to make room for them.
        /// </summary>
        private void enableUI()
        {
            fileTable.Cursor = System.Windows.Forms.Cursors.Default;
            btnValidate.Text = "&Process files";
            btnValidate.Enabled = true;

            groupOptions.Visible = browseSource.Visible = optSubDirs.Visible = true;
            fileTable.Width = 597;
        }

        /// <summary>
        /// Hides the options during a run and widens the table into the freed space. With
        /// CancelButton true the button becomes a Cancel button and stays enabled; false just
        /// disables it.
        /// </summary>
        private void disableUI(Boolean CancelButton = true)
        {
            
            if (CancelButton) { btnValidate.Text = "&Cancel"; }
            btnValidate.Enabled = CancelButton;
            
            groupOptions.Visible = browseSource.Visible = optSubDirs.Visible = false;
            fileTable.Width = 796;
        }

        /// <summary>
        /// Removes every selected row; reached through the Delete key.
        /// </summary>
        private void deleteSelected()
        {
            foreach (ListViewItem item in fileTable.SelectedItems)
            {
                fileTable.Items.Remove(item);
            }
        }

        /// <summary>
        /// Checks the license first. Saved options are then restored into the controls while
        /// bFormReady is false, so handlers fired by these assignments do not write back. Defaults
        /// are subfolders off, destination off, empty folder, override on, stereo on, compression 0
        /// and format WAV.
        /// </summary>
        private void formMain_Load(object sender, EventArgs e)
        {
            // When unsigned, an exit is requested and the two converter executables are looked for
            // beside the program; if either is missing, the user is offered a validation through
            // the shell before exiting.
            if (!LibCommon.Modules.License.IsSigned(false, "default"))
            {
                Logger.Log.Debug("licenseMgr.main.isSigned(): FALSE");
                System.Windows.Forms.Application.Exit();

                bool toolExist = File.Exists(string.Format("{0}\\{1}", Application.StartupPath, "WAVToWSS.exe")) && File.Exists(string.Format("{0}\\{1}", Application.StartupPath, "WSSDecoder.exe"));

                if (!toolExist)
                {
                    DialogResult choice = MessageBox.Show(string.Format("BrivaVia cannot start because of a missing third party application.{0}Do you want Steam to verify the integrity of Arma 3 Tools?",Environment.NewLine), "Cannot start", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);
                    
                    if(choice == DialogResult.Yes)
                    {
                        Process.Start("steam://validate/<STEAM_APP_ID>");
                    }

                    System.Windows.Forms.Application.Exit();
                }
            }

            optWAV.Checked = true;
            // Both format buttons are hidden, so the format can change only through the saved
            // setting read below.
            optWAV.Visible = optWSS.Visible = false;

            optSubDirs.Checked = Common.StringToBool(param.Get("optSubDirs", Boolean.FalseString));
            optDest.Checked = Common.StringToBool(param.Get("optDest", Boolean.FalseString));
            optDestDir.Text = param.Get("optDestDir", "");
            optOverride.Checked = Common.StringToBool(param.Get("optOverride", Boolean.TrueString));
            optStereo.Checked = Common.StringToBool(param.Get("optStereo", Boolean.TrueString));
            optCompression.SelectedIndex = Common.StringToInt(param.Get("optCompession", "0"));


            
            // 0 selects WAV; any other stored number selects WSS.
            int mode = Common.StringToInt(param.Get("optSourceFormat", "0"));
            if (mode == (int)sourceFormat.WAV)
            {
                optWAV.Checked = true;
                config.toolname = "WAVToWSS.exe";
            }
            else
            {
                optWSS.Checked = true;
                config.toolname = "WSSDecoder.exe";
            }

            updateOptions();
            this.bFormReady = true;
        }

        /// <summary>
        /// With ShowSTDOut false, as the refresh timer passes it, only the icon and status text
        /// change, so the periodic queue messages stay out of the output box and the log.
        /// </summary>
        internal void displayStatus(string text, appState state, Boolean ShowSTDOut = false)
        {
            if (ShowSTDOut)
            {
                Logger.Log.Info(text);
                stdoutBox.AppendText(text + Environment.NewLine);
            }

            icoStatus.Image = getStateImage(state);
            textStatus.Text = text;
        }

        /// <summary>
        /// Enables the first menu item and shows the second and third only when some row has
        /// keyboard focus.
        /// </summary>
        private void fileTableContextMenu_Opening(object sender, CancelEventArgs e)
        {
            Boolean bItemfocus = false;
            for (int i = 0; i < fileTable.Items.Count; i++)
            {
                if (fileTable.Items[i].Focused)
                {
                    fileTableSelectedItem = i;
                    bItemfocus = true;
                    break;
                }
            }
             
            fileTableContextMenu.Items[0].Enabled = fileTableContextMenu.Items[1].Visible = fileTableContextMenu.Items[2].Visible = bItemfocus;
        }

        private void resetList_Click(object sender, EventArgs e)
        {
            fileTable.Items.Clear();
        }

        private void showDetailsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Details details = new Details();
            details.ShowDialog();
        }

        private void fileTable_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case System.Windows.Forms.Keys.Delete:
                    deleteSelected();
                    break;
            }
        }

        /// <summary>
        /// Selection and checking are separate: selected rows are what Delete removes, while
        /// checked rows are what a run processes and what the timer counts.
        /// </summary>
        private void selectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
                item.Selected = true;
        }

        private void invertSelectionToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
                item.Selected = !item.Selected;
        }

        private void checkAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
                item.Checked = true;
        }

        private void uncheckAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
                item.Checked = false;
        }

        /// <summary>
        /// Handles right-clicks only, and only when the click lands inside the focused row, so the
        /// menu is tied to a real row. That row's full path becomes currentSound for the play item.
        /// </summary>
        private void fileTable_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e) {

            if (e.Button != MouseButtons.Right)
            {
                return;
            }

            if (fileTable.FocusedItem == null || !fileTable.FocusedItem.Bounds.Contains(e.Location))
            {
                return;
            }

            int index = fileTable.HitTest(e.X, e.Y).Item.Index;
            if (index >= 0)
            {
                currentSound = fileTable.Items[index].SubItems[2].Text;
                fileTableContextMenu.Items[0].Enabled = true;
                fileTableContextMenu.Items[1].Visible = true;
                fileTableContextMenu.Items[1].TextAlign = ContentAlignment.MiddleCenter;
                fileTableContextMenuSelectedIndex = index;
            }
            else
            {
                fileTableContextMenu.Items[0].Enabled = false;
                fileTableContextMenu.Items[1].Visible = false;
                fileTableContextMenuSelectedIndex = -1;
            }

            fileTableContextMenu.Show(System.Windows.Forms.Cursor.Position);
        }

        /// <summary>
        /// Acts as both start and stop. During a run the click arrives through the DoEvents loop
        /// below and sets ApplicationState to canceled; the loop checks that flag before each row,
        /// so the current tool finishes first.
        /// </summary>
        private void btnValidate_Click(object sender, EventArgs e)
        {

            if (ApplicationState == formMain.appState.working) {
                displayStatus("===========", formMain.appState.failed);
                displayStatus("Cancellation requested", formMain.appState.failed);
                displayStatus("The process will be cancelled after the current file", formMain.appState.failed);
                displayStatus("===========", formMain.appState.failed);
                ApplicationState = appState.canceled;
                btnValidate.Enabled = false;
                return;
            }

            // Example: the button text &Cancel lowercases to &cancel, where cancel is found at
            // index 1, so a click that is not a live stop request is ignored while the button
            // reads Cancel.
            if (btnValidate.Text.ToLower().IndexOf("cancel") > 0) {
                return;
            }

            ApplicationState = formMain.appState.working;
            fileTable.Cursor = System.Windows.Forms.Cursors.No;
            // fileToProcessCount comes from the last refresh tick, so the bar maximum is the
            // number of checked rows at that moment.
            barStatus.Maximum = fileToProcessCount;
            barStatus.Value = 0;
            fileProcessedCount = 0;
            fileErrorCount = 0;
            fileSuccessCount = 0;

            DialogResult choice;
            string message = string.Format(optDest.Checked ?
                "Every processed sound will be placed in to the given destination directory.{0}Do you want to proceed":
                "Every processed Sound will be placed in the same directory as their source.{0}Do you want to proceed"
                ,Environment.NewLine);

            // No is the default button, so pressing Enter cancels the run.
            choice = MessageBox.Show(message, "Process the selection files?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);

            if (choice == DialogResult.No) {
                ApplicationState = appState.unchanged;
                enableUI();
                return;
            }

            // The destination is checked only when it is in use; both exits restore the idle
            // state.
            if (!Directory.Exists(optDestDir.Text) && optDest.Checked)
            {
                MessageBox.Show("Cannot process the file list because the destination directory does not exist.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                ApplicationState = appState.unchanged;
                enableUI();
                return;
            }

            disableUI();

            string StartInfoArguments;

            // Template for every per-file process. Output and error are redirected so they can be
            // read asynchronously, and the executable is chosen by the current format:
            // WAVToWSS.exe in WAV mode, WSSDecoder.exe otherwise.
            Process processOrigin = new Process();
            processOrigin.StartInfo.FileName = Path.Combine(Program.WorkDirectory, optWAV.Checked ? "WAVToWSS.exe" :"WSSDecoder.exe");
            processOrigin.StartInfo.WorkingDirectory = Program.WorkDirectory;//Maximum standalone tool simplicity
            processOrigin.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            processOrigin.StartInfo.UseShellExecute = false;
            processOrigin.StartInfo.RedirectStandardOutput = true;
            processOrigin.StartInfo.RedirectStandardError = true;
            processOrigin.StartInfo.CreateNoWindow = true;
            processOrigin.EnableRaisingEvents = true;
            Logger.Log.DebugFormat("{0}", processOrigin.StartInfo.FileName);
            processOrigin.OutputDataReceived += new DataReceivedEventHandler(StdOutHandler);

            // All rows are visited, but only checked rows whose source exists and that are not
            // skipped launch the tool, advance the bar and count as processed.
            for (int i = 0; i < fileTable.Items.Count; i++)
            {
                Logger.Log.Info("----------------------------------");
                Logger.Log.InfoFormat("Exe fileName: {0}", config.toolname);
                Logger.Log.InfoFormat("paramFileName: {0}", fileTable.Items[i].SubItems[0].Text);
                Logger.Log.InfoFormat("paramFilePath: {0}", fileTable.Items[i].SubItems[2].Text);


                if (ApplicationState == formMain.appState.canceled) {
                    displayStatus("User cancel", formMain.appState.failed);
                    break;
                }

                String[] parameter = {
                    fileTable.Items[i].SubItems[0].Text,
                    fileTable.Items[i].SubItems[2].Text
                };

                // A checked row whose source is gone counts as an error and is marked failed
                // without launching anything.
                if (!File.Exists(parameter[1]) && fileTable.Items[i].Checked)
                {
                    fileErrorCount++;
                    displayStatus(string.Format("Fail to process {0} - Missing file", parameter[0]), appState.busy);
                    fileTable.Items[i].SubItems[0].ForeColor = foregroundProceededNOK;
                }

                // Without the override option, a file whose result already exists is skipped.
                bool keepResult = fileTable.Items[i].Checked && !boptOverride && File.Exists(getResultFile(parameter[1]));
                if (keepResult)
                    displayStatus(string.Format("Skip {0} - The result already exists", parameter[0]), appState.busy);

                if (fileTable.Items[i].Checked && File.Exists(parameter[1]) && !keepResult)
                {
                    // Example: WAV mode, compression index 0, stereo on and source C:\snd\a.wav
                    // give -d4 -stereo "C:\snd\a.wav". Index 1 gives -d8, other indices add no
                    // depth flag, and in WSS mode only the quoted path is passed.
                    StartInfoArguments = "";

                    if (optWAV.Checked)
                    {
                        if (optCompression.SelectedIndex == 1)
                        {
                            StartInfoArguments += "-d8 ";
                        }
                        if (optCompression.SelectedIndex == 0)
                        {
                            StartInfoArguments += "-d4 ";
                        }
                        if (optStereo.Checked)
                        {
                            StartInfoArguments += "-stereo ";
                        }
                    }
                    StartInfoArguments += string.Format("\"{0}\"", parameter[1]);

                    Process process = new Process();
                    // This assigns the same ProcessStartInfo object rather than a copy, so each
                    // file's Arguments is written into the shared settings just before Start.
                    process.StartInfo = processOrigin.StartInfo;
                    process.EnableRaisingEvents = true;
                    process.OutputDataReceived += new DataReceivedEventHandler(StdOutHandler);
                    process.ErrorDataReceived += new DataReceivedEventHandler(StdErrHandler);

                    displayStatus(string.Format("Processing {0} ({1})...", fileTable.Items[i].SubItems[0].Text, fileTable.Items[i].SubItems[3].Text), appState.busy);
                    process.StartInfo.Arguments = StartInfoArguments;
                    Logger.Log.DebugFormat("process.StartInfo.Arguments {0}", process.StartInfo.Arguments);
                    
                    // Taken before the tool runs. For a missing file this call returns a fixed
                    // default time instead of throwing, so a newly written result compares as
                    // different.
                    DateTime previousResult = File.GetLastWriteTimeUtc(getResultFile(parameter[1]));
                    bool started = false;
                    try {                        
                        // Asynchronous reading can begin only after Start; the handlers then
                        // receive lines on background threads.
                        started = process.Start();
                        process.BeginOutputReadLine();
                        process.BeginErrorReadLine();
                    } catch (Exception ex)
                    {
                        // On a start failure the error is logged and the UI re-enabled. started
                        // stays false, so the wait is skipped and the row is judged by the result
                        // file alone.
                        Logger.Log.FatalFormat("{0}: {1}", process.StartInfo.FileName, ex.Message);
                        enableUI();
                    }
                    // Busy-waits while pumping the message queue, which keeps the window
                    // responsive and lets the Cancel click run during the conversion.
                    while (started && !process.HasExited)
                    {
                        System.Windows.Forms.Application.DoEvents();
                    }

                    // The tool writes beside the source, so when a destination folder is set the
                    // output is moved there before success is judged.
                    if (hasBeenConverted(parameter[1]) && optDest.Checked)
                    {
                        if (!moveConvertedFile(parameter[1]))
                        {
                            // A failed move is reported here; the row is then judged by whether
                            // the result path holds a fresh file.
                            displayStatus(string.Format("Failled to move: {0}", parameter[1]), appState.failed);
                        }                       
                    }

                    // Success is judged by a file at the result path whose write time differs from
                    // the one seen before this run, not by the tool's exit code.
                    if (hasBeenSucceeded(parameter[1]) && File.GetLastWriteTimeUtc(getResultFile(parameter[1])) != previousResult)
                    {
                        fileTable.Items[i].SubItems[0].ForeColor = foregroundProceededOK;
                        // Unchecking a finished row drops it from the queue count and keeps a
                        // later run from converting it again.
                        fileTable.Items[i].Checked = false;
                        displayStatus(string.Format("{0} processed in {1}", fileTable.Items[i].SubItems[0].Text, process.ExitTime - process.StartTime), appState.busy);
                        fileSuccessCount++;

                    }
                    else
                    {
                        fileTable.Items[i].SubItems[0].ForeColor = foregroundProceededNOK;
                        displayStatus(string.Format("Fail to process {0}", fileTable.Items[i].SubItems[0].Text), appState.busy);
                        fileErrorCount++;
                    }

                    process.Close();
                    barStatus.PerformStep();
                    fileProcessedCount++;
                }
            }

            if (fileSuccessCount > 0)
            {
                displayStatus(string.Format("{0} file(s) converted successfully", fileSuccessCount), appState.succeeded); 
            }

            if (fileErrorCount > 0)
            {
                displayStatus(string.Format("Failed to convert {0} file(s)", fileErrorCount), appState.failed); 
            }

            // Starts the pause in refreshUI_Tick so the summary lines stay in the status bar
            // instead of being replaced by the queue message on the next tick.
            bSkipRefreshUI = true;
            // A maximum and value of 1 show a full bar whatever number of files ran.
            barStatus.Maximum = 1;
            barStatus.Value = 1;
            btnValidate.Enabled = true;
            fileTable.Cursor = System.Windows.Forms.Cursors.Default;

            ApplicationState = appState.unchanged;
            enableUI();
        }

        /// <summary>
        /// Output path: the destination folder when it is in use, otherwise the source folder, with
        /// the extension opposite to the mode. Example: C:\snd\a.wav in WAV mode gives
        /// C:\snd\a.wss, or D:\out\a.wss with destination D:\out.
        /// </summary>
        public string getResultFile(string source)
        {
            string fileName = Path.GetFileNameWithoutExtension(source);
            string destPath = optDest.Checked ? optDestDir.Text : Path.GetDirectoryName(source);

            return string.Format("{0}\\{1}.{2}", destPath, fileName, optWSS.Checked ? "wav" : "wss");
        }

        /// <summary>
        /// True when the tool's output exists next to the source, before any move.
        /// </summary>
        private Boolean hasBeenConverted(string source)
        {
            return File.Exists(getConvertedFile(source));
        }

        /// <summary>
        /// Tests only for presence at the result path; btnValidate_Click also compares write times
        /// to tell a fresh result from an old one.
        /// </summary>
        private Boolean hasBeenSucceeded(string source)
        {
            return File.Exists(getResultFile(source));
        }

        /// <summary>
        /// File.Move on .NET Framework throws if the target exists, so an existing result is
        /// deleted first; a file is converted only with optOverride set or without a result yet.
        /// The method returns true only if the result file exists afterwards.
        /// </summary>
        public Boolean moveConvertedFile(string source)
        {
            if (string.Equals(Path.GetFullPath(getConvertedFile(source)), Path.GetFullPath(getResultFile(source)), StringComparison.OrdinalIgnoreCase))
            {
                // The destination is the source folder, so the converted file is already in place
                return true;
            }
            if (File.Exists(getResultFile(source)))
            {
                File.Delete(getResultFile(source));
            }
            try
            {
                File.Move(getConvertedFile(source), getResultFile(source));
            }
            catch (Exception e)
            {
                SetText(e.Message);
                return false;
            }

            return File.Exists(getResultFile(source));
        }

        /// <summary>
        /// Where the tool writes: always the source folder, with the name from
        /// getConvertedFileName. Without a destination folder this is the same path as
        /// getResultFile.
        /// </summary>
        public string getConvertedFile(string source)
        {
            return string.Format("{0}\\{1}", Path.GetDirectoryName(source), getConvertedFileName(source));
        }

        /// <summary>
        /// Example: C:\snd\a.wav in WAV mode gives a.wss; in WSS mode the extension becomes wav.
        /// </summary>
        public string getConvertedFileName(string source)
        {
            return string.Format("{0}.{1}", Path.GetFileNameWithoutExtension(source), optWSS.Checked ? "wav" : "wss");
        }

        /// <summary>
        /// Shows each non-empty error line from a tool in its own message box.
        /// </summary>
        private void StdErrHandler(object sendingProcess, DataReceivedEventArgs outLine)
        {
            if (!String.IsNullOrEmpty(outLine.Data))
            {
                 System.Windows.Forms.MessageBox.Show(outLine.Data);
            }
        }


        /// <summary>
        /// Each dropped path is dispatched by its attributes: folders go through ScanFolder,
        /// honouring the subfolder option, and files go through addFile.
        /// </summary>
        private void fileTable_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
           var fileArray = ((System.Array)e.Data.GetData(DataFormats.FileDrop, false));

            foreach(string item in fileArray)
            {
                if(File.GetAttributes(item).HasFlag(System.IO.FileAttributes.Directory))
                {
                    ScanFolder(item);
                }
                else
                {
                    addFile(item);
                }
            }

        }

        /// <summary>
        /// Offers a copy effect only for file drops, which is what lets fileTable_DragDrop receive
        /// them.
        /// </summary>
        private void dragDropInit(object sender, System.Windows.Forms.DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
        }

        /// <summary>
        /// Launches WAVToWSS.exe with -play and the path stored by the last right-click on a row,
        /// without waiting for it; a failure to start is ignored.
        /// </summary>
        private void playSoundToolStripMenuItem_Click(object sender, EventArgs e)
        {

            Process process = new Process();
            process.StartInfo.FileName = Path.Combine(Program.WorkDirectory, "WAVToWSS.exe");
            process.StartInfo.WorkingDirectory = Program.WorkDirectory;//Maximum standalone tool simplicity
            process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            process.StartInfo.UseShellExecute = false;
            process.StartInfo.RedirectStandardOutput = true;
            process.StartInfo.RedirectStandardError = true;
            process.StartInfo.CreateNoWindow = true;
            process.StartInfo.Arguments = string.Format("-play \"{0}\"",currentSound);
            process.EnableRaisingEvents = true;
            try
            {
                process.Start();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Each tick either refreshes the queue display or, while a pause is active or still
        /// counting, counts the pause down. Example: after a run sets bSkipRefreshUI, 500 ticks
        /// pass before SkipRefreshUITicks drops below 1 and refreshing resumes.
        /// </summary>
        private void refreshUI_Tick(object sender, EventArgs e)
        {
            if (!bSkipRefreshUI && SkipRefreshUITicks == SkipRefreshUITicksMax)
            {

                int nbItemChecked = 0;

                for (int i = 0; i < fileTable.Items.Count; i++)
                {
                    if (fileTable.Items[i].Checked == true)
                    { nbItemChecked++; }

                }

                // Zero checked rows disables the start button; one or more enable it, with
                // singular or plural wording.
                switch (nbItemChecked)
                {
                    case 0:
                        displayStatus("Nothing to do", formMain.appState.succeeded, false); 
                        fileCount.Text = "The queue is empty";
                        btnValidate.Enabled = false;
                        break;
                    case 1:
                        fileCount.Text = string.Format("Queue to process: {0} file", 1);
                        displayStatus("Ready to proceed", formMain.appState.ready, false);
                        btnValidate.Enabled = true;
                        break;
                    default:
                        fileCount.Text = string.Format("Queue to process: {0} files", nbItemChecked);
                        displayStatus("Ready to proceed", formMain.appState.ready, false);
                        btnValidate.Enabled = true;
                        break;
                }

                // Large queues slow the timer to limit recounting: above 500 checked rows the
                // interval is 200, above 1000 it is 375, and above 1500 it is 500. Example: 1200
                // rows set 200 then 375, ending at 375. Nothing here resets the interval when the
                // queue shrinks below 500.
                if (nbItemChecked > SkipRefreshUITicksMax)
                {
                    refreshUI.Interval = 200;
                }

                if (nbItemChecked > 1000)
                {
                    refreshUI.Interval = 375;
                }

                if (nbItemChecked > 1500)
                {
                    refreshUI.Interval = SkipRefreshUITicksMax;
                }

                // Read by btnValidate_Click as the progress bar maximum.
                fileToProcessCount = nbItemChecked;

            }
            else
            {
                this.SkipRefreshUITicks--;
                if (SkipRefreshUITicks < 1)
                {
                    this.bSkipRefreshUI = false;
                    this.SkipRefreshUITicks = SkipRefreshUITicksMax;
                }

            }
        }

        /// <summary>
        /// Opens the help page through the shell's default handler.
        /// </summary>
        private void btnHelp_Click(object sender, EventArgs e)
        {
            System.Diagnostics.Process.Start(@"https://wiki.example/WaveToWss");
        }
    }
}
