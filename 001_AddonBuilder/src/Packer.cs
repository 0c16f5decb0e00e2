using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Threading;

using AddonBuilder.Properties;
using AddonBuilder.Tasks;

using log4net;

using SharedResources;

using Steam;

using Utils;

namespace AddonBuilder
{
    /// <summary>
    /// Runs one build at a time: it checks settings, asks about overwrites and conflicts on the UI
    /// thread, then runs Builder on a background task.
    /// </summary>
    public class Packer
    {
        #region Static Fields

        private static readonly ILog Logger = LoggerUtils.CreateForCurrentClass();
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        #endregion

        #region Fields

        private readonly Dispatcher _dispatcher;

        private Builder _builder;

        #endregion

        #region Constructors and Destructors

        public Packer(Dispatcher dispatcher)
        {
            this._dispatcher = dispatcher;
        }

        #endregion

        #region Public Events

        public event EventHandler<PackerFinishedEventArgs> PackerFinished;

        public event EventHandler PackerStarted;

        #endregion

        #region Public Properties

        /// <summary>
        /// Cleared on every exit path (cancel, finish, failure) so Execute can be called again.
        /// </summary>
        public bool IsBusy { get; private set; }

        #endregion

        #region Methods
        
        /// Marks packing as not busy and raises the cancelled event
        protected void CancelInternal()
        {
            this.IsBusy = false;

            this.PackerFinished.Raise(this, PackerFinishedEventArgs.CreateCancelled());
        }
        #endregion

        #region Public Methods and Operators

