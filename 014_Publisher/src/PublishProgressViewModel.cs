/*
 * Runs one publish or update of a workshop item and exposes its state to bindings. The constructor
 * copies the item into a PublishDesc and builds a PublishingWorker, passing itself in as the
 * progress reporter. The PublishItem command then awaits that worker while a connection checker
 * polls in the background. The reporter methods (SetState, SetProgress, SetCompleted,
 * ReportCleanupError) pass their updates through the stored context before touching notifying
 * properties. Failures are logged, mapped by exception type to a message box, and end with
 * IsCompleted set and IsRunning cleared.
 */
namespace Publisher
{
   using System;
   using System.Collections.Generic;
   using System.Linq;
   using System.Windows.Input;
   using System.Windows.Media;

   using log4net;

   using Publisher.Properties;
   using Publisher.Steam;

   using SharedResources;
   using SharedResources.Mvvm;

   using SteamLayerWrap;

   using Utils;
   using Utils.Fun;
   using Utils.IO;
   using Utils.Steam;
   using Utils.Threading;

   /// <summary>
   /// Implements IPublishProgressReporter so the worker it creates can report stages, percentages,
   /// completion and cleanup errors back into these bindable flags.
   /// </summary>
   internal class PublishProgressViewModel : ViewModel, IDisposable, IPublishProgressReporter
   {
      private static readonly ILog Logger = LoggerUtils.CreateForCurrentClass();
      /// <summary>
      /// Poll interval handed to StartChecking when a publish begins; a check reporting Unavailable
      /// ends the run through _connectionChecker_StatusChanged.
      /// </summary>
      private static readonly TimeSpan InternetConnCheckSpan = TimeSpan.FromSeconds(30);
      /// <summary>
      /// One checker per view model; PublishItemExecute subscribes to it and starts it, and every
      /// exit path calls StopChecking on it.
      /// </summary>
      private readonly IConnectionChecker _connectionChecker = new ConnectionChecker();
      private readonly IContext _context;
      /// <summary>
      /// Backing stores for the public properties below, read and written through GetValue and
      /// SetValue; flags start false, strings null and progress 0.
      /// </summary>
      private readonly NotifyingProperty<bool> IsCancelledProperty = N.Create("IsCancelled", false);
      private readonly NotifyingProperty<bool> IsCompletedProperty = N.Create("IsCompleted", false);
      private readonly NotifyingProperty<bool> IsCompletedSuccessfullyProperty = N.Create("IsCompletedSuccessfully", false);
      private readonly NotifyingProperty<bool> IsCompletedWithFailureProperty = N.Create("IsCompletedWithFailure", false);
      private readonly NotifyingProperty<bool> IsChangeNotesVisibleProperty = N.Create("IsChangeNotesVisible", false);
      private readonly NotifyingProperty<bool> IsPublishProperty = N.Create("IsPublish", false);
      private readonly NotifyingProperty<bool> IsRunningProperty = N.Create("IsRunning", false);
      private readonly NotifyingProperty<bool> IsUpdateProperty = N.Create("IsUpdate", false);
      private readonly NotifyingProperty<string> ItemDescriptionProperty = N.Create<string>("ItemDescription", null);
      private readonly NotifyingProperty<string> ItemChangeNotesProperty = N.Create<string>("ItemChangeNotes", null);
      private readonly NotifyingProperty<int> PublishProgressProperty = N.Create("PublishProgress", 0);
      private readonly NotifyingProperty<string> PublishProgressStatusProperty = N.Create<string>("PublishProgressStatus", null);
      private readonly PublishingWorker _publishingWorker;
      private readonly ISteamFacade _steamFacade;
      private readonly WorkshopItemViewModel _workshopItemViewModel;
      /// <summary>
      /// Steam id of the published item, set by SetCompleted or from the worker's result, and used
      /// when opening the item's web page.
      /// </summary>
      private ulong _publishedId;
      /// <summary>
      /// Also set directly in the constructor before PreviewImage is assigned, so the image
      /// generator can be chosen from it.
      /// </summary>
      private ImageSource _previewImage;

