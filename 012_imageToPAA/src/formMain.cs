/*
 * Main window of a batch image converter that queues .tga, .jpg and .png files in a list view and
 * hands each checked one to an external command-line tool. Files enter the queue by drag and drop
 * or a folder scan, and the extension and naming filters then check or uncheck rows. Option check
 * boxes are saved through param once bFormReady is set by the Load handler. A timer recounts the
 * checked rows to update the queue label and the Process button. Processing runs one tool process
 * per row while pumping UI messages, which lets a second click on the same button set
 * ApplicationState to canceled and stop the loop after the current file.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;

using imageToPAA.Properties;
using imageToPAA.Targa;
using imageToPAA.Utils;

using LibCommon;
using LibCommon.Extension_methods;
using LibCommon.Forms;
using LibCommon.Helpers;

namespace imageToPAA
{
    /// <summary>
    /// Attach all the triggers
    /// </summary>
    internal partial class formMain : Form
    {
        /// <summary>
        /// States drive both the status icon chosen by getStateImage and the processing loop:
        /// working marks a run in progress, canceled is set from the button during a run, and
        /// unchanged is restored when a run ends.
        /// </summary>
        public enum appState { unchanged, ready, canceled, succeeded, failed, busy, working }

        /// <summary>
        /// Color inside the listView box
        /// </summary>
        public static Color foregroundOK = Color.Black;

        /// <summary>
        /// Colour pairs for the destination-directory box and for row text after a dimension check:
        /// OK for a usable value, NOK for an invalid one.
        /// </summary>
        public static Color backgroundOK = Color.White;
        /// <summary>
        /// Orange marks a row whose image was read but whose dimensions did not pass the validity
        /// check.
        /// </summary>
        public static Color foregroundUNK = Color.Orange;
        public static Color backgroundUNK = Color.White;
        public static Color foregroundNOK = Color.Red;
        public static Color backgroundNOK = Color.White;
        /// <summary>
        /// Gray and black show whether the extension and naming filters left a row unchecked or
        /// checked.
        /// </summary>
        public static Color foregroundExcluded = Color.Gray;
        public static Color foregroundIncluded = Color.Black;
        /// <summary>
        /// Dark green and dark red mark rows after a processing run, for a converted file or a
        /// failed one.
        /// </summary>
        public static Color foregroundProceededOK = Color.DarkGreen;
        public static Color foregroundProceededNOK = Color.DarkRed;

        /// <summary>
        /// Number of timer ticks the queue refresh is held back after a run, so the final success
        /// and failure messages stay on screen instead of being overwritten by "Ready to proceed".
        /// </summary>
        private const int SkipRefreshUITicksMax = 500;

        /// <summary>
        /// Static so it survives the re-entrant btnValidate_Click call that Application.DoEvents
        /// allows while a conversion is running.
        /// </summary>
        private static appState ApplicationState = appState.unchanged;

        private formInfo dialogInfo;

        /// <summary>
        /// Index of the row that had focus when the context menu opened, or -1 for none.
        /// openInTexViewToolStripMenuItem_Click reads it.
        /// </summary>
        private int fileTableSelectedItem = -1;
        /// <summary>
        /// Row under the cursor at the last right-click, or -1 when the hit test found no row.
        /// </summary>
        private int fileTableContextMenuSelectedIndex = -1;
        /// <summary>
        /// Number of checked rows found on the last timer refresh. It becomes the progress bar
        /// maximum when a run starts.
        /// </summary>
        private int fileToProcessCount = 0;
        private int fileProcessedCount = 0;
        /// <summary>
        /// Countdown used by refreshUI_Tick. It equals SkipRefreshUITicksMax whenever refreshing is
        /// allowed, and counts down only while bSkipRefreshUI holds the refresh back.
        /// </summary>
        private int SkipRefreshUITicks = SkipRefreshUITicksMax;

        /// <summary>
        /// Passed to the folder scan. optSubDirs switches it between the top folder only and every
        /// subfolder.
        /// </summary>
        public SearchOption optSearchOption = SearchOption.TopDirectoryOnly;
        /// <summary>
        /// Mirrors optOverride. When false, a row whose .paa result already exists is skipped
        /// instead of being converted again.
        /// </summary>
        public bool boptOverride = false;
        private int fileErrorCount = 0;
        private int fileSuccessCount = 0;
        /// <summary>
        /// Stays false until formMain_Load has restored every option, so the CheckedChanged
        /// handlers fired by that restore do not write values back to param.
        /// </summary>
        private bool bFormReady = false;

        /// <summary>
        /// Last image loaded by the check, right-click or open actions. Each of those actions
        /// replaces it.
        /// </summary>
        internal static Texture CurrentImage;
        internal static TargaImage CurrentTGA;

        /// <summary>
        /// Set at the end of a run so that refreshUI_Tick counts down SkipRefreshUITicks before it
        /// refreshes the queue status again.
        /// </summary>
        private bool bSkipRefreshUI = false;
        private delegate void SetTextCallback(string text);

        public formMain()
        {
            InitializeComponent();
            // The value set here is overwritten by the saved value in formMain_Load. It is not
            // written to param because bFormReady is still false.
            optOverride.Checked = true;
            // Marks the designer's BackgroundWorker as cancellable. The conversion loop itself
            // runs on the UI thread in btnValidate_Click.
            processImage.WorkerSupportsCancellation = true;
        }

        /// <summary>
        /// Console proxy used to read the standard output (stdout) of the image convertor.
        /// </summary>
        internal void StdOutHandler(Object sendingProcess, DataReceivedEventArgs outLine)
        {
            // Fired once per line the converter writes. Empty lines and the null that marks the
            // end of the stream are dropped.
            if (!String.IsNullOrEmpty(outLine.Data))
            {
                SetText(outLine.Data);
            }
        }

        private void SetText(string text)
        {
            // AppendStatus adds no line break, so one is added here to keep each tool output line
            // separate in the log box.
            AppendStatus(text + Environment.NewLine);
        }

        /// <summary>
        /// Handle every extra files
        /// </summary>
        internal void AddFile(string item)
        {
            // The four cells fill the list view columns in order: name without extension,
            // extension, full path and formatted size. Later code reads SubItems[1], [2] and [3]
            // by these positions.
            string[] arr = new string[4];
            bool keep_this_file = false, file_exists = false;

            arr[0] = Path.GetFileNameWithoutExtension(item); // Display name
            arr[1] = Path.GetExtension(item); // Display type
            arr[2] = Path.GetFullPath(item); // Full file path
            arr[3] = Common.getFormattedFileSize(item); // Human readable file size

            // Keep only the extensions that are not excluded
            switch (Path.GetExtension(item))
            {
                // Each option check box excludes its extension when checked. The switch compares
                // exact strings, so ".TGA" or any other extension leaves keep_this_file false and
                // the file is not added.
                case ".tga":
                    keep_this_file = !optTGA.Checked;
                    break;

                case ".jpg":
                    keep_this_file = !optJPG.Checked;
                    break;

                case ".png":
                    keep_this_file = !optPNG.Checked;
                    break;
            }

            // Skip when the file is already in the queue
            for (int i = 0; i < fileTable.Items.Count; i++)
            {
                // Duplicates are found by comparing the full path with column 2 of every queued
                // row. For example, dropping "a\b.png" twice adds only the first copy.
                if (Path.GetFullPath(item) == fileTable.Items[i].SubItems[2].Text) // Check if the file path is already in the queue
                {
                    file_exists = true;
                }
            }

            // A row is added already checked, which makes it part of the next processing run.
            if (keep_this_file && !file_exists)
            {
                ListViewItem itm = new ListViewItem(arr);
                fileTable.Items.Add(itm);
                itm.Checked = true;

                displayStatus(string.Format("Added: {0}", arr[0]), appState.ready);
            }
            else
            {
                // The same message covers both an excluded extension and a file that is already
                // queued.
                displayStatus(string.Format("File not added: {0}", arr[0]), appState.ready);
            }
        }

        /// <summary>
        /// Process every matching files and folders in a folder
        /// </summary>
        internal void ScanFolder(string pPath)
        {
            // The array is reused for every file found. A new ListViewItem is built from it after
            // all four cells are filled.
            int items_added = 0, duplicates = 0;
            string[] arr = new string[4];

            // Start searching for file
            displayStatus("Searching for files to add...", appState.busy);

            // Check every directory
            string[] foundFiles = FileSystem.GetFiles(pPath, "*.*", optSearchOption);

            // Each file goes through the same extension filter and duplicate check as AddFile, but
            // only a total is reported at the end, not a message per file.
            foreach (string currentFile in foundFiles)
            {
                // Display name
                arr[0] = Path.GetFileNameWithoutExtension(currentFile);
                // Display type
                arr[1] = Path.GetExtension(currentFile);
                // Full file path
                arr[2] = Path.GetFullPath(currentFile);
                // Human readable file size
                arr[3] = Common.getFormattedFileSize(currentFile);

                bool keep_this_file = false,
                     file_exists = false;

                // Keep the file only when its extension is not excluded
                switch (Path.GetExtension(currentFile))
                {
                    case ".tga":
                        keep_this_file = !optTGA.Checked;
                        break;

                    case ".jpg":
                        keep_this_file = !optJPG.Checked;
                        break;

                    case ".png":
                        keep_this_file = !optPNG.Checked;
                        break;
                }

                // Skip when the file is already in the queue
                for (int i = 0; i < fileTable.Items.Count; i++)
                {
                    // The count goes up once for each queued row with the same full path.
                    if (Path.GetFullPath(currentFile) == fileTable.Items[i].SubItems[2].Text) // Check if the file path is already in the queue
                    {
                        duplicates++;
                        file_exists = true;
                    }
                }

                if (keep_this_file && !file_exists)
                {
                    ListViewItem itm = new ListViewItem(arr);
                    fileTable.Items.Add(itm);
                    itm.Checked = true;

                    // Increase items added counter
                    items_added++;
                }
            }
            // The warning box appears only when the scan added nothing and found no duplicates.
            // For example, a folder holding only .bmp files ends here, while a folder already
            // fully queued reports "Added: 0 (n duplicate(s))".
            if (items_added == 0 && duplicates == 0)
            {
                MessageBox.Show("No valid file was found", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification);
            }
            else if (duplicates > 0)
            {
                displayStatus(string.Format("Added: {0} ({1} duplicate(s))", items_added, duplicates), appState.ready);
            }
            else
            {
                displayStatus(string.Format("Added: {0}", items_added), appState.ready);
            }
        }

        /// <summary>
        /// Return the image used in the main screen
        /// </summary>
        internal Bitmap getStateImage(appState state)
        {
            // Maps a state to a status icon. busy uses the same image as canceled, and every state
            // without its own case (unchanged, failed, working) gets the failed image.
            switch (state)
            {
                case appState.ready:
                    return Resources.taskAssigned_ca;

                case appState.canceled:
                    return Resources.taskCanceled_ca;

                case appState.busy:
                    return Resources.taskCanceled_ca;

                case appState.succeeded:
                    return Resources.taskSucceeded_ca;

                default:
                    return Resources.taskFailed_ca;
            }
        }

        /// <summary>
        /// Get the destination file
        /// </summary>
        public string getResultFile(string source)
        {
            // The result keeps the source name with a .paa extension. It is placed in optDestDir
            // when optDest is checked, and next to the source otherwise. For example,
            // "C:\tex\wall.tga" gives "C:\tex\wall.paa", or "D:\out\wall.paa" with destination
            // "D:\out".
            string file = Path.GetFileNameWithoutExtension(source);
            string dir;

            if (optDest.Checked)
            {
                dir = optDestDir.Text;
            }
            else
            {
                dir = Path.GetDirectoryName(source);
            }

            // The path is built by joining strings with a backslash, so the directory text is used
            // exactly as the user typed it.
            return String.Format("{0}\\{1}.paa", dir, file);
        }

        /// <summary>
        /// Get the converted file's name
        /// </summary>
        public string getConvertedFileName(string source)
        {
            // Only the file name is returned. getConvertedFile adds the source folder, where the
            // tool writes its output.
            string file = Path.GetFileNameWithoutExtension(source);

            return string.Format("{0}.paa", file);
        }

        /// <summary>
        /// Move the converted file to its destination
        /// </summary>
        public bool moveConvertedFile(string source)
        {
            // The comparison uses full paths and ignores case, so a destination equal to the
            // source folder counts as already in place and nothing is deleted or moved.
            if (string.Equals(Path.GetFullPath(getConvertedFile(source)), Path.GetFullPath(getResultFile(source)), StringComparison.OrdinalIgnoreCase))
            {
                // The destination is the source folder, so the converted file is already in place
                return true;
            }
            // An earlier result at the destination is removed first, because File.Move will not
            // overwrite an existing file.
            if (File.Exists(getResultFile(source)))
            {
                // The old file needs to be deleted for the process to continue
                File.Delete(getResultFile(source));
            }
            // A failure while moving is written to the log box, and the caller reports the move as
            // failed.
            try
            {
                // Move the file
                File.Move(getConvertedFile(source), getResultFile(source));
            }
            catch (Exception e)
            {
                SetText(e.Message);
                return false;
            }

            // The result path is checked again after the move, and success is reported only if the
            // file is now there.
            if (!File.Exists(getResultFile(source)))
            {
                // The file has been converted but not moved properly
                return false;
            }

            // The file has been converted and moved with success
            return true;
        }

        /// <summary>
        /// Get the converted file name + path
        /// </summary>
        public string getConvertedFile(string source)
        {
            // Always in the source folder, whatever the destination option says.
            string dir = Path.GetDirectoryName(source);

            return String.Format("{0}\\{1}", dir, getConvertedFileName(source));
        }

        /// <summary>
        /// Check if the file has been converted
        /// </summary>
        private bool hasBeenConverted(string source)
        {
            // Only checks that a .paa exists next to the source. It does not show that this run
            // wrote it.
            if (!File.Exists(getConvertedFile(source)))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Check if the file has been moved to the destination folder
        /// </summary>
        private bool hasBeenSucceeded(string source)
        {
            // Checks for a file at the final result path. btnValidate_Click also compares write
            // times, so an older file left over from an earlier run does not count as a success.
            if (!File.Exists(getResultFile(source)))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Skip files depending of current options
        /// </summary>
        private void cleanList_Click(object sender, EventArgs e)
        {
            // Re-applies the extension filters to every row. Rows with an allowed extension are
            // checked again even if the user had unchecked them, and rows with an excluded one are
            // unchecked and greyed.
            for (int i = 0; i < fileTable.Items.Count; ++i)
            {
                // An extension not listed in the switch counts as valid and the row stays
                // included.
                bool isValidItem = true;
                switch (fileTable.Items[i].SubItems[1].Text)
                {
                    case ".png":
                        if (optPNG.Checked)
                        {
                            isValidItem = false;
                        }
                        break;

                    case ".tga":
                        if (optTGA.Checked)
                        {
                            isValidItem = false;
                        }
                        break;

                    case ".jpg":
                        if (optJPG.Checked)
                        {
                            isValidItem = false;
                        }
                        break;

                    default:
                        break;
                }
                if (!isValidItem)
                {
                    fileTable.Items[i].Checked = false;
                    fileTable.Items[i].SubItems[0].ForeColor = foregroundExcluded;
                }
                else
                {
                    fileTable.Items[i].Checked = true;
                    fileTable.Items[i].SubItems[0].ForeColor = foregroundIncluded;
                }
                // The naming check runs after the extension filter and can only uncheck rows
                // further. It never re-checks a row.
                if (optCheckName.Checked)
                {
                    checkForNamingConv(fileTable.Items[i]);
                }
            }
        }

        /// <summary>
        /// Filter out item in the list?
        /// </summary>
        internal void checkForNamingConv(ListViewItem item)
        {
            // A row passes when its display name ends with any suffix in
            // config.NamingConvSuffixes, compared in lower case. Rows that pass keep their checked
            // state, and the others are unchecked and greyed.
            bool allowed = false;
            for (int i = 0; i < fileTable.Items.Count; ++i)
            {
                // The loop stops at the first matching suffix, so the order of the suffixes does
                // not change the result.
                foreach (string end in config.NamingConvSuffixes)
                {
                    if (item.SubItems[0].Text.ToLower().EndsWith(string.Format(end, item.SubItems[1]).ToLower()))
                    {
                        allowed = true;
                        break;
                    }
                }
                if (!allowed)
                {
                    item.Checked = false;
                    item.SubItems[0].ForeColor = foregroundExcluded;
                }
            }
        }

        /// <summary>
        /// (Formerly) known as the load profile & on load functions
        /// Used to execute code when the form is ready
        /// </summary>
        internal void formMain_Load(object sender, EventArgs e)
        {
            // Looks for the converter executable in the application folder. If it is missing, the
            // user is offered a repair through the configured tool id and the application exits.
            bool notInstalled = !(string.Format(@"{0}\{1}", Application.StartupPath, "ImageToPAA.exe")).IsFile();
            if (notInstalled)
            {
                DialogResult dialogResult = MessageBox.Show(string.Format("{1} cannot start because of a missing third party application.{0}" +
                    "Do you want Steam to verify the integrity of {2}?", Environment.NewLine, Application.ProductName, "DayZ Tools"), @"Cannot start", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);
                if (dialogResult == DialogResult.Yes)
                {
                    Process.Start(string.Format("steam://validate/{0}", config.ToolsAppId));
                }
                Application.Exit();
            }

            // Restores each option from param, falling back to the given default strings. Each
            // assignment fires the control's CheckedChanged or TextChanged handler while
            // bFormReady is still false, so nothing is written back.
            optSubDirs.Checked = Common.StringToBool(param.Get("optSubDirs", "False"));
            optDest.Checked = Common.StringToBool(param.Get("optDest", "False"));
            optDestDir.Text = param.Get("optDestDir", "");
            optOverride.Checked = Common.StringToBool(param.Get("optOverride", "True"));
            optCheckName.Checked = Common.StringToBool(param.Get("optCheckName", "False"));
            optJPG.Checked = Common.StringToBool(param.Get("optJPG", "False"));
            optPNG.Checked = Common.StringToBool(param.Get("optPNG", "False"));
            optTGA.Checked = Common.StringToBool(param.Get("optTGA", "False"));

            // Provide an instance of the IComparer interface to the ListView sorter
            fileTable.ListViewItemSorter = new ListViewColumnSorter();
            // Set last so that only changes the user makes from now on are saved.
            bFormReady = true;
        }

        /// <summary>
        /// This overload writes to the log only when ShowSTDOut is true. refreshUI_Tick passes
        /// false so the repeating "Ready to proceed" text changes only the status bar, not the log.
        /// Calls with two arguments use the other overload.
        /// </summary>
        internal void displayStatus(string text, appState state, bool ShowSTDOut = false)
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
        /// Update the param file and update the file list
        /// </summary>
        private void option_CheckedChanged(object sender, EventArgs e)
        {
            // Re-filters the list first, then saves the filter options. updateOptions does nothing
            // during formMain_Load.
            cleanList_Click(new object(), EventArgs.Empty);
            updateOptions();
        }

        private void updateOptions()
        {
            // Stop if the form is not ready yet
            if (!bFormReady)
            {
                return;
            }
            // Only the filter options are saved here. The override, destination and subfolder
            // options are saved by their own handlers.
            CheckBox[] options = { optCheckName, optJPG, optPNG, optTGA };

            foreach (CheckBox item in options)
            {
                param.Set(item.Name, item.Checked.ToString());
            }
        }

        private void optOverride_CheckedChanged(object sender, EventArgs e)
        {
            // The field is always updated, even before the form is ready, because the processing
            // loop reads it. Saving to param waits for bFormReady.
            boptOverride = optOverride.Checked;
            if (bFormReady)
            {
                param.Set(optOverride.Name, optOverride.Checked.ToString());
            }
        }

        private void optDestDir_TextChanged(object sender, EventArgs e)
        {
            // The box turns red while the text is not an existing directory. Only a valid
            // directory is saved, so param keeps the last good value.
            if (optDestDir.Text.IsDirectory())
            {
                optDestDir.ForeColor = foregroundOK;
                optDestDir.BackColor = backgroundOK;
                if (bFormReady)
                {
                    param.Set(optDestDir.Name, optDestDir.Text);
                }
            }
            else
            {
                optDestDir.ForeColor = foregroundNOK;
                optDestDir.BackColor = backgroundNOK;
            }
        }

        private void optDest_CheckedChanged(object sender, EventArgs e)
        {
            if (bFormReady)
            {
                param.Set(optDest.Name, optDest.Checked.ToString());
            }
            // The path box can be edited only while the destination option is on.
            optDestDir.Enabled = optDest.Checked;
        }

        private void optSubDirs_CheckedChanged(object sender, EventArgs e)
        {
            if (bFormReady)
            {
                param.Set(optSubDirs.Name, optSubDirs.Checked.ToString());
            }
            // Takes effect on the next folder scan. Rows already in the queue are not rescanned.
            optSearchOption = (optSubDirs.Checked == true) ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly;
        }

        internal void displayStatus(string text, appState state)
        {
            icoStatus.Image = getStateImage(state);
            textStatus.Text = text;
            // Each status line goes to the status bar, to the console when one is attached, to the
            // log box and to Logger, and the log box is then scrolled to the newest text.
            if (config.AttachedConsole)
            {
                System.Console.WriteLine(text);
            }
            stdoutBox.AppendText(text + Environment.NewLine);
            Logger.Log.Info(text);
            textBoxScrollToEnd(stdoutBox);
        }

        /// <summary>
        /// Writes raw text without a line break, so a check result such as " - Appears to be
        /// valid." continues the "Checking '…'" line written just before it.
        /// </summary>
        internal void AppendStatus(string text)
        {
            if (config.AttachedConsole)
            {
                System.Console.Write(text);
            }
            Logger.Log.Info(text);
            stdoutBox.AppendText(text);
        }

        /// <summary>
        /// Moves the caret to the end of the text and scrolls it into view, keeping the newest log
        /// line visible.
        /// </summary>
        private void textBoxScrollToEnd(RichTextBox _textBox)
        {
            _textBox.SelectionStart = _textBox.Text.Length;
            _textBox.ScrollToCaret();
        }

        private void refreshUI_Tick(object sender, EventArgs e)
        {
            // The queue is recounted only when no hold is active and the countdown is full.
            // Otherwise the else branch runs the countdown.
            if (!bSkipRefreshUI && SkipRefreshUITicks == SkipRefreshUITicksMax)
            {
                int cnt = 0;
                for (int i = 0; i < fileTable.Items.Count; i++)
                {
                    if (fileTable.Items[i].Checked)
                    {
                        cnt++;
                    }
                }

                // The count of checked rows sets the queue label and decides whether the Process
                // button is enabled. Zero disables it.
                switch (cnt)
                {
                    case 0:
                        displayStatus("Nothing to do", appState.succeeded, false);
                        fileCount.Text = @"The queue is empty";
                        btnValidate.Enabled = false;
                        break;

                    case 1:
                        fileCount.Text = string.Format("Queue to process: {0} file", 1);
                        displayStatus("Ready to proceed", appState.ready, false);
                        btnValidate.Enabled = true;
                        break;

                    default:
                        fileCount.Text = string.Format("Queue to process: {0} files", cnt);
                        displayStatus("Ready to proceed", appState.ready, false);
                        btnValidate.Enabled = true;
                        break;
                }

                // Slow down the UI refresh
                if (cnt > SkipRefreshUITicksMax) { refreshUI.Interval = 200; }
                // The thresholds run in order, so the last one that matches wins. For example,
                // 1200 checked rows set 200 and then 375. Larger queues refresh less often, since
                // each tick walks the whole list.
                if (cnt > 1000) { refreshUI.Interval = 375; }
                if (cnt > 1500) { refreshUI.Interval = 500; }

                // Saved for the next run, where it becomes the progress bar maximum.
                fileToProcessCount = cnt;
            }
            else
            {
                // Counts down SkipRefreshUITicksMax ticks after a run. At zero the hold is lifted
                // and the countdown is refilled, so the next tick refreshes again.
                SkipRefreshUITicks--;
                if (SkipRefreshUITicks < 1)
                {
                    bSkipRefreshUI = false;
                    SkipRefreshUITicks = SkipRefreshUITicksMax;
                }
            }
        }

        /// <summary>
        /// Drag & Drop new files & folders into the task queue
        /// </summary>
        private void fileTable_DragDrop(object sender, DragEventArgs e)
        {
            // A drop can mix files and folders. Folders are scanned with the current subfolder
            // option, and files go through AddFile one by one.
            string[] files = (string[])e.Data.GetData(DataFormats.FileDrop, false);

            foreach (string pPath in files)
            {
                if ((File.GetAttributes(pPath)).HasFlag(FileAttributes.Directory))
                {
                    ScanFolder(pPath);
                }
                else
                {
                    AddFile(pPath);
                }
            }
        }

        /// <summary>
        /// Accepts only file drops and shows the copy cursor. Without this, the DragDrop handler
        /// would not be called.
        /// </summary>
        private void dragDropInit(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
        }

        private void fileTable_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Delete:
                    deleteSelected();
                    break;
            }
        }

        /// <summary>
        /// Remove the selected entries from the list
        /// </summary>
        private void deleteSelected()
        {
            // Removes every selected row from the queue. The Delete key calls this through
            // fileTable_KeyDown.
            foreach (ListViewItem item in fileTable.SelectedItems)
            {
                fileTable.Items.Remove(item);
            }
        }

        /// <summary>
        /// Checks the image dimensions of every checked row without converting anything, and
        /// colours the row black, orange or red according to the result.
        /// </summary>
        private void CheckImageList_Click(object sender, EventArgs e)
        {
            barStatus.Value = 0;
            barStatus.Maximum = fileTable.Items.Count;

            if (fileTable.Items.Count < 1)
            {
                displayStatus("There is nothing to check.", appState.ready);
                return;
            }

            displayStatus("Checking file list...", appState.busy);
            // disableUI hides the options while the check runs. enableUI at the end restores them.
            disableUI();

            for (int i = 0; i < fileTable.Items.Count; i++)
            {
                // only validate the checked entry
                if (fileTable.Items[i].Checked)
                {
                    AppendStatus(string.Format(@"Checking '{0}'", fileTable.Items[i].SubItems[0].Text));

                    // File cannot be loaded
                    if (!File.Exists(fileTable.Items[i].SubItems[2].Text))
                    {
                        fileTable.Items[i].ForeColor = foregroundNOK;
                    }
                    else
                    {
                        // Targa files are read through their header with TargaImage. Every other
                        // extension is loaded through Texture. Both results are stored in the
                        // static fields shared with the context menu.
                        if (fileTable.Items[i].SubItems[1].Text.ToLower() == ".tga")
                        {
                            CurrentTGA = new TargaImage(fileTable.Items[i].SubItems[2].Text);

                            if (CurrentTGA.Header.HasValidDimensions())
                            {
                                fileTable.Items[i].ForeColor = foregroundOK;
                                AppendStatus(" - Appears to be valid.");
                            }
                            else
                            {
                                fileTable.Items[i].ForeColor = foregroundUNK;
                                AppendStatus(" - has an incorrect file size");
                            }
                        }
                        else
                        {
                            CurrentImage = new Texture(fileTable.Items[i].SubItems[2].Text);

                            if (CurrentImage.HasValidDimensions())
                            {
                                fileTable.Items[i].ForeColor = foregroundOK;
                                AppendStatus(" - Appears to be valid.");
                            }
                            else
                            {
                                fileTable.Items[i].ForeColor = foregroundUNK;
                                AppendStatus(" - has an incorrect file size");
                            }
                        }
                    }
                    AppendStatus(Environment.NewLine);
                }
            }
            enableUI();
            displayStatus("File list checked.", appState.ready);
        }

        /// <summary>
        /// Opens the converter's help page with the system's default handler.
        /// </summary>
        private void btnHelp_Click(object sender, EventArgs e)
        {
            Process.Start("https://community.bistudio.com/wiki/ImageToPAA");
        }

        /// <summary>
        /// Handles both starting a run and cancelling one. While a run is going,
        /// Application.DoEvents in the wait loop below lets a second click reach this method with
        /// ApplicationState set to working.
        /// </summary>
        private void btnValidate_Click(object sender, EventArgs e)
        {
            // Ask user for cancel the magic
            if (ApplicationState == appState.working)
            {
                // The cancel only sets a flag. The conversion already in progress finishes, and
                // the loop checks the flag before starting the next row.
                displayStatus("===========", appState.failed);
                displayStatus("Cancellation requested", appState.failed);
                displayStatus("The process will be cancelled after the current file", appState.failed);
                displayStatus("===========", appState.failed);

                // The button is disabled so that a further click cannot start a new run while the
                // current one is ending.
                ApplicationState = appState.canceled;
                btnValidate.Enabled = false;
                return;
            }

            // Skip when the user want to quit
            if (btnValidate.Text.ToLower().IndexOf("cancel") > 0)
            {
                return;
            }

            // Set before the confirmation box. Every early return below puts it back to unchanged.
            ApplicationState = appState.working;
            fileTable.Cursor = Cursors.No;

            // Reset counters
            #region Reset counters
            barStatus.Maximum = fileToProcessCount;
            // All counters start again from zero. The progress bar maximum is the checked-row
            // count from the last timer tick, and PerformStep moves the bar once for each file
            // actually sent to the tool.
            barStatus.Value = 0;
            fileProcessedCount = 0;
            fileErrorCount = 0;
            fileSuccessCount = 0;
            #endregion

            #region Ask user for validation
            // The question depends on the destination option, telling the user whether results go
            // next to the sources or into the chosen directory.
            string question = string.Format((optDest.Checked) ? "Every processed textures will be placed in to the given destination directory.{0}Do you want to proceed" : "Textures will be placed in the same directory as their source.{0}Do you want to proceed", Environment.NewLine);

            DialogResult answer = MessageBox.Show(question, @"Process the selection files?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);
            if (answer == DialogResult.No)
            {
                ApplicationState = appState.unchanged;
                fileTable.Cursor = Cursors.Default;
                enableUI();
                return;
            }
            #endregion

            // Check the destination directory (if user-defined)
            if (!Directory.Exists(optDestDir.Text) && optDest.Checked)
            {
                // Stops before any conversion when a destination is required but the directory
                // does not exist.
                MessageBox.Show("Cannot process the file list because the destination directory does not exist.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                ApplicationState = appState.unchanged;
                fileTable.Cursor = Cursors.Default;
                enableUI();
                return;
            }

            // Disable the UI
            disableUI();
            // Template for the converter process: a hidden window with stdout and stderr
            // redirected so their lines can be read. UseShellExecute must be false for the
            // redirection to work.
            Process tool_process = new Process
            {
                StartInfo =
                    {
                        FileName = config.Toolname,
                        WorkingDirectory = System.Windows.Forms.Application.StartupPath,
                        WindowStyle = ProcessWindowStyle.Hidden,
                        UseShellExecute = false,
                        RedirectStandardOutput = true,
                        RedirectStandardError = true,
                        CreateNoWindow = true
                    },
                EnableRaisingEvents = true
            };

            tool_process.OutputDataReceived += new DataReceivedEventHandler(StdOutHandler);
            // Restarted for each file, so the time in each "processed in" message covers that file
            // alone.
            Stopwatch sw = new Stopwatch();

            // Process the file list
            for (int i = 0; i < fileTable.Items.Count; i++)
            {
                // Skip the loop if the user canceled the process
                if (ApplicationState == appState.canceled)
                {
                    // The only cancellation point is the top of each iteration, after the previous
                    // file is fully handled.
                    displayStatus(@"User cancel", appState.failed);
                    break;
                }

                string fName = fileTable.Items[i].SubItems[0].Text;
                string aFile = fileTable.Items[i].SubItems[2].Text;
                // Index 1 holds the full path, which every path helper below receives.
                string[] source = { fName, aFile };

                // Skip the loop if the source gone missing
                if (!File.Exists(aFile) && fileTable.Items[i].Checked)
                {
                    // A checked row whose source file is gone counts as an error and turns dark
                    // red. The conversion step below then skips it because File.Exists is false.
                    fileErrorCount++;
                    displayStatus(string.Format("Fail to process {0} - Missing file", fName), appState.busy);
                    fileTable.Items[i].SubItems[0].ForeColor = foregroundProceededNOK;
                }

                // Without the override option, a file whose result already exists is skipped
                bool keepResult = fileTable.Items[i].Checked && !boptOverride && File.Exists(getResultFile(aFile));
                // With override off, a checked row whose result already exists is announced as
                // skipped, and it is neither converted nor counted.
                if (keepResult)
                    displayStatus(string.Format("Skip {0} - The result already exists", fName), appState.busy);

                // Parse the target when the entry is checked
                if (fileTable.Items[i].Checked && File.Exists(aFile) && !keepResult)
                {
                    // A row is converted only when it is checked, its source exists and it is not
                    // being kept.
                    sw.Restart();
                    // Each file gets a new Process that shares the template's StartInfo object, so
                    // setting Arguments just below replaces the argument list used for every later
                    // file.
                    Process process = new Process { StartInfo = tool_process.StartInfo };
                    process.OutputDataReceived += new DataReceivedEventHandler(StdOutHandler);
                    process.ErrorDataReceived += new DataReceivedEventHandler(StdErrHandler);

                    // Start converting
                    displayStatus(string.Format("Processing {0} ({1})...", fileTable.Items[i].SubItems[0].Text, fileTable.Items[i].SubItems[3].Text), appState.busy);
                    // The tool receives only the quoted source path. For example,
                    // "C:\tex\wall.tga" is passed with the quotes, so spaces in the path stay one
                    // argument.
                    process.StartInfo.Arguments = string.Format("\"{0}\"", aFile);
                    Logger.Log.DebugFormat("{0}", aFile);
                    // The result's write time is saved before the tool runs. If no result exists
                    // yet, the call returns a fixed value instead of throwing, so any newly
                    // written file will differ from it.
                    DateTime previousResult = File.GetLastWriteTimeUtc(getResultFile(source[1]));
                    try
                    {
                        // Asynchronous reading starts right after Start, so StdOutHandler and
                        // StdErrHandler receive the output line by line while the tool runs.
                        process.Start();
                        process.BeginOutputReadLine();
                        process.BeginErrorReadLine();
                    }
                    catch (Exception ex)
                    {
                        // A failed start is logged and the run ends; the state and UI are
                        // restored after the loop.
                        Logger.Log.FatalFormat("{0}: {1}", process.StartInfo.FileName, ex.Message);
                        fileErrorCount++;
                        displayStatus(string.Format("Fail to process {0}", fName), appState.failed);
                        process.Dispose();
                        break;
                    }
                    // Waits for the tool while pumping window messages, which keeps the form
                    // responsive and lets the Cancel click run.
                    while (!process.HasExited)
                    {
                        Application.DoEvents();
                    }
                    // The tool writes next to the source. A move is needed only when a separate
                    // destination is in use, and a failed move is reported here, so the success
                    // check below fails too.
                    if (hasBeenConverted(source[1]) && optDest.Checked)
                    {
                        if (!moveConvertedFile(source[1]))
                        {
                            displayStatus(string.Format(@"Failled to move: {0}", source[1]), appState.failed);
                        }
                    }
                    // Success means a file exists at the result path and its write time differs
                    // from the one seen before this run.
                    if (hasBeenSucceeded(source[1]) && File.GetLastWriteTimeUtc(getResultFile(source[1])) != previousResult)
                    {
                        // A converted row turns dark green and is unchecked, so running the queue
                        // again skips it.
                        fileTable.Items[i].SubItems[0].ForeColor = foregroundProceededOK;
                        fileTable.Items[i].Checked = false;
                        displayStatus(string.Format("{0} processed in {1}", fileTable.Items[i].SubItems[0].Text, sw.Elapsed), appState.busy);
                        fileSuccessCount++;
                    }
                    else
                    {
                        // Reached when no result exists or its write time did not change, which
                        // means the tool produced nothing new.
                        fileTable.Items[i].SubItems[0].ForeColor = foregroundProceededNOK;
                        displayStatus(string.Format("Fail to process {0}", fileTable.Items[i].SubItems[0].Text), appState.busy);
                        fileErrorCount++;
                    }
                    // Close releases the process resources, and Dispose then frees the component.
                    process.Close();
                    process.Dispose();
                    // The bar and the processed count advance only for rows that reached the tool.
                    // Missing, skipped and unchecked rows do not move them.
                    barStatus.PerformStep();
                    fileProcessedCount++;
                }
            }
            sw.Stop();// Pause the stopwatch

            // Successes and failures are reported on separate lines, and a run with neither prints
            // no summary.
            if (fileSuccessCount > 0)
            {
                displayStatus(string.Format("{0} file(s) converted successfully", fileSuccessCount), appState.succeeded);
            }

            if (fileErrorCount > 0)
            {
                displayStatus(string.Format("Failed to convert {0} file(s)", fileErrorCount), appState.failed);
            }

            // Holds the timer refresh back for SkipRefreshUITicksMax ticks so these summary lines
            // stay visible.
            bSkipRefreshUI = true;
            barStatus.Maximum = 1;
            barStatus.Value = 1;
            btnValidate.Enabled = true;
            fileTable.Cursor = Cursors.Default;
            // Puts the state back so that the next click on the button starts a new run.
            ApplicationState = appState.unchanged;
            enableUI();
        }

        /// <summary>
        /// Each non-empty line the converter writes to stderr is shown in its own message box.
        /// </summary>
        private void StdErrHandler(Object sendingProcess, DataReceivedEventArgs e)
        {
            if (!string.IsNullOrEmpty(e.Data))
            {
                MessageBox.Show(e.Data);
            }
        }

        /// <summary>
        /// Restores the idle layout: the button is labelled Process again, the options are shown,
        /// and the list narrows to make room for them.
        /// </summary>
        private void enableUI()
        {
            btnValidate.Text = @"&Process files";
            btnValidate.Enabled = true;
            groupOptions.Visible = true;
            browseSource.Visible = true;
            optSubDirs.Visible = true;
            fileTable.Width = 597;
        }

        /// <summary>
        /// With the default argument the button stays enabled and is labelled Cancel, which lets
        /// btnValidate_Click cancel the run. The list widens into the space left by the hidden
        /// options.
        /// </summary>
        private void disableUI(bool CancelButton = true)
        {
            if (CancelButton)
            {
                btnValidate.Text = @"&Cancel";
            }
            btnValidate.Enabled = CancelButton;
            groupOptions.Visible = false;
            browseSource.Visible = false;
            optSubDirs.Visible = false;
            fileTable.Width = 796;
        }

        /// <summary>
        /// The dialog opens at the current destination when that is an existing directory.
        /// </summary>
        private void browse_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog browseDestination = new FolderBrowserDialog();
            if (optDestDir.Text.IsDirectory())
            {
                browseDestination.SelectedPath = optDestDir.Text;
            }
            if (browseDestination.ShowDialog() == DialogResult.OK)
            {
                optDestDir.Text = browseDestination.SelectedPath;
                // Choosing a folder turns the destination option on, and optDestDir_TextChanged
                // saves the new path.
                optDest.Checked = true;
            }
        }

        /// <summary>
        /// The dialog starts at the last folder saved under "srcDir". A chosen folder is scanned
        /// and then re-filtered when any filter option is on.
        /// </summary>
        private void browseSource_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog browseSource = new FolderBrowserDialog();
            browseSource.SelectedPath = param.Get("srcDir", "");
            if (browseSource.ShowDialog() == DialogResult.OK)
            {
                if (browseSource.SelectedPath.IsDirectory())
                {
                    param.Set(this.optDestDir.Name, this.optDestDir.Text);
                    this.ScanFolder(browseSource.SelectedPath);
                    if (optJPG.Checked || optPNG.Checked || optTGA.Checked || optCheckName.Checked)
                    {
                        cleanList_Click(new object(), EventArgs.Empty);
                    }
                }
                // The folder chosen in the dialog is saved for next time.
                param.Set("srcDir", browseSource.SelectedPath);
            }
        }

        /// <summary>
        /// Shows the info dialog as a modal child of this window.
        /// </summary>
        private void btnInfo_Click(object sender, EventArgs e)
        {
            dialogInfo = new formInfo();
            dialogInfo.ShowDialog(this);
        }

        /// <summary>
        /// Clears the whole queue. The next timer tick shows it as empty and disables the Process
        /// button.
        /// </summary>
        private void resetList_Click(object sender, EventArgs e)
        {
            fileTable.Items.Clear();
        }

        /// <summary>
        /// Opens the row stored by fileTableContextMenu_Opening when that index is still inside the
        /// list.
        /// </summary>
        private void openInTexViewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (fileTableSelectedItem >= 0 && fileTableSelectedItem < fileTable.Items.Count)
            {
                CurrentImage = new Texture(fileTable.Items[fileTableSelectedItem].SubItems[2].Text);
            }
            CurrentImage.OpenInTexView();
        }

        /// <summary>
        /// Clears the "Conversion may not work!" tooltip set by fileTable_MouseClick so it does not
        /// show up for the next row.
        /// </summary>
        private void fileTableContextMenu_Closed(object sender, ToolStripDropDownClosedEventArgs e)
        {
            // A little hide & seak trick to avoid showing old stuff
            fileTableContextMenu.Items[1].ToolTipText = string.Empty;
        }

        /// <summary>
        /// Opens the Details dialog as a modal window.
        /// </summary>
        private void showDetailsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Details frm = new Details();
            frm.ShowDialog();
        }

        /// <summary>
        /// Finds the focused row and stores its index for the open action. With no focused row, the
        /// open entry is disabled and the dimension and third entries are hidden.
        /// </summary>
        private void fileTableContextMenu_Opening(object sender, CancelEventArgs e)
        {
            bool hasFocusedItem = false;

            for (int i = 0; i < fileTable.Items.Count; i++)
            {
                if (fileTable.Items[i].Focused)
                {
                    fileTableSelectedItem = i;
                    hasFocusedItem = true;
                    break;
                }
            }

            if (!hasFocusedItem)
            {
                fileTableContextMenu.Items[0].Enabled = false;
                fileTableContextMenu.Items[1].Visible = false;
                fileTableContextMenu.Items[2].Visible = false;
                return;
            }
            fileTableContextMenu.Items[0].Enabled = true;
            fileTableContextMenu.Items[1].Visible = true;
            fileTableContextMenu.Items[2].Visible = true;
        }

        /// <summary>
        /// Selects every row. Selection is separate from the check marks that decide processing.
        /// </summary>
        private void selectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
            {
                item.Selected = true;
            }
        }

        /// <summary>
        /// Flips the selection of each row.
        /// </summary>
        private void invertSelectionToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
            {
                item.Selected = !item.Selected;
            }
        }

        /// <summary>
        /// Checks every row, which includes rows that earlier filters excluded.
        /// </summary>
        private void checkAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
            {
                item.Checked = true;
            }
        }

        /// <summary>
        /// Unchecks every row, which empties the processing queue.
        /// </summary>
        private void uncheckAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in fileTable.Items)
            {
                item.Checked = false;
            }
        }

        /// <summary>
        /// Right-click on the focused row loads the image under the cursor and shows its dimensions
        /// in menu entry 1. For checked rows, an icon and colour also tell whether the size is
        /// valid.
        /// </summary>
        private void fileTable_MouseClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                if (fileTable.FocusedItem.Bounds.Contains(e.Location))
                {
                    // The row index comes from a hit test at the click point.
                    int foundID = fileTable.HitTest(e.X, e.Y).Item.Index;

                    if (foundID >= 0)
                    {
                        CurrentImage = new Texture(fileTable.Items[foundID].SubItems[2].Text);
                        fileTableContextMenu.Items[0].Enabled = true;
                        fileTableContextMenu.Items[1].Visible = true;
                        fileTableContextMenu.Items[1].TextAlign = ContentAlignment.MiddleCenter;
                        // Targa files are measured again through their header. Other types use the
                        // width and height read by Texture.
                        if (CurrentImage.GetFileType() == Texture.type.tga)
                        {
                            CurrentTGA = new TargaImage(CurrentImage.filePath);
                            fileTableContextMenu.Items[1].Text = string.Format("x={0}; y={1}", CurrentTGA.Header.Width, CurrentTGA.Header.Height);
                            if (fileTable.Items[foundID].Checked)
                            {
                                // A valid size gets the succeeded icon. A 0x0 size gets the busy
                                // icon in normal text. Any other invalid size gets the failed icon
                                // in red, a warning tooltip, and an orange row.
                                if (CurrentTGA.Header.HasValidDimensions())
                                {
                                    fileTableContextMenu.Items[1].Image = getStateImage(appState.succeeded);
                                    fileTableContextMenu.Items[1].ForeColor = foregroundOK;
                                }
                                else
                                {
                                    if (CurrentTGA.Header.Width == 0 && CurrentTGA.Header.Height == 0)
                                    {
                                        fileTableContextMenu.Items[1].Image = getStateImage(appState.busy);
                                        fileTableContextMenu.Items[1].ForeColor = foregroundOK;
                                    }
                                    else
                                    {
                                        fileTableContextMenu.Items[1].Image = getStateImage(appState.failed);
                                        fileTableContextMenu.Items[1].ForeColor = foregroundNOK;
                                        fileTableContextMenu.Items[1].ToolTipText = "Conversion may not work!";
                                        fileTable.Items[foundID].ForeColor = foregroundUNK;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // The same rules are applied to images that are not Targa files.
                            fileTableContextMenu.Items[1].Text = string.Format("x={0}; y={1}", CurrentImage.Width, CurrentImage.Height);
                            if (fileTable.Items[foundID].Checked)
                            {
                                if (CurrentImage.HasValidDimensions())
                                {
                                    fileTableContextMenu.Items[1].Image = getStateImage(appState.succeeded);
                                    fileTableContextMenu.Items[1].ForeColor = foregroundOK;
                                }
                                else
                                {
                                    if (CurrentImage.Width == 0 && CurrentImage.Height == 0)
                                    {
                                        fileTableContextMenu.Items[1].Image = getStateImage(appState.busy);
                                        fileTableContextMenu.Items[1].ForeColor = foregroundOK;
                                    }
                                    else
                                    {
                                        fileTableContextMenu.Items[1].Image = getStateImage(appState.failed);
                                        fileTableContextMenu.Items[1].ForeColor = foregroundNOK;
                                        fileTableContextMenu.Items[1].ToolTipText = "Conversion may not work!";
                                        fileTable.Items[foundID].ForeColor = foregroundUNK;
                                    }
                                }
                            }
                        }
                        // Remembers the row the menu refers to. The else branch sets it to -1 and
                        // hides the dimension entry.
                        fileTableContextMenuSelectedIndex = foundID;
                    }
                    else
                    {
                        fileTableContextMenu.Items[0].Enabled = false;
                        fileTableContextMenu.Items[1].Visible = false;
                        fileTableContextMenuSelectedIndex = -1;
                    }
                    // The menu opens at the screen position of the mouse pointer.
                    fileTableContextMenu.Show(Cursor.Position);
                }
            }
        }

        private void processImage_DoWork(int fileTableEntryId)
        {
        }

        private void processImage_Result(int fileTableEntryId)
        {
        }

        private void formMain_KeyDown(object sender, KeyEventArgs e)
        {
            Application.ExitThread();
        }

        /// <summary>
        /// Attaches a debug console through Program.AttachDebugConsole.
        /// </summary>
        private void btnCon_Click(object sender, EventArgs e)
        {
            Program.AttachDebugConsole();
        }

        /// <summary>
        /// Sorts the list by the clicked column. Clicking the same column again reverses the order,
        /// and a new column starts in descending order.
        /// </summary>
        private void fileTable_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Retrieve the clicked column index and cast it to a ListView sorter object
            ListView myListView = (ListView)sender;
            // The sorter set in formMain_Load is taken back from the list. If it is missing, the
            // click is ignored.
            ListViewColumnSorter myListViewSorter = myListView.ListViewItemSorter as ListViewColumnSorter;

            // Skip the command if there is no sorter or if the size column was clicked
            if (myListViewSorter == null || e.Column == 3)
                return;

            // Toggle the sorting order
            if (e.Column == myListViewSorter.SortColumn)
            {
                // Clicking the current sort column again reverses the direction without changing
                // the column.
                myListViewSorter.ReverseSortOrder();
            }
            else
            {
                // Column 3 never gets here, because the size text is skipped above. A newly chosen
                // column always starts in descending order.
                myListViewSorter.SortColumn = e.Column;
                myListViewSorter.Order = SortOrder.Descending;
            }

            // Perform the sort
            myListView.Sort();
        }
    }
}
