/*
 * Backs the options dialog: each setting lives in a NotifyingProperty field, and a public property
 * reads and writes it through the base class's GetValue and SetValue. Load copies values from the
 * application settings and the addonBuilderSettings configuration section into these properties,
 * deriving each tool's default path from the Steam helper's tools path. The constructor attaches
 * per-property validators and builds the commands. The save command validates every notifying
 * property and, only when no message comes back, calls Save and raises RequestClose. Load must run
 * first for the tool entries to get their derived default paths.
 */
using Microsoft.Win32;
using SharedResources;
using SharedResources.Mvvm;

using Steam;

using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Input;

using Utils;

using ValidationFunctions = Utils.ValidationFunctions;

namespace AddonBuilder
{
    /// <summary>
    ///     View model for the options dialog.
    /// </summary>
    public class OptionsViewModel : ValidableViewModel, IRequestCloseDialogViewModel
    {
        #region Fields

        /// <summary>
        /// Created without an initial value and given no validation function in the constructor.
        /// </summary>
        private readonly NotifyingProperty<string> AddonPrefixProperty = N.Create<string>(
            nameof(AddonPrefix));

        /// <summary>
        /// Each ValueWithDefaultViewModel pairs a user Value with a DefaultValue and an IsDefault
        /// flag; the wrapper is created once here and Load mutates it in place rather than
        /// replacing it.
        /// </summary>
        private readonly NotifyingProperty<ValueWithDefaultViewModel<string>> AuthorProperty = N.Create(
            nameof(Author),
            new ValueWithDefaultViewModel<string>());

        private readonly NotifyingProperty<ValueWithDefaultViewModel<string>> BinarizeExecutablePathProperty = N.Create(
            nameof(BinarizeExecutablePath),
            new ValueWithDefaultViewModel<string>());

        private readonly NotifyingProperty<ValueWithDefaultViewModel<string>> CgfConfigExecutablePathProperty = N.Create(
            nameof(CgfConfigExecutablePath),
            new ValueWithDefaultViewModel<string>());

        private readonly NotifyingProperty<string> ContentWhiteListProperty = N.Create<string>(
            nameof(ContentWhiteList));

        private readonly NotifyingProperty<ValueWithDefaultViewModel<string>> DsSignExecutablePathProperty = N.Create(
            nameof(DsSignExecutablePath),
            new ValueWithDefaultViewModel<string>());

        private readonly NotifyingProperty<ValueWithDefaultViewModel<string>> FileBankExecutablePathProperty = N.Create(
            nameof(FileBankExecutablePath),
            new ValueWithDefaultViewModel<string>());

        /// <summary>
        /// Starts as an empty string; the absolute-directory validator attached in the constructor
        /// decides whether that passes the save check.
        /// </summary>
        private readonly NotifyingProperty<string> ProjectDirectoryPathProperty = N.Create(
            nameof(ProjectDirectoryPath), "");

        private readonly NotifyingProperty<string> SignatureFilePathProperty = N.Create(
            nameof(SignatureFilePath), "");

        /// <summary>
        /// Starts as the relative value "test", which Load overwrites with the stored TempDir
        /// setting.
        /// </summary>
        private readonly NotifyingProperty<string> TemporaryDirectoryPathProperty = N.Create(
            nameof(TemporaryDirectoryPath), "test");

        /// <summary>
        /// Nullable so that null can stand for no app id; it starts as null until Load assigns the
        /// stored AppId setting.
        /// </summary>
        private readonly NotifyingProperty<ulong?> AppIdProperty = N.Create<ulong?>(nameof(AppIdProperty), null);