      public PublishProgressViewModel([NotNull] ISteamFacade steamFacade, 
                                      [NotNull] WorkshopItemViewModel workshopItemViewModel,
                                      [NotNull] IEnumerable<IModContentProcessor> modContentProcessors,
                                      [CanBeNull] IMaliciousFilesChecker maliciousChecker = null,
                                      [CanBeNull] IContext context = null)
      {
         if (steamFacade == null)
         {
            throw new ArgumentNullException("steamFacade");
         }

         if (workshopItemViewModel == null)
         {
            throw new ArgumentNullException("workshopItemViewModel");
         }

         if (modContentProcessors == null)
         {
            throw new ArgumentNullException("modContentProcessors");
         }

         _workshopItemViewModel = workshopItemViewModel;
         _context = context;
         _steamFacade = steamFacade;
         // Overwrites the plain assignment above: without a context, one is taken from the current
         // dispatcher, so every later _context.Invoke targets the thread that created this view
         // model.
         _context = context ?? DispatcherContext.FromCurrentDispatcher();
         _previewImage = workshopItemViewModel.PrevImageSource;

         // Create image generator
         IPreviewImageGenerator imageGenerator = null;
         // Only a BitmapImage gets a preview generator; any other ImageSource, or none, passes a
         // null generator to the worker.
         var bitmapPreview = _previewImage as System.Windows.Media.Imaging.BitmapImage;
         if (bitmapPreview != null)
         {
            imageGenerator = new PreviewImageGenerator(bitmapPreview);
         }

         var checker = maliciousChecker ?? new MaliciousFilesChecker();
         // A null temp path is passed when the default temp directory setting is on; otherwise the
         // configured TempDir is used.
         _publishingWorker = new PublishingWorker(modContentProcessors, workshopItemViewModel, imageGenerator, steamFacade, checker, this, Settings.Default.UseDefaultTempDir ? null : Settings.Default.TempDir);

         // Snapshot of the item at construction: the name is trimmed, tags are copied into a new
         // list and visibility is stored as an int, so later edits to the item view model do not
         // change this description.
         Item = new PublishDesc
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

         // Blank or whitespace descriptions are shown as placeholder text; Item.Desc still keeps
         // the raw value that gets published.
         ItemDescription = string.IsNullOrWhiteSpace(workshopItemViewModel.Description)
                                    ? Strings.EmptyDescriptionMetaText
                                    : workshopItemViewModel.Description;

         ItemChangeNotes = string.IsNullOrWhiteSpace(workshopItemViewModel.ChangeNotes)
                                    ? Strings.EmptyChangeNotesMetaText
                                    : workshopItemViewModel.ChangeNotes;

         IsCompletedWithFailure = false;
         IsCompletedSuccessfully = false;

         // A PublishedId of 0 means the item has never been published, so this run creates it; any
         // other id, e.g. 12345, makes it an update.
         IsPublish = _workshopItemViewModel.PublishedId == 0;
         IsUpdate = !IsPublish;
         // Change notes are shown only for updates where the content is selected for upload.
         IsChangeNotesVisible = IsUpdate && workshopItemViewModel.Content.IsSelected;
         PublishItem = new RelayCommand(PublishItemExecute);
         // Cancelling only acts while running; the flags are flipped before the facade is asked to
         // cancel, so the UI reflects it at once. The command is always enabled.
         CancelCommand = new RelayCommand(() =>
         {
            if (IsRunning)
            {
               IsRunning = false;
               IsCancelled = true;
               steamFacade.CancelPublishing();
            }
         }, () => true);
         // Opens the page for whatever _publishedId holds at click time, which stays 0 until a
         // publish succeeds.
         OpenAddonWebPageCommand = new RelayCommand(() => { SteamBrowserUtils.OpenAddonPageImpl(_publishedId, Settings.Default.UseSteamClient); });
         // Closing the window may open the published item's page; see AutoOpenItemImpl.
         CloseWindow = new RelayCommand(AutoOpenItemImpl);
      }

