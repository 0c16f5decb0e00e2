/*
 * Runs the progress window for publishing a new Steam Workshop item or updating an existing one.
 * The constructor copies the item view model into a publish description, builds a publishing
 * worker that reports back to this object, and sets up the commands. The publish command awaits
 * the worker. The worker's callbacks (SetState, SetProgress, SetCompleted, ReportCleanupError)
 * apply their changes through the UI context. Failures caught by the command are matched by
 * exception type to a message box. The flags IsRunning, IsCompleted, IsCompletedSuccessfully,
 * IsCompletedWithFailure and IsCancelled together describe the state of the run, and the close
 * command reads them to decide whether to open the published item's page.
 */
namespace Publisher
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Media.Imaging;

    using Properties;
    using SharedResources;
    using SharedResources.Mvvm;
    using Steam;

    using Utils;
    using Utils.Fun;
    using Utils.IO;
    using Utils.Steam;
    using Utils.Threading;

    using DispatcherContext = Utils.Threading.DispatcherContext;

    /// <summary>
    /// Serves as the window's view model and also as the progress reporter handed to its own
    /// PublishingWorker, so the worker's callbacks land in the public methods below.
    /// </summary>
    internal class PublishProgressViewModel : ViewModel, IDisposable, IPublishProgressReporter
    {
        private static readonly log4net.ILog Logger = LoggerUtils.CreateForCurrentClass();

        private static readonly TimeSpan InternetConnCheckSpan = TimeSpan.FromSeconds(30);

        /// <summary>
        /// Each NotifyingProperty field backs the bindable property it is named after and starts at
        /// the default given here. The properties read and write them through GetValue and
        /// SetValue.
        /// </summary>
        private readonly NotifyingProperty<bool> IsCancelledProperty = N.Create(nameof(IsCancelled), false);

        private readonly NotifyingProperty<bool> IsCompletedProperty = N.Create(nameof(IsCompleted), false);

        private readonly NotifyingProperty<bool> IsCompletedSuccessfullyProperty = N.Create(nameof(IsCompletedSuccessfully), false);

        private readonly NotifyingProperty<bool> IsCompletedWithFailureProperty = N.Create(nameof(IsCompletedWithFailure), false);

        private readonly NotifyingProperty<bool> IsChangeNotesVisibleProperty = N.Create(nameof(IsChangeNotesVisible), false);

        private readonly NotifyingProperty<bool> IsPublishProperty = N.Create(nameof(IsPublish), false);

        private readonly NotifyingProperty<bool> IsRunningProperty = N.Create(nameof(IsRunning), false);

        private readonly NotifyingProperty<bool> IsUpdateProperty = N.Create(nameof(IsUpdate), false);

        private readonly NotifyingProperty<string> ItemDescriptionProperty = N.Create<string>(nameof(ItemDescription), null);

        private readonly NotifyingProperty<string> ItemChangeNotesProperty = N.Create<string>(nameof(ItemChangeNotes), null);

        private readonly NotifyingProperty<int> PublishProgressProperty = N.Create(nameof(PublishProgress), 0);

        private readonly NotifyingProperty<string> PublishProgressStatusProperty = N.Create<string>(nameof(PublishProgressStatus), null);

        /// <summary>
        /// Each instance gets its own connection checker, and every failure path below calls
        /// StopChecking on it.
        /// </summary>
        private readonly IConnectionChecker _connectionChecker = new ConnectionChecker();

        private readonly IContext _context;

        private readonly WorkshopItemViewModel _workshopItemViewModel;

        private readonly PublishingWorker _publishingWorker;

        private readonly ISteamFacade _steamFacade;

        /// <summary>
        /// Stays zero until a run succeeds; SetCompleted or PublishItemExecute then store the
        /// Workshop id, and both page-opening commands read it.
        /// </summary>
        private ulong _publishedId;

        /// <summary>
        /// Seeded in the constructor before the worker is built, because the preview generator is
        /// chosen from this image.
        /// </summary>
        private ImageSource _previewImage;

        public PublishProgressViewModel(
        [NotNull] ISteamFacade steamFacade,
        [NotNull] WorkshopItemViewModel workshopItemViewModel,
        [NotNull] IEnumerable<IModContentProcessor> modContentProcessors,
        [CanBeNull] IMaliciousFilesChecker maliciousChecker = null,
        [CanBeNull] IContext context = null)
        {
            if (steamFacade == null) throw new ArgumentNullException("steamFacade");
            if (workshopItemViewModel == null) throw new ArgumentNullException("workshopItemViewModel");
            if (modContentProcessors == null) throw new ArgumentNullException("modContentProcessors");

            _workshopItemViewModel = workshopItemViewModel;
            _context = context;
            _steamFacade = steamFacade;

            // Without an explicit context, one is taken from the current dispatcher, which is that
            // of the thread running the constructor; every later _context.Invoke goes through it.
            _context = context ?? DispatcherContext.FromCurrentDispatcher();

            _previewImage = workshopItemViewModel.PrevImageSource;

            // A preview generator is made only when the item's preview is a BitmapImage; a null
            // preview or any other ImageSource kind passes null to the worker.
            IPreviewImageGenerator generator = null;
            BitmapImage prevImage = _previewImage as BitmapImage;
            if (prevImage != null)
            {
                generator = new PreviewImageGenerator(prevImage);
            }

            // Passing this as the reporter routes the worker's progress into SetState,
            // SetProgress, SetCompleted and ReportCleanupError. A default MaliciousFilesChecker is
            // used when none is given, and the temporary directory comes from settings.
            _publishingWorker = new PublishingWorker(
                modContentProcessors,
                workshopItemViewModel,
                generator,
                steamFacade,
                maliciousChecker ?? new MaliciousFilesChecker(),
                this,
                Settings.Default.TempDir);

            // Takes a copy of the item at construction: the name is trimmed, the tags are copied
            // into a list now, and the visibility enum is stored as an int, which
            // SelectedVisibilityName casts back.
            Item = new SteamLayerWrap.PublishDesc
                           {
                               Desc = workshopItemViewModel.Description,
                               ChangeNotes = workshopItemViewModel.ChangeNotes,
                               Name = workshopItemViewModel.Name.Trim(),
                               Tags = workshopItemViewModel.GetTags().ToList(),
                               Visibility = (int)workshopItemViewModel.Visibility,
                               PublishedId = workshopItemViewModel.PublishedId,
                               ContentSize = workshopItemViewModel.ContentSize,
                           };

            PreviewImage = workshopItemViewModel.PrevImageSource;

            Logger.DebugFormat("PublishDesc: \n{0}", Item.Dump());

            // Only the displayed text gets placeholder wording when it is blank or whitespace;
            // Item keeps the raw description, and the same holds for the change notes below.
            ItemDescription = string.IsNullOrWhiteSpace(workshopItemViewModel.Description)
                              ? Strings.EmptyDescriptionMetaText
                              : workshopItemViewModel.Description;

            ItemChangeNotes = string.IsNullOrWhiteSpace(workshopItemViewModel.ChangeNotes)
                              ? Strings.EmptyChangeNotesMetaText
                              : workshopItemViewModel.ChangeNotes;

            IsCompletedWithFailure = false;

            IsCompletedSuccessfully = false;

            // A PublishedId of 0 marks an item never published, so the run is a new publish. An id
            // such as 12345 gives IsPublish false and IsUpdate true.
            IsPublish = _workshopItemViewModel.PublishedId == 0;

            IsUpdate = !(IsPublish);

            // Change notes are shown only for an update whose content is selected; a first publish
            // never shows them.
            IsChangeNotesVisible = IsUpdate && workshopItemViewModel.Content.IsSelected;

            PublishItem = new RelayCommand(PublishItemExecute);
            // Cancelling acts only while a run is in progress: it clears IsRunning, sets
            // IsCancelled and asks the Steam facade to stop. CanExecute is always true, so
            // pressing the button when nothing is running does nothing.
            CancelCommand = new RelayCommand(() =>
            {
                if (IsRunning)
                {
                    IsRunning = false;
                    IsCancelled = true;
                    steamFacade.CancelPublishing();
                }
            }, () => true);

            OpenAddonWebPageCommand = new RelayCommand(() => SteamBrowserUtils.OpenAddonPageImpl(_publishedId, Settings.Default.UseSteamClient));

            // Closing the window may open the published item's page; AutoOpenItemImpl checks the
            // conditions.
            CloseWindow = new RelayCommand(AutoOpenItemImpl);
        }

        public string PublishProgressStatus
        {
            get { return GetValue(PublishProgressStatusProperty); }
            set { SetValue(PublishProgressStatusProperty, value); }
        }

        [UsedImplicitly]
        public ICommand OpenAddonWebPageCommand { get; private set; }

        [UsedImplicitly]
        public ICommand CancelCommand { get; private set; }

        [UsedImplicitly]
        public ICommand CloseWindow { get; private set; }

        [UsedImplicitly]
        public string SelectedVisibilityName
        {
            // Casts the stored int back to SteamVisibility. A missing Item or any value other than
            // the three listed shows "-".
            get
            {
                if (Item == null)
                {
                    return "-";
                }

                switch ((SteamVisibility)Item.Visibility)
                {
                    case SteamVisibility.Public:
                        return "Public";
                    case SteamVisibility.Friends:
                        return "Friends";
                    case SteamVisibility.Private:
                        return "Private";
                    default:
                        return "-";
                }
            }
        }

        public bool IsRunning
        {
            get
            {
                return GetValue(IsRunningProperty);
            }

            set
            {
                SetValue(IsRunningProperty, value);
            }
        }

        public bool IsCompleted
        {
            get
            {
                return GetValue(IsCompletedProperty);
            }

            set
            {
                SetValue(IsCompletedProperty, value);
            }
        }

        public bool IsCancelled
        {
            get
            {
                return GetValue(IsCancelledProperty);
            }

            set
            {
                SetValue(IsCancelledProperty, value);
            }
        }

        public bool IsCompletedSuccessfully
        {
            get { return GetValue(IsCompletedSuccessfullyProperty); }
            set { SetValue(IsCompletedSuccessfullyProperty, value); }
        }

        public bool IsCompletedWithFailure
        {
            get { return GetValue(IsCompletedWithFailureProperty); }
            set { SetValue(IsCompletedWithFailureProperty, value); }
        }

        public bool IsPublish
        {
            get { return GetValue(IsPublishProperty); }
            set { SetValue(IsPublishProperty, value); }
        }

        public bool IsUpdate
        {
            get { return GetValue(IsUpdateProperty); }
            set { SetValue(IsUpdateProperty, value); }
        }

        public bool IsChangeNotesVisible
        {
            get { return GetValue(IsChangeNotesVisibleProperty); }
            set { SetValue(IsChangeNotesVisibleProperty, value); }
        }

        public string ItemDescription
        {
            get { return GetValue(ItemDescriptionProperty); }
            set { SetValue(ItemDescriptionProperty, value); }
        }

        public string ItemChangeNotes
        {
            get { return GetValue(ItemChangeNotesProperty); }
            set { SetValue(ItemChangeNotesProperty, value); }
        }

        [UsedImplicitly]
        public RelayCommand PublishItem { get; private set; }

        [UsedImplicitly]
        public SteamLayerWrap.PublishDesc Item { get; private set; }

        /// <summary>
        /// Backed by a plain field set through SetValue(ref ...) instead of a NotifyingProperty;
        /// the constructor assigns the same source again through this setter.
        /// </summary>
        public ImageSource PreviewImage
        {
            get
            {
                return _previewImage;
            }

            set
            {
                SetValue(ref _previewImage, value);
            }
        }

        public int PublishProgress
        {
            get
            {
                return GetValue(PublishProgressProperty);
            }

            set
            {
                SetValue(PublishProgressProperty, value);
            }
        }

        /// <summary>
        /// Asks the Steam facade on every read instead of caching the answer.
        /// </summary>
        public bool IsPublishing => _steamFacade.IsPublishing();

        public void Dispose()
        {
        }

        /// <summary>
        /// Shorthand for the two-argument overload; the switch there never reads the parameter.
        /// </summary>
        public void SetState(PublishState state)
        {
            SetState(state, null);
        }

        /// <summary>
        /// Updates the bound progress on the UI context, then calls the OnProgressChanged hook,
        /// which is empty in this class.
        /// </summary>
        public void SetProgress(int progress)
        {
            _context.Invoke(() =>
            {
                PublishProgress = progress;
                OnProgressChanged(progress);
            });
        }

        /// <summary>
        /// Sets every flag to a consistent success state in one UI-context call.
        /// SetState(Completed) only clears IsRunning here, so the explicit flag assignments carry
        /// the rest of the outcome. The id is stored last for the page commands.
        /// </summary>
        public void SetCompleted(ulong publishedId)
        {
            _context.Invoke(() =>
            {
                SetState(PublishState.Completed);

                IsRunning = false;
                IsCompleted = true;
                IsCompletedSuccessfully = true;
                IsCompletedWithFailure = false;
                IsCancelled = false;

                _publishedId = publishedId;
            });
        }

        /// <summary>
        /// A failure to delete the temporary folder shows that folder's path. Any other exception
        /// falls back to the general error box with its message.
        /// </summary>
        public void ReportCleanupError(Exception exception)
        {
            _context.Invoke(() =>
            {
                var e = exception as UnableToDeleteTemporaryFolderException;
                if (e != null)
                {
                    HandleException(MessageBoxTemplates.UnableToDeleteTempFolder, e, e.TemporaryFolderPath);
                }
                else
                {
                    HandleException(MessageBoxTemplates.GeneralError, exception, exception.Message);
                }
            });
        }

        /// <summary>
        /// Pending, Completed and Failed only toggle IsRunning, while CopyingToTemp,
        /// PublishToSteamWorkshop and Cleanup only change the status text. Any other state changes
        /// nothing.
        /// </summary>
        public void SetState(PublishState state, [CanBeNull] object param)
        {
            _context.Invoke(() =>
            {
                switch (state)
                {
                    case PublishState.Pending:
                        IsRunning = true;
                        break;
                    case PublishState.Completed:
                        {
                            IsRunning = false;
                        }

                        break;
                    case PublishState.Failed:
                        IsRunning = false;
                        break;
                    case PublishState.CopyingToTemp:
                        PublishProgressStatus = Strings.Progress_CopingToTemp;
                        break;
                    case PublishState.PublishToSteamWorkshop:
                        PublishProgressStatus = Strings.PublishItemToWorkshop;
                        break;
                    case PublishState.Cleanup:
                        PublishProgressStatus = Strings.Progress_CopingToTemp;
                        break;
                }
            });
        }

        /// <summary>
        /// Declared async void because RelayCommand calls it as a plain action, so every exception
        /// from the awaited worker has to be caught here. Success stores the returned Steam id. On
        /// either path the method ends with IsCompleted true and IsRunning false.
        /// </summary>
        private async void PublishItemExecute()
        {
            try
            {
                var res = await _publishingWorker.PublishWorkshopItemAsync();

                _publishedId = res.SteamId;

                IsCompletedSuccessfully = true;
            }
            catch (Exception ex)
            {
                Logger.Error(ex);

                // Stops connection checking before any message is shown so a lost-connection
                // report does not follow the failure report.
                _connectionChecker.StopChecking();

                IsCompletedWithFailure = true;
                IsCompletedSuccessfully = false;

                // Each case pairs an exception type with the message box used for it; Default
                // handles the rest with the general error template.
                Switch.Create(ex)
                      .Case<NotEnoughDiskSpaceException>(exc =>
                      {
                          // The byte counts in the exception are converted to megabytes before
                          // they are shown.
                          HandleNotEnoughSpace(exc.AvailableSpace.BytesToMegabytesUInt32(), exc.DiskRoot, exc.RequiredSpace.BytesToMegabytesUInt32());
                      })
                      .Case<PublishingException>(exc =>
                      {
                          // For a Steam asynchronous failure, the box shows the Steam error code
                          // and its registered description, or fallback text when the registry has
                          // no entry for that code.
                          if (exc.InnerException is SteamAsyncOperationFailedException)
                          {
                              var steamError = (SteamAsyncOperationFailedException)exc.InnerException;

                              Logger.Error(steamError);

                              string errorDesc = SteamErrorRegistry.Errors.ContainsKey(steamError.SteamErrorCode) ? SteamErrorRegistry.Errors[steamError.SteamErrorCode] : "Description not avaialble";

                              _connectionChecker.StopChecking();

                              _context.Invoke(() => ModernMessageBox.Show(MessageBoxTemplates.SteamFailure, steamError.SteamErrorCode, errorDesc));
                          }
                          else
                          {
                              HandleException(MessageBoxTemplates.GeneralError, exc, exc.Message);
                          }
                      })
                      .Case<PublishingCopyToTempDirFailedException>(exc =>
                      {
                          HandleException(MessageBoxTemplates.ContentCopyError, exc, exc.TemporaryFolderPath);
                      })
                      .Case<UnableToDeleteTemporaryFolderException>(exc =>
                      {
                          HandleException(MessageBoxTemplates.UnableToDeleteTempFolder, exc, exc.TemporaryFolderPath);
                      })
                      .Case<UnableToCreateTemporaryFolderException>(
                      exc =>
                      {
                          // A permissions failure gets its own template. Both branches report the
                          // inner exception, so its message appears in the box instead of the
                          // wrapper's.
                          if (exc.InnerException is UnauthorizedAccessException)
                          {
                              HandleException(
                                  MessageBoxTemplates.TempFolderPermissionsDenied,
                                  exc.InnerException,
                                  exc.TemporaryFolderPath);
                          }
                          else
                          {
                              HandleException(MessageBoxTemplates.UnableToCreateTempFolder, exc.InnerException, exc.TemporaryFolderPath);
                          }
                      })
                      .Default(exc =>
                      {
                          HandleException(MessageBoxTemplates.GeneralError, exc, exc.Message);
                      });
            }

            IsCompleted = true;
            IsRunning = false;
        }

        /// <summary>
        /// Logs the exception, stops connection checking, then shows the template on the UI context
        /// with the extra value first and the exception message second.
        /// </summary>
        private void HandleException(MessageBoxTemplate template, Exception e, object additional)
        {
            Logger.Error(e);

            _connectionChecker.StopChecking();

            _context.Invoke(() => ModernMessageBox.Show(template, additional, e.Message));
        }

        /// <summary>
        /// Does no logging or stopping of its own; the catch block in PublishItemExecute has
        /// already done both before this is called.
        /// </summary>
        private void HandleNotEnoughSpace(ulong availableSpace, string diskRoot, ulong requiredSpace)
        {
            _context.Invoke(() => ModernMessageBox.Show(MessageBoxTemplates.NotEnoughDiskSpaceOnDisk, diskRoot, availableSpace, requiredSpace));
        }

        /// <summary>
        /// Acts only on ConnectionStatus.Error. It detaches itself first, so a later Error from the
        /// checker cannot show a second no-connection box.
        /// </summary>
        private void _connectionChecker_StatusChanged(object sender, EventArgs<ConnectionStatus> e)
        {
            if (e.Parameter == ConnectionStatus.Error)
            {
                _connectionChecker.StatusChanged -= _connectionChecker_StatusChanged;

                _connectionChecker.StopChecking();

                _connectionChecker.StopChecking();

                _context.Invoke(() =>
                {
                    // The failure flag is set inside a try that only logs, so IsRunning is still
                    // cleared if the setter throws.
                    try
                    {
                        IsCompletedWithFailure = true;
                    }
                    catch (Exception ex)
                    {
                        Logger.Error(ex);
                    }

                    IsRunning = false;
                });

                _context.Invoke(() => ModernMessageBox.Show(MessageBoxTemplates.NoConnection));
            }
        }

        /// <summary>
        /// Overridable completion hook that clears the item's Changed flag and marks the run
        /// successful.
        /// </summary>
        protected virtual void OnPublishCompleted()
        {
            _workshopItemViewModel.Changed = false;

            IsCompletedSuccessfully = true;
        }

        protected virtual void OnProgressChanged(int progress)
        {
        }

        /// <summary>
        /// Opens the item's page only when the OpenItemAfterPublish setting is on and the run
        /// succeeded, using the stored published id.
        /// </summary>
        private void AutoOpenItemImpl()
        {
            if (Settings.Default.OpenItemAfterPublish && IsCompletedSuccessfully)
            {
                SteamBrowserUtils.OpenAddonPageImpl(_publishedId, Settings.Default.UseSteamClient);
            }
        }
    }
}