        public void Execute()
        {
            // Guards against a second build; checked before any state changes.
            if (this.IsBusy)
            {
                throw new InvalidOperationException("Packing is already packing.");
            }
            if (String.IsNullOrWhiteSpace(Settings.Default.SourceDir))
            {
                throw new InvalidOperationException(String.Format("Source Dir value of settings is has not valid value (value: {0})", Settings.Default.SourceDir));
            }
            if (String.IsNullOrWhiteSpace(Settings.Default.DestDir))
            {
                throw new InvalidOperationException(String.Format("Destination Dir value of settings is has not valid value (value: {0})", Settings.Default.DestDir));
            }

            this.IsBusy = true;
            // Captured before the task starts; Execute must be called on the UI thread so the
            // continuation can show message boxes and raise events there.
            var uiThreadScheduler = TaskScheduler.FromCurrentSynchronizationContext();

            try
            {
                this.PackerStarted.Raise(this, EventArgs.Empty);

                // conflict resolver
                var config = new BuilderConfiguration(
                    Settings.Default,
                    this.ResolveAuthorConflict);

                // Check destination file
                var destFilename = Path.Combine(config.DestDir, config.DestFilename);
                // Declining to overwrite is a cancellation, not a failure, so listeners get
                // IsCancelled.
                if (!this.DestinationFileCheck(destFilename))
                {
                    CancelInternal();
                    return;
                }

                // project folder vs source folder check
                if (!config.SourceDir.ToLowerInvariant().Contains(config.ProjectDir.ToLowerInvariant()))
                {
                    ModernMessageBox.Show(Application.Current.MainWindow, MessageBoxTemplates.ProjectNotSourceSubfolder);
                    CancelInternal();
                    return;
                }

                // if is public key signature created, check if the file exists 
                if (config.CreateSignature)
                {
                    // The name Builder gives the signature: "a.pbo" becomes "a.pbo" + ext.
                    var publicKeyDestFilename = destFilename + config.GetSignFileExtension();

                    // dssignfile does not allow an easy way to create a private key with given name
                    // therefore we make a check for the public key and delete it
                    if (File.Exists(publicKeyDestFilename))
                    {
                        Logger.DebugFormat("Destination public key file already exist. [filename]={0}", publicKeyDestFilename);

                        // ask user for overwriting the destination file
                        if (ModernMessageBox.Show(Application.Current.MainWindow, MessageBoxTemplates.PublicKeyAlreadyExists, publicKeyDestFilename) == MessageBoxResult.No)
                        {
                            Logger.Debug("User does not want to overwrite the file");
                            CancelInternal();
                            return;
                        }
                    }
                }

                this._builder = new Builder(config);
                // LongRunning asks for a dedicated thread, since the build can block for a long
                // time; Builder.Run is the only work done off the UI thread.
                var task = new Task<BuildTaskResult<int>>(() => this._builder.Run(), TaskCreationOptions.LongRunning);

                task.ContinueWith(
                    p =>
                        {
                            var cancelled = false;
                            Exception failure = null;
                            try
                            {
                                // Reading p.Result rethrows a fault from Run; catch logs it and
                                // finally clears IsBusy and raises PackerFinished as failed.
                                if (p.Result.Cancelled)
                                {
                                    Logger.Debug("Build canceled");
                                    ModernMessageBox.Show(Application.Current.MainWindow, MessageBoxTemplates.BuildCanceled);
                                    cancelled = true;
                                }
                                else
                                {
                                    Logger.DebugFormat("Build finished. [ResultCode]={0}", p.Result.Result);
                                    if (p.Result.Result == 0)
                                    {
                                        ModernMessageBox.Show(Application.Current.MainWindow, MessageBoxTemplates.BuildSuccessful);
                                    }
                                    else
                                    {
                                        var output = "";
                                        // Only CfgConvert and Binarize failures add details; any
                                        // other task id shows the result code with empty output.
                                        switch ((TaskIds)p.Result.TaskId)
                                        {
                                            case TaskIds.CfgConvert:
                                                output = TaskIds.CfgConvert + " task failed.\n" + String.Join("\n", p.Result.ErrorOutput);
                                            break;
                                            case TaskIds.Binarize:
                                                var list = p.Result.ErrorOutput;
                                                // Keeps the last 5 error lines; with fewer than 5,
                                                // Skip receives a negative count and returns all of
                                                // them.
                                                output = TaskIds.Binarize + " task failed.\n" + String.Join("\n", list.Skip(list.Count - 5));
                                            break;
                                        }

                                        ModernMessageBox.Show(
                                            Application.Current.MainWindow,
                                            MessageBoxTemplates.BuildFailed,
                                            p.Result.Result,
                                            output);
                                    }
                                }

                                Logger.Debug("\n\n");
                                UserLogger.Info("\n\n");
                                UserLogger.Info(Strings.StatusReadyText);
                            }
                            catch (Exception ex)
                            {
                                Logger.Error(ex);
                                failure = ex;
                            }
                            finally
                            {
                                // Runs on the UI thread through uiThreadScheduler, so listeners
                                // always get PackerFinished on that thread.
                                IsBusy = false;
                                this.PackerFinished.Raise(this, failure != null ? PackerFinishedEventArgs.CreateFailed(failure) : cancelled ? PackerFinishedEventArgs.CreateCancelled() : PackerFinishedEventArgs.CreateFinished());
                            }
                        }, uiThreadScheduler);
                task.Start();
            }
            catch (Exception ex)
            {
                Logger.Error(ex);
                this.IsBusy = false;
                this.PackerFinished.Raise(this, PackerFinishedEventArgs.CreateFailed(ex));
            }
        }