        private readonly NotifyingProperty<ValueWithDefaultViewModel<string>> FileBankExcludeFilePathProperty = N.Create(
            nameof(FileBankExcludeFilePath),
            new ValueWithDefaultViewModel<string>());
        #endregion
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="OptionsViewModel" /> class.
        /// </summary>
        public OptionsViewModel()
        {
            // Validators return an error message or null; the save command treats null, empty or
            // whitespace results as valid.
            TemporaryDirectoryPathProperty.ValidationFunction = s => ValidationFunctions.ValidateAbsolutePath(s);
            ProjectDirectoryPathProperty.ValidationFunction = s => ValidationFunctions.ValidateAbsoluteDirectory(s, true);
            SignatureFilePathProperty.ValidationFunction = s => ValidationFunctions.ValidateAbsoluteFile(s, true);
            // Tool paths are checked only when the user has turned off the default; while
            // IsDefault is true the lambda returns null, so a stale or empty custom Value never
            // blocks saving.
            BinarizeExecutablePathProperty.ValidationFunction =
                s => !s.IsDefault ? ValidationFunctions.ValidateAbsoluteFile(s.Value, true) : null;
            FileBankExecutablePathProperty.ValidationFunction =
                s => !s.IsDefault ? ValidationFunctions.ValidateAbsoluteFile(s.Value, true) : null;
            CgfConfigExecutablePathProperty.ValidationFunction =
                s => !s.IsDefault ? ValidationFunctions.ValidateAbsoluteFile(s.Value, true) : null;
            DsSignExecutablePathProperty.ValidationFunction =
                s => !s.IsDefault ? ValidationFunctions.ValidateAbsoluteFile(s.Value, true) : null;
            FileBankExcludeFilePathProperty.ValidationFunction =
                s => !s.IsDefault ? ValidationFunctions.ValidateAbsoluteFile(s.Value, true) : null;

            // Validation runs only here, when the user saves; Save itself checks nothing, so a
            // caller that invokes Save directly skips it.
            SaveOptionsCommand = new RelayCommand(
                () =>
                {
                    // Validate is called on every notifying property the base class exposes, and
                    // ToList makes all validators run before the count is taken.
                    var messages = NotifyingProperties.Select(t => t.Validate()).Where(s => !string.IsNullOrWhiteSpace(s)).ToList();
                    if (messages.Any())
                    {
                        // All messages are shown at once, one per line, and because RequestClose
                        // is not raised on this path the dialog stays open for correction.
                        ModernMessageBox.Show("Some options are not valid:\n\r" + string.Join(Environment.NewLine, messages), "Options are not valid");
                    }
                    else
                    {
                        // Settings are written before RequestClose is raised, so a handler that
                        // closes the dialog already sees the saved values.
                        Save();
                        RequestClose.Raise(this, new RequestCloseDialogEventArgs(true));
                    }
                });

            // Both folder commands open the picker at the current path and change the property
            // only when it returns OK, so cancelling leaves the old value.
            ChangeTemporaryDirectoryPathCommand = new RelayCommand(
                () =>
                {
                    string dir;
                    if (SelectFolderDialog.Show(out dir, this.TemporaryDirectoryPath) == System.Windows.Forms.DialogResult.OK)
                    {
                        this.TemporaryDirectoryPath = dir;
                    }
                });
            ChangeProjectFolderPathCommand = new RelayCommand(
                () =>
                {
                    string dir;
                    if (SelectFolderDialog.Show(out dir, this.ProjectDirectoryPath) == System.Windows.Forms.DialogResult.OK)
                    {
                        this.ProjectDirectoryPath = dir;
                    }
                });
            BrowseForSignatureFileCommand = new RelayCommand(
                () =>
                {
                    // Only the filter is set, so the dialog does not start at the current
                    // SignatureFilePath.
                    var dialog = new OpenFileDialog
                    {
                        Filter = "Selrovel Interactive private key files (*.biprivatekey)|*.biprivatekey"
                    };
                    // ShowDialog returns a nullable bool; comparing with true treats both false
                    // and null as cancellation and keeps the old path.
                    if (dialog.ShowDialog() == true)
                    {
                        this.SignatureFilePath = dialog.FileName;
                    }
                });

            // AppIdOptionVisibility has a private setter and is assigned only here; as a plain
            // auto-property it raises no change notification.
            this.AppIdOptionVisibility = Visibility.Hidden;
        }

        #endregion

        #region Public Events

        /// <inheritdoc />
        public event EventHandler<RequestCloseDialogEventArgs> RequestClose;

        #endregion

        #region Public Properties

        /// <summary>
        /// Each property keeps its value in the matching NotifyingProperty field, so the validator
        /// attached to that field applies to whatever is assigned here.
        /// </summary>
        public string AddonPrefix
        {
            get => GetValue(AddonPrefixProperty);
            set => SetValue(AddonPrefixProperty, value);
        }

