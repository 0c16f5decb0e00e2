/*
 * View model for a WPF window that collects source and destination paths and packing options,
 * checks them, stores them in application settings, and starts or cancels a Packer with one
 * command. ViewLoaded copies saved settings into the bound properties, and ActionCommandAction
 * copies them back and saves them before starting a pack. Anything written to Console is collected
 * in a StringBuilder and republished as ConsoleOutput. Events from the log4net "user" logger are
 * passed to the dispatcher thread, where they update StatusText and LogMessages. The Packer's
 * start and finish events switch the action button between Pack and Cancel and set IsReady.
 */
using System;
using System.Collections.ObjectModel;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Resources;
using System.Text;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using AddonBuilder.Properties;
using log4net;
using log4net.Appender;
using log4net.Core;
using log4net.Repository.Hierarchy;
using Microsoft.Win32;
using SharedResources;
using SharedResources.Mvvm;
using Steam;
using Utils;
using Settings = AddonBuilder.Properties.Settings;
using static SharedResources.N;

namespace AddonBuilder
{
    public class MainViewModel : ValidableViewModel
    {
        #region Properties

        private static readonly ILog Logger = LoggerUtils.CreateForCurrentClass();

        /// <summary>
        /// Log events from this logger reach the UI through the appender added in the constructor.
        /// </summary>
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        readonly Packer _packer;

        /// <summary>
        /// Each backing field is registered with the name of the public property that reads and
        /// writes it through GetValue and SetValue.
        /// </summary>
        readonly NotifyingProperty<string> ActionButtonLabelProperty = Create(nameof(ActionButtonLabel), default(string));

        readonly NotifyingProperty<bool> BinarizeProperty = Create(nameof(Binarize), false);

        readonly NotifyingProperty<bool> BinarizeAllTexturesProperty = Create(nameof(BinarizeAllTextures), false);

        readonly NotifyingProperty<bool> CanSignOutputFileProperty = Create(nameof(CanSignOutputFile), false);

        readonly NotifyingProperty<bool> ClearTemporaryDirectoryProperty = Create(nameof(ClearTemporaryDirectory), false);

        readonly NotifyingProperty<string> ConsoleOutputProperty = Create(nameof(ConsoleOutput), default(string));

        readonly NotifyingProperty<string> DestinationDirectoryPathProperty = Create(nameof(DestinationDirectoryPath), default(string));

        readonly NotifyingProperty<bool> SignOutputFileProperty = Create(nameof(SignOutputFile), false);

        readonly NotifyingProperty<string> SourceDirectoryPathProperty = Create(nameof(SourceDirectoryPath), default(string));

        /// <summary>
        /// Starts as "Ready" and is replaced by the text of each message logged through the user
        /// logger.
        /// </summary>
        readonly NotifyingProperty<string> StatusTextProperty = Create(nameof(StatusText), "Ready");

        readonly NotifyingProperty<bool> IsReadyProperty = Create(nameof(IsReady), true);

        readonly NotifyingProperty<ActionButtonModeEnum> ActionButtonModeProperty =
            Create(nameof(ActionButtonMode), ActionButtonModeEnum.Pack);

        /// <summary>
        /// Collects everything written to Console since construction and is not cleared here, so
        /// ConsoleOutput only grows.
        /// </summary>
        StringBuilder _stringBuilder;

        /// <summary>
        /// Captured in the constructor so that log events raised on other threads can be sent back
        /// to the thread that created this view model.
        /// </summary>
        Dispatcher _dispatcher;

        public ActionButtonModeEnum ActionButtonMode
        {
            get => GetValue(ActionButtonModeProperty);
            set => SetValue(ActionButtonModeProperty, value);
        }

        public bool IsReady
        {
            get => GetValue(IsReadyProperty);
            set => SetValue(IsReadyProperty, value);
        }

        public string ConsoleOutput
        {
            get => GetValue(ConsoleOutputProperty);
            set => SetValue(ConsoleOutputProperty, value);
        }

        public bool CanSignOutputFile
        {
            get => GetValue(CanSignOutputFileProperty);
            set => SetValue(CanSignOutputFileProperty, value);
        }

        public bool Binarize
        {
            get => GetValue(BinarizeProperty);
            set => SetValue(BinarizeProperty, value);
        }

        public bool BinarizeAllTextures
        {
            get => GetValue(BinarizeAllTexturesProperty);
            set => SetValue(BinarizeAllTexturesProperty, value);
        }