      public string PublishProgressStatus
      {
         get
         {
            return GetValue<string>(this.PublishProgressStatusProperty);
         }

         set
         {
            this.SetValue(this.PublishProgressStatusProperty, value);
         }
      }

      [UsedImplicitly]
      public ICommand OpenAddonWebPageCommand { get; private set; }

      [UsedImplicitly]
      public ICommand CancelCommand { get; private set; }

      [UsedImplicitly]
      public ICommand CloseWindow { get; private set; }

      /// <summary>
      /// Maps the stored int visibility back to SteamVisibility; a missing Item or an unlisted
      /// value shows "-".
      /// </summary>
      [UsedImplicitly]
      public string SelectedVisibilityName
      {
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

      public ImageSource PreviewImage
      {
         get
         {
            return this._previewImage;
         }

         set
         {
            this.SetValue(ref this._previewImage, value, "PreviewImage");
         }
      }

      public bool IsRunning
      {
         get
         {
            return GetValue<bool>(IsRunningProperty);
         }

         set
         {
            this.SetValue(this.IsRunningProperty, value);
         }
      }

      public bool IsCompleted
      {
         get
         {
            return GetValue<bool>(IsCompletedProperty);
         }

         set
         {
            this.SetValue(this.IsCompletedProperty, value);
         }
      }

      public bool IsCancelled
      {
         get
         {
            return GetValue<bool>(IsCancelledProperty);
         }

         set
         {
            this.SetValue(this.IsCancelledProperty, value);
         }
      }

      public bool IsCompletedSuccessfully
      {
         get
         {
            return GetValue<bool>(IsCompletedSuccessfullyProperty);
         }

         set
         {
            this.SetValue(this.IsCompletedSuccessfullyProperty, value);
         }
      }

      public bool IsCompletedWithFailure
      {
         get
         {
            return GetValue<bool>(IsCompletedWithFailureProperty);
         }

         set
         {
            this.SetValue(this.IsCompletedWithFailureProperty, value);
         }
      }

      public bool IsPublish
      {
         get
         {
            return GetValue<bool>(IsPublishProperty);
         }

         set
         {
            this.SetValue(this.IsPublishProperty, value);
         }
      }

      public bool IsUpdate
      {
         get
         {
            return GetValue<bool>(IsUpdateProperty);
         }

         set
         {
            this.SetValue(this.IsUpdateProperty, value);
         }
      }

      public bool IsChangeNotesVisible
      {
         get
         {
            return GetValue<bool>(IsChangeNotesVisibleProperty);
         }

         set
         {
            this.SetValue(this.IsChangeNotesVisibleProperty, value);
         }
      }

      public string ItemDescription
      {
         get
         {
            return GetValue<string>(ItemDescriptionProperty);
         }

         set
         {
            this.SetValue(this.ItemDescriptionProperty, value);
         }
      }

      public string ItemChangeNotes
      {
         get
         {
            return GetValue<string>(ItemChangeNotesProperty);
         }

         set
         {
            this.SetValue(this.ItemChangeNotesProperty, value);
         }
      }

      [UsedImplicitly]
      public RelayCommand PublishItem { get; private set; }

      [UsedImplicitly]
      public PublishDesc Item { get; private set; }

      public int PublishProgress
      {
         get
         {
            return GetValue<int>(this.PublishProgressProperty);
         }
         
         set
         {
            this.SetValue(this.PublishProgressProperty, value);
         }
      }

      /// <summary>
      /// Read from the facade on every access rather than from a notifying property, so bindings
      /// are not told when it changes.
      /// </summary>
      public bool IsPublishing => _steamFacade.IsPublishing();

      public void Dispose()
      {
      }

      /// <summary>
      /// Convenience overload; the extra parameter is not used by the state handling.
      /// </summary>
      public void SetState(PublishState state)
      {
         SetState(state, null);
      }

      /// <summary>
      /// The progress value is applied on the context, then passed to the OnProgressChanged hook so
      /// subclasses see it after the property has changed.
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
      /// Sets every outcome flag in one context call so bindings never see a mix of success and
      /// failure, and stores the id used by the page commands.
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
      /// A failure to delete the temp folder names that folder in its message; any other cleanup
      /// error uses the general template with the exception message.
      /// </summary>
      public void ReportCleanupError(Exception exception)
      {
         _context.Invoke(() =>
         {
            var unableToDeleteEx = exception as UnableToDeleteTemporaryFolderException;
            if (unableToDeleteEx != null)
            {
               HandleException(MessageBoxTemplates.UnableToDeleteTempFolder, unableToDeleteEx, unableToDeleteEx.TemporaryFolderPath);
            }
            else
            {
               HandleException(MessageBoxTemplates.GeneralError, exception, exception.Message);
            }
         });
      }

      /// <summary>
      /// Start, Completed and Failed only toggle IsRunning; the copy and upload stages only change
      /// the status text. Both copy stages show the same text, and states not listed leave
      /// everything unchanged.
      /// </summary>
      public void SetState(PublishState state, [CanBeNull] object param)
      {
         _context.Invoke(() =>
         {
            switch (state)
            {
               case PublishState.Started:
                  IsRunning = true;
                  break;
               case PublishState.Completed:
                  IsRunning = false;
                  break;
               case PublishState.Failed:
                  IsRunning = false;
                  break;
               case PublishState.CopyingToTempDirectory:
                  PublishProgressStatus = Strings.Progress_CopingToTemp;
                  break;
               case PublishState.PublishingToSteamWorkshop:
                  PublishProgressStatus = Strings.PublishItemToWorkshop;
                  break;
               case PublishState.CopyingFile:
                  PublishProgressStatus = Strings.Progress_CopingToTemp;
                  break;
            }
         });
      }

      /// <summary>
      /// async void command handler, so every exception is caught here rather than left to escape
      /// to the dispatcher. On success the returned SteamId is stored and OnPublishCompleted runs;
      /// on failure the outcome flags are set before the message box is chosen.
      /// </summary>
      private async void PublishItemExecute()
      {
         try
         {
            _connectionChecker.StatusChanged += _connectionChecker_StatusChanged;
            _connectionChecker.StartChecking(InternetConnCheckSpan);
            var result = await _publishingWorker.PublishWorkshopItemAsync();
            _publishedId = result.SteamId;
            OnPublishCompleted();
         }
         catch (Exception exc)
         {
            Logger.Error(exc);
            _connectionChecker.StopChecking();
            IsCompletedWithFailure = true;
            IsCompletedSuccessfully = false;

            // Cases are matched on the exception's runtime type; disk-space figures are converted
            // from bytes to megabytes before display, and exceptions with no matching case fall to
            // Default and the general error template.
            Switch.Create(exc)
               .Case<NotEnoughDiskSpaceException>(ex => HandleNotEnoughSpace(BytesSizeConverterHelper.BytesToMegabytesUInt32(ex.AvailableSpace), ex.DiskRoot, BytesSizeConverterHelper.BytesToMegabytesUInt32(ex.RequiredSpace)))
               .Case<PublishingException>(
               ex =>
                  {
                     // A Steam async failure is looked up by its error code in SteamErrorRegistry;
                     // codes not in the registry get a fixed fallback description.
                     if (ex.InnerException is SteamAsyncOperationFailedException)
                     {
                        var steamError = (SteamAsyncOperationFailedException)ex.InnerException;
                        Logger.Error(steamError);
                        var errorDesc = SteamErrorRegistry.Errors.ContainsKey(steamError.SteamErrorCode)
                                           ? SteamErrorRegistry.Errors[steamError.SteamErrorCode]
                                           : "Description not avaialble";

                        _connectionChecker.StopChecking();
                        _context.Invoke(() => ModernMessageBox.Show(MessageBoxTemplates.SteamFailure, steamError.SteamErrorCode, errorDesc));
                     }
                     else
                     {
                        HandleException(MessageBoxTemplates.GeneralError, ex, ex.Message);
                     }
                  })
               .Case<PublishingCopyToTempDirFailedException>(ex => HandleException(MessageBoxTemplates.ContentCopyError, ex, ex.TemporaryFolderPath))
               .Case<UnableToDeleteTemporaryFolderException>(ex => HandleException(MessageBoxTemplates.UnableToDeleteTempFolder, ex, ex.TemporaryFolderPath))
               .Case<UnableToCreateTemporaryFolderException>(
               ex =>
                  {
                     // A permission error inside temp folder creation gets its own template; both
                     // branches show the inner exception's message and the folder path.
                     if (ex.InnerException is UnauthorizedAccessException)
                     {
                        HandleException(MessageBoxTemplates.TempFolderPermissionsDenied, ex.InnerException, ex.TemporaryFolderPath);
                     }
                     else
                     {
                        HandleException(MessageBoxTemplates.UnableToCreateTempFolder, ex.InnerException, ex.TemporaryFolderPath);
                     }
                  })
               .Default(exc1 => HandleException(MessageBoxTemplates.GeneralError, exc1, exc1.Message));
         }

         // Runs after both the success and the failure path, so a finished run always stops
         // polling, reports IsCompleted and clears IsRunning.
         _connectionChecker.StopChecking();
         IsCompleted = true;
         IsRunning = false;
      }

      /// <summary>
      /// Shared error path: logs, stops connection polling, then shows the template on the context
      /// with the extra value and the exception message.
      /// </summary>
      private void HandleException(MessageBoxTemplate template, Exception e, object additional)
      {
         Logger.Error(e);

         _connectionChecker.StopChecking();
         _context.Invoke(() => ModernMessageBox.Show(template, additional, e.Message));
      }

      /// <summary>
      /// Shows the disk root with the available and required sizes, already in megabytes; it
      /// neither logs nor stops the checker, as the catch block in PublishItemExecute has already
      /// done both.
      /// </summary>
      private void HandleNotEnoughSpace(ulong availableSpace, string diskRoot, ulong requiredSpace)
      {
         _context.Invoke(() => ModernMessageBox.Show(MessageBoxTemplates.NotEnoughDiskSpaceOnDisk, diskRoot, availableSpace, requiredSpace));
      }


      /// <summary>
      /// Only an Unavailable status is acted on; the handler unsubscribes first, so a lost
      /// connection produces a single message box.
      /// </summary>
      private void _connectionChecker_StatusChanged(object sender, EventArgs<ConnectionStatus> e)
      {
         if (e.Parameter == ConnectionStatus.Unavailable)
         {
            _connectionChecker.StatusChanged -= _connectionChecker_StatusChanged;
            _connectionChecker.StopChecking();

            _connectionChecker.StopChecking();
            // Failure and not-running are set on the context; an exception from setting the
            // failure flag is logged so IsRunning is still cleared.
            _context.Invoke(() =>
            {
               try
               {
                  IsCompletedWithFailure = true;
               }
               catch (Exception exc)
               {
                  Logger.Error(exc);
               }

               IsRunning = false;
            });
            _context.Invoke(() => ModernMessageBox.Show(MessageBoxTemplates.NoConnection));
         }
      }

      /// <summary>
      /// Overridable success hook: marks the item view model as unchanged and raises the success
      /// flag.
      /// </summary>
      protected virtual void OnPublishCompleted()
      {
         _workshopItemViewModel.Changed = false;
         IsCompletedSuccessfully = true;
      }

      /// <summary>
      /// Empty hook that subclasses can override; it is called on the context right after
      /// PublishProgress is updated.
      /// </summary>
      protected virtual void OnProgressChanged(int progress)
      {
      }

      /// <summary>
      /// Opens the item page on close only when the OpenItemAfterPublish setting is on and the run
      /// succeeded; the UseSteamClient setting decides how it is opened.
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