        /// <summary>
        /// Bound as a wrapper object; Load changes its Value, IsDefault and DefaultValue inside the
        /// wrapper, and those changes do not go through this setter.
        /// </summary>
        public ValueWithDefaultViewModel<string> Author
        {
            get => GetValue(AuthorProperty);
            set => SetValue(AuthorProperty, value);
        }

        public ValueWithDefaultViewModel<string> BinarizeExecutablePath
        {
            get => GetValue(BinarizeExecutablePathProperty);
            set => SetValue(BinarizeExecutablePathProperty, value);
        }

        public ValueWithDefaultViewModel<string> CgfConfigExecutablePath
        {
            get => GetValue(CgfConfigExecutablePathProperty);
            set => SetValue(CgfConfigExecutablePathProperty, value);
        }

        public string ContentWhiteList
        {
            get => GetValue(ContentWhiteListProperty);
            set => SetValue(ContentWhiteListProperty, value);
        }

        public ValueWithDefaultViewModel<string> DsSignExecutablePath
        {
            get => GetValue(DsSignExecutablePathProperty);
            set => SetValue(DsSignExecutablePathProperty, value);
        }

        public ValueWithDefaultViewModel<string> FileBankExecutablePath
        {
            get => GetValue(FileBankExecutablePathProperty);
            set => SetValue(FileBankExecutablePathProperty, value);
        }

        public ICommand SaveOptionsCommand { get; private set; }

        public ICommand ChangeTemporaryDirectoryPathCommand { get; private set; }
        public ICommand ChangeProjectFolderPathCommand { get; private set; }
        public ICommand BrowseForSignatureFileCommand { get; private set; }

        public Visibility AppIdOptionVisibility { get; private set; }

        public ulong? AppId
        {
            get => GetValue(AppIdProperty);
            set => SetValue(AppIdProperty, value);
        }

        public string TemporaryDirectoryPath
        {
            get => GetValue(TemporaryDirectoryPathProperty);
            set => SetValue(TemporaryDirectoryPathProperty, value);
        }

        public string SignatureFilePath
        {
            get => GetValue(SignatureFilePathProperty);
            set => SetValue(SignatureFilePathProperty, value);
        }

        public string ProjectDirectoryPath
        {
            get => GetValue(ProjectDirectoryPathProperty);
            set => SetValue(ProjectDirectoryPathProperty, value);
        }
        public ValueWithDefaultViewModel<string> FileBankExcludeFilePath
        {
            get => GetValue(FileBankExcludeFilePathProperty);
            set => SetValue(FileBankExcludeFilePathProperty, value);
        }

        #endregion

        #region Public Methods and Operators