        public bool SignOutputFile
        {
            get => GetValue(SignOutputFileProperty);
            set => SetValue(SignOutputFileProperty, value);
        }

        public bool ClearTemporaryDirectory
        {
            get => GetValue(ClearTemporaryDirectoryProperty);
            set => SetValue(ClearTemporaryDirectoryProperty, value);
        }

        public string ActionButtonLabel
        {
            get => GetValue(ActionButtonLabelProperty);
            set => SetValue(ActionButtonLabelProperty, value);
        }

        public string SourceDirectoryPath
        {
            get => GetValue(SourceDirectoryPathProperty);
            set => SetValue(SourceDirectoryPathProperty, value);
        }

        public string DestinationDirectoryPath
        {
            get => GetValue(DestinationDirectoryPathProperty);
            set => SetValue(DestinationDirectoryPathProperty, value);
        }

        public string StatusText
        {
            get => GetValue(StatusTextProperty);
            set => SetValue(StatusTextProperty, value);
        }

        /// <summary>
        /// Stored in a plain field instead of a NotifyingProperty, and saved to settings as NoLogs.
        /// </summary>
        bool _disableLogs;
        public bool DisableLogs
        {
            get => _disableLogs;
            set => SetValue(ref _disableLogs, value);
        }

        #endregion Properties

        #region Collections

        /// <summary>
        /// Cleared when each pack starts and filled on the dispatcher thread, so it shows only the
        /// messages from the current run.
        /// </summary>
        public ObservableCollection<LoggingEvent> LogMessages { get; private set; }

        #endregion Collections

        #region Commands

        public ICommand ActionCommand { get; private set; }
        public ICommand ShowOptionsCommand { get; private set; }
        public ICommand ShowAboutCommand { get; private set; }
        public ICommand ChangeSourceDirectoryPathCommand { get; private set; }
        public ICommand ChangeDestinationDirectoryPathCommand { get; private set; }
        public ICommand ShowLogsCommand { get; private set; }

        #endregion Commands

        #region Constructors

        public MainViewModel()
        {
            // Dispatcher.CurrentDispatcher belongs to the calling thread, so the constructor must
            // run on the UI thread for the Packer and _dispatcher to target it.
            _packer = new Packer(Dispatcher.CurrentDispatcher);
            _packer.PackerStarted += PackerOnPackerStarted;
            _packer.PackerFinished += PackerOnPackerFinished;

            _stringBuilder = new StringBuilder();

            // Console.SetOut is process-wide, so Console output from any code is captured here.
            Console.SetOut(new StringBuilderWriter(_stringBuilder, this));

            var delegateAppender = new DelegateAppender();
            delegateAppender.EventLogged += AppOnEventLogged;

            // The cast to the hierarchy Logger is needed to add an appender at runtime, which
            // hooks only the "user" logger and not the class logger above.
            var userLogger = (Logger)UserLogger.Logger;
            userLogger.AddAppender(delegateAppender);

            // CanSignOutputFile keeps its initial false value until some setting changes.
            Settings.Default.SettingChanging += DefaultOnSettingChanging;
            
            // Set explicitly even though the property's default is already Pack.
            ActionButtonMode = ActionButtonModeEnum.Pack;
            
            // Each prefix labels its message in the error list that ActionCommandAction shows.
            SourceDirectoryPathProperty.ValidationFunction = s =>
                ValidationFunctions.ValidateAbsoluteDirectory(s, false, "Source directory: ");
            // The drive check runs only when the path check returns an empty or whitespace result,
            // so at most one destination error is reported.
            DestinationDirectoryPathProperty.ValidationFunction = s =>
            {
                var validationResult =
                    ValidationFunctions.ValidateAbsolutePath(s, "Destination path: ");
                if (string.IsNullOrWhiteSpace(validationResult))
                {
                    validationResult = ValidationFunctions.ValidateDrive(s, "Destination path: ");
                }

                return validationResult;
            };
            LogMessages = new ObservableCollection<LoggingEvent>();
            _dispatcher = Dispatcher.CurrentDispatcher;
            InitializeCommands();
        }