        /// <summary>
        /// Check the destination file.
        /// </summary>
        /// <param name="destFilename">Destination file to to check.</param>
        /// <returns>Returns true if there is no file or if user wants to overwrite existing file.</returns>
        private bool DestinationFileCheck([NotNull] string destFilename)
        {
            if (string.IsNullOrWhiteSpace(destFilename))
            {
                throw new ArgumentException("destFilename");
            }

            if (File.Exists(destFilename))
            {
                Logger.DebugFormat("Destination PBO file already exist. [filename]={0}", destFilename);

                // ask user for overwriting the destination file
                if (ModernMessageBox.Show(Application.Current.MainWindow, MessageBoxTemplates.DestPBOAlreadyExists, destFilename) == MessageBoxResult.No)
                {
                    Logger.Debug("User does not want to overwrite the file");
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Resolves the author conflicts
        /// </summary>
        /// <param name="cfgName">Name from config</param>
        /// <param name="newName">Name form GUI</param>
        /// <returns>Author name for config. Can return same as <paramref name="newName"/>.</returns>
        /// <remarks>Use only from inside of the <see cref="Packer"/> class.</remarks>
        private string ResolveAuthorConflict(string cfgName, string newName)
        {
            // When the GUI name is empty, the config name is kept without asking.
            if (String.IsNullOrEmpty(newName))
            {
                return cfgName;
            }

            ulong steamId;
            // if there is a conflict caused by missing steam id, resolve it and continue building
            if (UInt64.TryParse(newName, out steamId)
                && steamId == SteamHelper.Instance().UserSteamId && SteamHelper.Instance().UserNick.Equals(cfgName))
            {
                return newName;
            }

            if (String.IsNullOrEmpty(cfgName))
            {
                cfgName = Strings.EmptyAuthorName;
            }
            // resolve author string conflict
            var result = this._dispatcher.Invoke(
                () =>
                    {
                        var messageTemplate = MessageBoxTemplates.AuthorNameConflict;
                        // This changes button text on the template object returned by
                        // MessageBoxTemplates.AuthorNameConflict.
                        messageTemplate.NoContent = string.Format(Strings.OverwriteAuthor, Settings.Default.Author);
                        messageTemplate.YesContent = string.Format(Strings.KeepExistingAuthor, cfgName);
                        return ModernMessageBox.Show(Application.Current.MainWindow, messageTemplate, cfgName, Settings.Default.Author);
                    });
            return result == MessageBoxResult.Yes ? cfgName : newName;
        }


        #endregion

        public void Cancel()
        {
            // _builder is set only once Execute gets past its checks; calling Cancel before that
            // throws NullReferenceException.
            _builder.CancelAsync();
        }
    }

    /// <summary>
    /// Event arguments for when packer is finished.
    /// </summary>
    public class PackerFinishedEventArgs : EventArgs
    {
        #region Constructors and Destructors

        /// <summary>
        /// Initializes a new instance of the <see cref="PackerFinishedEventArgs"/> class.
        /// </summary>
        private PackerFinishedEventArgs() { }
        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or sets the exception, null if no exception was thrown.
        /// </summary>
        public Exception Exception { get; set; }

        /// <summary>
        /// Gets or sets value indicating whether packaging was cancelled.
        /// </summary>
        public bool IsCancelled { get; set; }

        #endregion

        #region Public Methods and Operators

        /// <summary>
        /// Creates <see cref="PackerFinishedEventArgs"/> for failed.
        /// </summary>
        /// <param name="ex">Thrown exception</param>
        /// <returns> Valid <see cref="PackerFinishedEventArgs"/> object. </returns>
        public static PackerFinishedEventArgs CreateFailed(Exception ex)
        {
            // Neither IsCancelled nor a null Exception marks the failed case; only a non-null
            // Exception does.
            return new PackerFinishedEventArgs
                       {
                           Exception = ex
                       };
        }

        /// <summary>
        /// Creates <see cref="PackerFinishedEventArgs"/> for Cancelled.
        /// </summary>
        /// <returns> Valid <see cref="PackerFinishedEventArgs"/> object. </returns>
        public static PackerFinishedEventArgs CreateCancelled()
        {
            return new PackerFinishedEventArgs
                       {
                           IsCancelled = true
                       };
        }

        /// <summary>
        /// Creates <see cref="PackerFinishedEventArgs"/> for Successful finishing.
        /// </summary>
        /// <returns> Valid <see cref="PackerFinishedEventArgs"/> object. </returns>
        public static PackerFinishedEventArgs CreateFinished()
        {
            return new PackerFinishedEventArgs();
        }
        #endregion
    }
}