        /// <summary>
        /// Loads the options.
        /// </summary>
        public void Load()
        {
            // The section must exist and have this type: the cast yields null for a missing
            // section, and its Default*Exe members are then read with no null check.
            var section = (AddonBuilderConfigurationSection)ConfigurationManager.GetSection("addonBuilderSettings");
            // The Steam helper's tools path is read once and prefixed onto every tool default
            // below.
            var toolsPath = SteamHelper.Instance().Arma3ToolsPath;

            // Fill Author property with...
            Author.IsDefault = Properties.Settings.Default.AuthorDefault;
            Author.Value = Properties.Settings.Default.Author;
            // The default offered for Author is the Steam user's nickname, while the stored Author
            // setting stays in Value.
            Author.DefaultValue = SteamHelper.Instance().UserNick;

            // Fill BinarizeExecutablePath property with...
            BinarizeExecutablePath.IsDefault = Properties.Settings.Default.UseBinarizeDefault;
            BinarizeExecutablePath.Value = Properties.Settings.Default.BinarizeExePath;
            // Defaults are built by plain string concatenation, not Path.Combine, so the separator
            // must come from one side: a tools path "T\" with a section value "bin\tool.exe" gives
            // "T\bin\tool.exe", while "T" would give "Tbin\tool.exe".
            BinarizeExecutablePath.DefaultValue = toolsPath + section.DefaultBinarizeExe;

            // Fill CgfConfigExecutablePath property with...
            CgfConfigExecutablePath.IsDefault = Properties.Settings.Default.UseCfgConvertDefault;
            CgfConfigExecutablePath.Value = Properties.Settings.Default.CfgConvertExePath;
            CgfConfigExecutablePath.DefaultValue = toolsPath + section.DefaultCfgConvertExe;

            // Fill DsSignExecutablePath property with...
            DsSignExecutablePath.IsDefault = Properties.Settings.Default.UseDsSignDefault;
            DsSignExecutablePath.Value = Properties.Settings.Default.DssignfileExePath;
            DsSignExecutablePath.DefaultValue = toolsPath + section.DefaultDssignFileExe;

            // Fill FileBankExecutablePath property with...
            FileBankExecutablePath.IsDefault = Properties.Settings.Default.UseFileBankDefault;
            FileBankExecutablePath.Value = Properties.Settings.Default.FilebankExePath;
            FileBankExecutablePath.DefaultValue = toolsPath + section.DefaultFileBankExe;

            // Fill FileBankExcludeFilePath property with
            FileBankExcludeFilePath.IsDefault = Properties.Settings.Default.UseDefaultExludeFilePath;
            // The exclude list's default sits beside the FileBank executable: for
            // "T\FileBank\FileBank.exe", GetDirectoryName yields "T\FileBank" and the default
            // becomes "T\FileBank\exclude.lst".
            var fileBankFolder = Path.GetDirectoryName(toolsPath + section.DefaultFileBankExe);
            FileBankExcludeFilePath.DefaultValue = fileBankFolder + Path.DirectorySeparatorChar + "exclude.lst";
            // Value is set after DefaultValue here, unlike the other properties.
            FileBankExcludeFilePath.Value = Properties.Settings.Default.ExcludeFilePath;

            // The plain string settings are assigned through the public setters, so each goes
            // through SetValue like a user edit.
            this.AddonPrefix = Properties.Settings.Default.AddonPrefix;

            this.ContentWhiteList = Properties.Settings.Default.WhiteList;

            this.SignatureFilePath = Properties.Settings.Default.SignatureFile;

            this.TemporaryDirectoryPath = Properties.Settings.Default.TempDir;

            this.ProjectDirectoryPath = Properties.Settings.Default.Project;

            this.AppId = Properties.Settings.Default.AppId;
        }

        /// <summary>
        /// Saves the options.
        /// </summary>
        public void Save()
        {
            // Save mirrors Load entry by entry; for each tool it stores both the IsDefault flag
            // and the custom Value, so a custom path kept while the default is in use is still
            // there after the next Load.
            Properties.Settings.Default.AuthorDefault = Author.IsDefault;
            Properties.Settings.Default.Author = Author.Value;


            Properties.Settings.Default.UseBinarizeDefault = BinarizeExecutablePath.IsDefault;
            Properties.Settings.Default.BinarizeExePath = BinarizeExecutablePath.Value;


            Properties.Settings.Default.UseCfgConvertDefault = CgfConfigExecutablePath.IsDefault;
            Properties.Settings.Default.CfgConvertExePath = CgfConfigExecutablePath.Value;

            Properties.Settings.Default.UseDsSignDefault = DsSignExecutablePath.IsDefault;
            Properties.Settings.Default.DssignfileExePath = DsSignExecutablePath.Value;

            Properties.Settings.Default.UseFileBankDefault = FileBankExecutablePath.IsDefault;
            Properties.Settings.Default.FilebankExePath = FileBankExecutablePath.Value;

            Properties.Settings.Default.UseDefaultExludeFilePath = FileBankExcludeFilePath.IsDefault;
            // DefaultValue is never saved; Load rebuilds it from the tools path on each call, so a
            // changed tools location moves the defaults with it.
            Properties.Settings.Default.ExcludeFilePath = FileBankExcludeFilePath.Value;

            Properties.Settings.Default.AddonPrefix = AddonPrefix;

            Properties.Settings.Default.WhiteList = ContentWhiteList;

            Properties.Settings.Default.SignatureFile = SignatureFilePath;

            Properties.Settings.Default.TempDir = TemporaryDirectoryPath;

            Properties.Settings.Default.Project = ProjectDirectoryPath;

            // Values go only into Settings.Default in memory; this method does not call
            // Settings.Default.Save().
            Properties.Settings.Default.AppId = AppId;
        }

        #endregion
    }
}