        private void InitializeCommands()
        {
            ActionCommand = new RelayCommand(ActionCommandAction);

            ShowLogsCommand = new RelayCommand(() =>
            {
                try
                {
                    // The relative path is resolved against the current working directory, and any
                    // failure to start explorer is ignored.
                    Process.Start("explorer.exe", "..\\Logs");
                }
                catch (Exception)
                {
                    //ignore
                }
            });

            ChangeSourceDirectoryPathCommand = new RelayCommand(() =>
            {
                string path;
                if (SelectFolderDialog.Show(out path, SourceDirectoryPath) == System.Windows.Forms.DialogResult.OK)
                {
                    SourceDirectoryPath = path;
                    // Choosing a new folder resets the DependencyValue setting to empty.
                    // Cancelling the dialog leaves both the path and that setting unchanged.
                    Settings.Default.DependencyValue = "";
                }
            });
            ChangeDestinationDirectoryPathCommand = new RelayCommand(() =>
            {
                string path;
                if (SelectFolderDialog.Show(out path, DestinationDirectoryPath) == System.Windows.Forms.DialogResult.OK)
                {
                    DestinationDirectoryPath = path;
                    Settings.Default.DependencyValue = "";
                }
            });
            ShowOptionsCommand = new RelayCommand(() =>
            {
                var dialog = new OptionsWindow();
                if (dialog.ShowDialog() == true)
                {
                    // Settings are written to disk only when the options dialog returns true.
                    Settings.Default.Save();
                }
            });
            ShowAboutCommand = new RelayCommand(() =>
            {
                Window dialog = new AboutWindow();
                // Setting the owner ties the modal About dialog to the main window.
                dialog.Owner = Application.Current.MainWindow;
                dialog.ShowDialog();
            });
        }

        /// <summary>
        /// Fills only settings that are empty, so values the user has already chosen are kept. Each
        /// tool path is a plain string join of the tools path and a name from the configuration
        /// section, so the configured name must carry any separator it needs, for example
        /// "C:\Tools" + "\Binarize.exe".
        /// </summary>
        public void UpdateSettingsWithDefaults()
        {
            var settings = Settings.Default;
            var configSectionSettings = (AddonBuilderConfigurationSection)ConfigurationManager.GetSection("addonBuilderSettings");

            //pbo settings
            var toolsPath = SteamHelper.Instance().Arma3ToolsPath;

            if (string.IsNullOrEmpty(settings.TempDir))
            {
                settings.TempDir = Path.Combine(
                    Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                    "Temp");
            }
            if (string.IsNullOrEmpty(settings.BinarizeExePath))
            {
                settings.BinarizeExePath = toolsPath + configSectionSettings.DefaultBinarizeExe;
            }

            if (string.IsNullOrEmpty(settings.CfgConvertExePath))
            {
                settings.CfgConvertExePath = toolsPath + configSectionSettings.DefaultCfgConvertExe;
            }

            if (string.IsNullOrEmpty(settings.FilebankExePath))
            {
                settings.FilebankExePath = toolsPath + configSectionSettings.DefaultFileBankExe;
            }

            if (string.IsNullOrEmpty(settings.DssignfileExePath))
            {
                settings.DssignfileExePath = toolsPath + configSectionSettings.DefaultDssignFileExe;
            }

            // The Steam nickname is used only when AuthorDefault is on and no author has been set.
            if (settings.AuthorDefault && string.IsNullOrEmpty(settings.Author))
            {
                settings.Author = SteamHelper.Instance().UserNick;
            }
        }

        #endregion Constructors

        #region Event Listeners

        private void DefaultOnSettingChanging(object sender, SettingChangingEventArgs e)
        {
            // SettingChanging fires before the new value is stored, so when SignatureFile itself
            // is changing, its new value is read from the event args. For any other setting the
            // stored value is used. A non-string new value becomes null, and File.Exists(null)
            // returns false.
            var signatureFile = e.SettingName == nameof(Settings.Default.SignatureFile)
                ? e.NewValue as string
                : Settings.Default.SignatureFile;
            CanSignOutputFile = File.Exists(signatureFile);
        }

        #endregion Event Listeners

        #region Event Handlers

        void AppOnEventLogged(object sender, DelegateAppenderEventArgs e)
        {
            // Invoke is synchronous, so the thread that logged waits until the status text and
            // list are updated on the UI thread.
            _dispatcher.Invoke(() =>
            {
                StatusText = e.LoggingEvent.RenderedMessage;
                LogMessages.Add(e.LoggingEvent);
            });
        }

        /// <summary>
        /// Sets the button back to Pack and re-enables the inputs when a run ends.
        /// </summary>
        private void PackerOnPackerFinished(object sender, EventArgs eventArgs)
        {
            ActionButtonMode = ActionButtonModeEnum.Pack;
            IsReady = true;
        }

        /// <summary>
        /// While a run is active, the same button acts as Cancel.
        /// </summary>
        private void PackerOnPackerStarted(object sender, EventArgs eventArgs)
        {
            ActionButtonMode = ActionButtonModeEnum.Cancel;
            IsReady = false;
        }

