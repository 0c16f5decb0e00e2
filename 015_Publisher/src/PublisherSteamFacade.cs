/*
 * Wraps a Steam API wrapper and gives the rest of the program Workshop publishing, item creation,
 * detail queries, preview downloads and account queries. InitSteam builds the API on a background
 * task, loads the config, subscribes to the wrapper's events and starts a runner, and most other
 * members use the `_steamApi` field that this task sets. Wrapper events pass through Invoke onto
 * the synchronization context captured by SetSynchronizationContext, if one was captured, and are
 * raised again as this class's own events. CreateItemAsync and UpdateAsync each keep one pending
 * TaskCompletionSource that the completion and failure handlers settle, so only one awaited create
 * and one awaited update can run at a time.
 */
namespace Publisher
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using System.Threading;
    using System.Threading.Tasks;
    using log4net;
    using Utils;
    using SharedResources;
    using SteamLayerWrap;

    public sealed class PublisherSteamFacade : ObservableObject, ISteamFacade, IPublishingFacade, ISteamOperations
    {
        private static readonly ILog Logger = LogManager.GetLogger("Publisher");

        /// <summary>
        /// Backing stores for the observable properties IsSteamInitialized and IsSteamOnline, both
        /// false until InitSteam succeeds.
        /// </summary>
        private readonly NotifyingProperty<bool> IsSteamInitializedProperty = N.Create<bool>("IsSteamInitialized", false);
        private readonly NotifyingProperty<bool> IsSteamOnlineProperty = N.Create<bool>("IsSteamOnline", false);

        /// <summary>
        /// Filled in by InitSteam only when initialization succeeds, so GetTags returns null before
        /// that.
        /// </summary>
        private ISet<string> _publisherTags;
        private SteamAPIRunner _apiRunner;
        /// <summary>
        /// Every access to the API in this class goes through this wrapper's Do method. It is
        /// assigned inside the InitSteam task, so it stays null until that task has run.
        /// </summary>
        private LockedWrapper<ISteamAPIWrap> _steamApi;
        private Task<SteamInitStatus> _steamInitTask;
        private SynchronizationContext _synchronizationContext;

        public event EventHandler<SteamInitializedEventArgs> SteamInitialized;
        public event EventHandler<FileDownloadAndCopyArg> FileCopyComplete;
        public event EventHandler<ContentListChangedArgs> PublishedListChanged;
        public event EventHandler<UnpublishedArgs> ItemUnpublished;
        public event EventHandler<PublisherCompleteEventArgs> PublishCompleted;
        public event EventHandler<PublisherFailEventArgs> PublishFailed;
        public event EventHandler<PublisherProgressEventArgs> PublishProgress;
        public event EventHandler<PublisherCreateItemCompletedEventArgs> PublisherCreateItemCompleted;
        public event EventHandler<PublisherCreateItemFailedEventArgs> PublisherCreateItemFailed;
        public event EventHandler<UGCDetailsArgs> UgcDetailsReceived;
        public event EventHandler<PublishedFailedArgs> UgcDetailsFailed;

        /// <summary>
        /// Set by CreateItemAsync and settled and cleared by HandleCreateItemComplete or
        /// HandleCreateItemFailed.
        /// </summary>
        private TaskCompletionSource<ulong> _createItemTcs;

        private TaskScheduler UITaskScheduler { get; set; }

        public PublisherSteamFacade()
        {
            LoggingService.Init();
        }

        /// <summary>
        /// Call this on the UI thread before InitSteam. If it is never called, Invoke runs each
        /// handler inline on the thread that raised the wrapper event.
        /// </summary>
        public void SetSynchronizationContext()
        {
            _synchronizationContext = SynchronizationContext.Current;
            UITaskScheduler = TaskScheduler.FromCurrentSynchronizationContext();
        }

        /// <summary>
        /// SynchronizationContext.Send is synchronous, so the caller blocks until the action has
        /// run on the context's thread. GetStorageQuota relies on this to read its result straight
        /// after the call.
        /// </summary>
        private void Invoke([NotNull] Action action)
        {
            if (action == null) throw new ArgumentNullException(nameof(action));

            if (_synchronizationContext == null)
            {
                action();
                return;
            }

            _synchronizationContext.Send(state => action(), null);
        }

        #region HandleEvents

        /// <summary>
        /// Also acts as the in-progress flag read by IsPublishing. It is non-null from the start of
        /// UpdateAsync until the completion or failure handler clears it.
        /// </summary>
        private TaskCompletionSource<object> _updateItemTcs;

        /// <summary>
        /// Set by UpdateAsync and not cleared when the update ends.
        /// </summary>
        private IProgress<int> _updateProgress;

        private void OnPublishCompleted(PublisherCompleteEventArgs e)
        {
            // This source is created without RunContinuationsAsynchronously, so UpdateAsync's
            // await may resume inline inside SetResult before PublishCompleted is raised.
            if (_updateItemTcs != null)
            {
                _updateItemTcs.SetResult(new object());
                _updateItemTcs = null;
            }

            PublishCompleted.Raise(this, e);
        }

        private void OnPublishFailed(PublisherFailEventArgs e)
        {
            if (_updateItemTcs != null)
            {
                // The failure's error code, message and Steam error code become an exception,
                // which is rethrown at the await in UpdateAsync.
                _updateItemTcs.SetException(new SteamAsyncOperationFailedException(e.ErrorCode, e.ErrorMessage, e.SteamErrorCode));
                _updateItemTcs = null;
            }

            PublishFailed.Raise(this, e);
        }

        private void OnPublishProgress(PublisherProgressEventArgs e)
        {
            if (_updateProgress != null)
            {
                _updateProgress.Report(e.Progress);
            }

            PublishProgress.Raise(this, e);
        }

        private void OnSteamInitialized(SteamInitializedEventArgs e)
        {
            this.SteamInitialized.Raise(this, e);
        }

        #endregion

        #region ISteamFacade

        /// <summary>
        /// Fire-and-forget. The new item's id arrives only through PublisherCreateItemCompleted, or
        /// PublisherCreateItemFailed on failure.
        /// </summary>
        public void CreateItem()
        {
            _steamApi.Do(t => t.Publisher.CreateItem());
        }
        public async Task<UInt64> CreateItemAsync()
        {
            // Allows only one pending create; a second call before the first is settled throws.
            if (_createItemTcs != null) throw new InvalidOperationException();

            // The awaiting code resumes apart from the handler, once it has cleared the field.
            _createItemTcs = new TaskCompletionSource<ulong>(TaskCreationOptions.RunContinuationsAsynchronously);

            _steamApi.Do(t => t.Publisher.CreateItem());

            return await _createItemTcs.Task;
        }

        public void Publish (PublishDesc descriptor)
        {
            if (descriptor == null)
            {
                throw new ArgumentNullException(nameof(descriptor));
            }
            
            _steamApi.Do(api => api.Publisher.Publish(descriptor));
        }

        /// <summary>
        /// A PublishedId of 0 means the item does not exist yet. For example, a descriptor with
        /// PublishedId 0 goes to Publish, and one with 12345 goes to Update.
        /// </summary>
        public void UpdateOrPublish(PublishDesc descriptor)
        {
            if (descriptor == null)
            {
                throw new ArgumentNullException(nameof(descriptor));
            }

            if (descriptor.PublishedId == 0)
            {
                Publish(descriptor);
                return;
            }

            Update(descriptor);
        }

        public void Update(PublishDesc descriptor)
        {
            if (descriptor == null)
            {
                throw new ArgumentNullException(nameof(descriptor));
            }

            if (descriptor.PublishedId == 0)
            {
                throw new InvalidOperationException("Can't update item without identifier (published ID is 0)");
            }

            _steamApi.Do(t => t.Publisher.Update(descriptor, descriptor.PublishedId));
        }

        public Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress)
        {
            return UpdateAsync(descriptor, progress, false, false);
        }

        /// <summary>
        /// contentOnly takes priority over contributorItem; when both are false a full update is
        /// sent. The returned task ends when OnPublishCompleted or OnPublishFailed settles
        /// `_updateItemTcs`.
        /// </summary>
        public async Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress, bool contentOnly = false,
            bool contributorItem = false)
        {
            if (descriptor == null)
            {
                throw new ArgumentNullException(nameof(descriptor));
            }

            if (descriptor.PublishedId == 0)
            {
                throw new InvalidOperationException("Can't update item without identifier (published ID is 0)");
            }

            // Only one awaited update at a time. A second call while one is pending throws instead
            // of replacing the pending source.
            if (_updateItemTcs != null)
            {
                throw new InvalidOperationException("Publishing in process.");
            }

            _updateItemTcs = new TaskCompletionSource<object>();
            _updateProgress = progress;

            if (contentOnly)
            {
                _steamApi.Do(t => t.Publisher.UpdateContentOnly(descriptor, descriptor.PublishedId));
            }
            else if (contributorItem)
            {
                _steamApi.Do(t => t.Publisher.UpdateContributorItem(descriptor, descriptor.PublishedId));
            }
            else
            {
                _steamApi.Do(t => t.Publisher.Update(descriptor, descriptor.PublishedId));
            }

            await _updateItemTcs.Task;

            // On failure the await throws and this line is skipped. OnPublishFailed has already
            // cleared the field by then.
            _updateItemTcs = null;
        }

        public void CancelPublishing()
        {
        }

        /// <summary>
        /// Only UpdateAsync sets the tracked source, so Publish and Update do not make this return
        /// true.
        /// </summary>
        public bool IsPublishing()
        {
            return _updateItemTcs != null;
        }

        #endregion

        #region ISteamOperations

        public bool IsSteamInitialized
        {
            get
            {
                return GetValue(IsSteamInitializedProperty);
            }

            private set
            {
                SetValue(IsSteamInitializedProperty, value, true);
            }
        }

        public bool IsSteamOnline
        {
            get
            {
                return GetValue(IsSteamOnlineProperty);
            }

            private set
            {
                SetValue(IsSteamOnlineProperty, value, true);
            }
        }

        /// <summary>
        /// Queries the API and also stores the result in the observable IsSteamOnline, so bound
        /// views update.
        /// </summary>
        public bool CheckOnlineStatus()
        {
            var status = _steamApi.Do(api => api.IsSteamOnline);
            IsSteamOnline = status;
            return status;
        }

        public void InitSteam()
        {
            // running in separate thread so that main thread won't wait for steam and splash screen can be shown
            Logger.Debug("Initializing Steam");

            // The task is created cold so the continuation below can be attached before Start runs
            // it.
            _steamInitTask = new Task<SteamInitStatus>(() =>
            {
                Logger.Debug("Background Steam init task running");

                var cfg = new ManagerConfigWrap();
                // Reads config.bin from the directory of the entry assembly.
                cfg.Load(Path.Combine(Path.GetDirectoryName(Assembly.GetEntryAssembly().Location), "config.bin"));

                _steamApi = new LockedWrapper<ISteamAPIWrap>(new SteamAPIWrap());

                var initResult = _steamApi.Do(api => api.Init(cfg));
                // Any result other than SteamNotRunning, Failed or Exception counts as success.
                // IsSteamOnline is true only for InitResult.Online.
                switch (initResult)
                {
                    case InitResult.SteamNotRunning: return SteamInitStatus.SteamIsNotRunning;
                    case InitResult.Failed:
                    case InitResult.Exception:
                        return SteamInitStatus.SteamInitializationFailed;
                    default:
                        Logger.Debug("Steam is up");
                        IsSteamInitialized = true;
                        IsSteamOnline = initResult == InitResult.Online;
                        // Read once here, so CachedNickName keeps this value while NickName
                        // queries the API on each read.
                        CachedNickName = NickName;

                        // Every handler goes through Invoke, so the public events and the
                        // TaskCompletionSources are settled on the captured context when one
                        // exists.
                        _steamApi.Do(api =>
                        {
                            api.FileDownloader.CopyComplete += (sender, arg) => Invoke(() => FileCopyComplete.Raise(this, arg));
                            api.PublishedListChanged += (sender, arg) =>Invoke(() => PublishedListChanged.Raise(this, arg));
                            api.Unpublished += (sender, arg) => Invoke(() => ItemUnpublished.Raise(this, arg));

                            api.Publisher.OnProgressChanged += (sender, args) => Invoke(() => OnPublishProgress(args));
                            api.Publisher.OnPublishComplete += (sender, args) => Invoke(() => OnPublishCompleted(args));
                            api.Publisher.OnPublishFail += (sender, args) => Invoke(() => OnPublishFailed(args));
                            api.DetailClient.DetailsReceived += (sender, args) => Invoke(() => OnDetailsReceived(args));
                            // Failure args that are already PublishedFailedArgs are passed on as
                            // they are; otherwise their error code, Steam error code and message
                            // are copied into a new PublishedFailedArgs.
                            api.DetailClient.DetailsFailed += (sender, args) => Invoke(() => UgcDetailsFailed.Raise(this, args as PublishedFailedArgs ?? new PublishedFailedArgs { ErrorCode = args.ErrorCode, SteamErrorCode = args.SteamErrorCode, ErrorMessage = args.ErrorMessage }));

                            api.Publisher.OnCreateItemComplete += (sender, args) => Invoke(() => HandleCreateItemComplete(args));
                            api.Publisher.OnCreateItemFailed += (sender, args) => Invoke(() => HandleCreateItemFailed(args));
                        });
                        
                        // Keeps every config tag that is in none of the three scenario categories
                        // and is not "Scenario" under a case-insensitive compare. For example,
                        // with all tags {Scenario, A, B} and A in ScenarioMap, only B remains.
                        var extraTagsToHide = cfg.GetAllTags().Except(cfg.GetTagsTitles("ScenarioGameplay"))
                            .Except(cfg.GetTagsTitles("ScenarioMap"))
                            .Except(cfg.GetTagsTitles("ScenarioType"))
                            .Where(t => !string.Equals(t, "Scenario", StringComparison.InvariantCultureIgnoreCase));
                        _publisherTags = new HashSet<string>(extraTagsToHide);

                        // Started last, after the handlers are attached. Shutdown stops it.
                        _apiRunner = new SteamAPIRunner(_steamApi);
                        _apiRunner.Run();
                        return SteamInitStatus.Success;
                }
            });

            // Runs on a thread-pool thread, not the UI context, so SteamInitialized subscribers
            // must marshal themselves. A faulted init task is reported as an initialization failure.
            _steamInitTask.ContinueWith((initTask) => {
                // Result is read only when the task is not faulted, because reading it on a
                // faulted task would throw.
                OnSteamInitialized(new SteamInitializedEventArgs(initTask.IsFaulted ? SteamInitStatus.SteamInitializationFailed : initTask.Result));
            });

            _steamInitTask.Start();
        }

        private void HandleCreateItemFailed(CreateItemOnlyFailedEventArgs args)
        {
            // When no CreateItemAsync is pending, as after a plain CreateItem call, only the event
            // is raised.
            if (_createItemTcs != null)
            {
                _createItemTcs.SetException(new SteamAsyncOperationFailedException(args.ErrorCode, args.ErrorMessage, args.SteamErrorCode));
                _createItemTcs = null;
            }

            // The raised args carry none of the failure's error details, which go only to the
            // awaiting task.
            PublisherCreateItemFailed.Raise(this, new PublisherCreateItemFailedEventArgs());
        }

        private void HandleCreateItemComplete(CreateItemOnlyCompleteEventArgs args)
        {
            if (_createItemTcs != null)
            {
                _createItemTcs.SetResult(args.PublishedId);
                _createItemTcs = null;
            }

            PublisherCreateItemCompleted.Raise(this, new PublisherCreateItemCompletedEventArgs(args.PublishedId));
        }

        private void OnDetailsReceived(UGCDetailsArgs args)
        {
            UgcDetailsReceived.Raise(this, args);
        }

        /// <summary>
        /// Removes items authored by other accounts from List, and their ids from Updated and
        /// Added. For example, a list of ids 1 and 2 with item 2 by another author leaves List [1]
        /// and drops 2 from Updated and Added.
        /// </summary>
        private static void RemoveContributorItems(ContentListChangedArgs arg, ISteamAPIWrap api)
        {
            var contribPublishedIds = arg.List.Where(i => i.AuthorId != api.UserAccountId).Select(i => i.PublishedId).ToArray();

            arg.List = arg.List.Where(i => i.AuthorId == api.UserAccountId).ToList();
            arg.Updated = arg.Updated.Where(id => !contribPublishedIds.Contains(id)).ToList();
            arg.Added = arg.Added.Where(id => !contribPublishedIds.Contains(id)).ToList();
        }

        /// <summary>
        /// Each image is marked as downloading before its download starts. It is saved under
        /// destinationBase, named by its preview handle in invariant-culture digits, and completion
        /// is reported through FileCopyComplete.
        /// </summary>
        public void DownloadPreviewImages(string destinationBase, IEnumerable<IPreviewImageCacheItemCore> list)
        {
            _steamApi.Do(api =>
            {
                var dl = api.FileDownloader;
                foreach (var image in list)
                {
                    image.IsDownloading = true;
                    dl.StartDownload(image.PrevFileHandle, 0, Path.Combine(destinationBase, image.PrevFileHandle.ToString(CultureInfo.InvariantCulture)));
                }
            });
        }

        public ISet<string> GetTags()
        {
            return _publisherTags;
        }

        public IList<SteamFileInfoWrap> GetPublishedContentList()
        {
            return _steamApi.Do(api => api.GetPublishedContentList());
        }

        /// <summary>
        /// The order matters: waiting for the init task ensures `_apiRunner` and `_steamApi` are
        /// assigned before the runner is stopped and the API is shut down.
        /// </summary>
        public void Shutdown()
        {
            IsSteamInitialized = false;

            if (_steamInitTask != null)
            {
                // wait for background startup task to complete
                _steamInitTask.Wait();
            }

            if (_apiRunner != null)
            {
                // wait for background task of checking ApiCalls and RunCallbacks to complete
                _apiRunner.Stop();
            }

            _steamApi.Do(api => api.Shutdown());
        }

        /// <summary>
        /// Runs through Invoke, and Send is synchronous, so quotaInfo holds the reported totals
        /// before it is returned. Without a captured context the lambda runs inline.
        /// </summary>
        public StorageQuotaInfo GetStorageQuota()
        {
            var quotaInfo = new StorageQuotaInfo();
            Invoke(() =>
            {
                ulong storageSizeTotal = 0, storageSizeAvailable = 0;

                _steamApi.Do(api =>
                {
                    api.GetRemoteStorageQuota(out storageSizeTotal, out storageSizeAvailable);
                });

                quotaInfo = new StorageQuotaInfo
                {
                    Free = storageSizeAvailable,
                    Total = storageSizeTotal
                };
            });

            return quotaInfo;
        }

        /// <summary>
        /// Wraps the single id in a list and uses the same request as the collection overload.
        /// Results arrive through UgcDetailsReceived or UgcDetailsFailed.
        /// </summary>
        public RequestIdentityWrap RequestDetails(ulong id)
        {
            var idColl = new List<ulong>(){id}; 
            return _steamApi.Do(api => api.DetailClient.RequestUGCDetails(idColl, true, true, true, true));    
        }

        public AuthorNameServiceWrap AuthorNameService
        {
            get { return this._steamApi.Do(api => api.AuthorNameService); }
        }

        public RequestIdentityWrap RequestDetails(ICollection<ulong> collection)
        {
            return _steamApi.Do(api => api.DetailClient.RequestUGCDetails(collection, true, true, true, true)); 
        }

        /// <summary>
        /// The outcome is reported through the ItemUnpublished event.
        /// </summary>
        public void UnpublishById(ulong publishedId)
        {
            _steamApi.Do(api =>
            {
                api.Unpublish(publishedId);
            });
        }

        public ulong UserAccountId
        {
            get { return _steamApi.Do(api => api.UserAccountId); }
        }

        /// <summary>
        /// Set once during a successful InitSteam; null before that.
        /// </summary>
        public string CachedNickName { get; private set; }

        public string NickName
        {
            get { return _steamApi.Do(api => api.UserNickName); }
        }
        #endregion

    }
}