        #endregion Event Handlers

        #region Event Invokers

        private void ActionCommandAction()
        {
            // One command both starts and cancels, depending on whether the Packer is busy.
            if (_packer.IsBusy)
            {
                _packer.Cancel();
            }
            else
            {
                // Every property's validation message is collected, and an empty or whitespace
                // message counts as valid. If both paths fail, the message box lists two lines,
                // each starting with "- ".
                var validationResults = NotifyingProperties.Select(t => t.Validate()).Where(s => !string.IsNullOrWhiteSpace(s)).ToList();
                if (validationResults.Any())
                {
                    ModernMessageBox.Show(
                        $"You can't pack addon, there are some errors in settings:{Environment.NewLine}{string.Join(Environment.NewLine, validationResults.Select(t=>"- "+t))}",
                        "Error");
                }
                else
                {
                    // The current UI values are copied into settings and saved before Execute is
                    // called, so the saved settings match the run being started.
                    Settings.Default.SourceDir = SourceDirectoryPath;
                    Settings.Default.DestDir = DestinationDirectoryPath;
                    Settings.Default.NoLogs = DisableLogs;
                    Settings.Default.Binarize = Binarize;
                    Settings.Default.BinarizeAllTextures = BinarizeAllTextures;
                    Settings.Default.ClearTemp = ClearTemporaryDirectory;
                    Settings.Default.CreateSignature = SignOutputFile;
                    Settings.Default.Save();
                    // Cleared before Execute, so the list shows only this run's log messages.
                    LogMessages.Clear();
                    _packer.Execute();
                }
            }
        }
        #endregion Event Invokers


        /// <summary>
        /// The reverse of the copy in ActionCommandAction: it loads the last saved values into the
        /// bound properties.
        /// </summary>
        internal void ViewLoaded()
        {
            SourceDirectoryPath = Settings.Default.SourceDir;
            DestinationDirectoryPath = Settings.Default.DestDir;
            Binarize = Settings.Default.Binarize;
            BinarizeAllTextures = Settings.Default.BinarizeAllTextures;
            ClearTemporaryDirectory = Settings.Default.ClearTemp;
            SignOutputFile = Settings.Default.CreateSignature;
            DisableLogs = Settings.Default.NoLogs;
        }

        /// <summary>
        /// Upgrade copies the user settings saved by an earlier version. Clearing the flag and
        /// saving makes this happen only while IsUpgradeNeeded is set.
        /// </summary>
        public void UpgradeSettingsFromPreviousVersion()
        {
            if (Settings.Default.IsUpgradeNeeded)
            {
                Settings.Default.Upgrade();
                Settings.Default.IsUpgradeNeeded = false;
                Settings.Default.Save();
            }
        }

        /// <summary>
        /// Turns each log4net event into a .NET event so the view model can handle it without
        /// depending on log4net's appender pipeline.
        /// </summary>
        private class DelegateAppender : AppenderSkeleton
        {
            protected override void Append(LoggingEvent loggingEvent)
            {
                EventLogged.Raise(this, new DelegateAppenderEventArgs(loggingEvent));
            }

            public event EventHandler<DelegateAppenderEventArgs> EventLogged;
        }

        private class DelegateAppenderEventArgs : EventArgs
        {
            public LoggingEvent LoggingEvent { get; set; }

            public DelegateAppenderEventArgs(LoggingEvent loggingEvent)
            {
                LoggingEvent = loggingEvent;
            }
        }

        /// <summary>
        /// Only Write(char) is overridden, so TextWriter's other Write overloads end up here one
        /// character at a time.
        /// </summary>
        public class StringBuilderWriter : TextWriter
        {
            private readonly MainViewModel _mainViewModel;
            private readonly StringBuilder _stringBuilder;

            public override Encoding Encoding => Encoding.UTF8;

            public StringBuilderWriter(StringBuilder stringBuilder, MainViewModel mainViewModel)
            {
                _stringBuilder = stringBuilder;
                _mainViewModel = mainViewModel;
            }

            public override void Write(char value)
            {
                base.Write(value);
                _stringBuilder.Append(value);
                // The whole buffer is republished after every character. Writing "abc" sets
                // ConsoleOutput three times, to "a", "ab" and "abc". This runs on whatever thread
                // wrote to Console.
                _mainViewModel.ConsoleOutput = _stringBuilder.ToString();
            }
        }
    }
}
