/*
 * Wraps a native Steam API object behind a managed interface, so .NET code can read its state,
 * call its operations and subscribe to its notifications. Most members pass the pointer held by
 * _steamApi into NativeMethods calls, or read and write fields at fixed byte offsets inside that
 * native object. The remaining members return managed service wrappers kept in fields. Native
 * notifications reach subscribers through private On* handlers, which call protected raise_*
 * methods that invoke the public events. Simulate and Shutdown share a lock on _steamApi, and the
 * _shuttingDown flag set by Shutdown stops later Simulate calls from reaching native code.
 */
namespace SteamLayerWrap
{
    using log4net;
    using Steam;
    using StatisticsLib;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.ExceptionServices;
    using System.Runtime.InteropServices;
    using UtilsCLI;

    public class SteamAPIWrap : ISteamAPIWrap, IDisposable
    {
        private static ILog _logger = LogManager.GetLogger("Steam.Wrap");
        private static ILog _dumpLogger = LogManager.GetLogger("Steam.Wrap.Dump");
        /// <summary>
        /// These readonly holders are released by Dispose(bool) in the reverse of their declaration
        /// order, after _steamApi and _initialized.
        /// </summary>
        private readonly AutoPtrGi _subscribedContentFailed;
        private readonly AutoPtrGi _publishedContentFailed;
        private readonly AutoPtrGj _subscribedContentChanged;
        private readonly AutoPtrGj _addonContentChanged;
        private readonly AutoPtrGj _publishedContentChanged;
        private readonly AutoPtrGk _unpublishedItem;
        private readonly AutoPtrGl _workshopIdsAdapter;
        private readonly AutoPtrGm _subscribedItem;
        private readonly AutoPtrGn _subscribeItemFailed;
        private readonly AutoPtrGm _unsubscribedItem;
        private readonly AutoPtrGn _unsubscribeItemFailed;
        private FileDownloaderWrap _fileDownloader;
        private readonly AutoPtrGo _initialized;
        /// <summary>
        /// Handle to the native object that every native call and offset read below dereferences.
        /// It is also the lock object that Simulate and Shutdown synchronise on, and it is the
        /// first thing Dispose(bool) releases.
        /// </summary>
        private readonly SteamApiHandle _steamApi;
        /// <summary>
        /// InitServices calls Init on this wrapper, and Shutdown sets it to null, so SteamApps
        /// returns null after shutdown.
        /// </summary>
        private SteamAppsWrap _steamApps;
        private PublisherWrap _publisher;
        private IUGCDownloadMonitorWrap _ugcMonitor;
        private SteamStatusCheckerWrap _steamStatusChecker;
        private ManagerConfigWrap _cfg;
        private UGCDetailClientWrap _detailClient;
        /// <summary>
        /// While this is null, GameJoinCallback throws instead of returning null.
        /// </summary>
        private GameJoinWrap _gameJoin;
        private MatchmakingServiceWrap _matchmakingService;
        private AuthorNameServiceWrap _authorNameService;
        private ServerRulesManagerWrap _serverRulesService;
        private ServerFavoritesServiceWrap _serverFavoritesService;
        /// <summary>
        /// Written only inside the lock in Shutdown and read only inside the lock in Simulate, so a
        /// Simulate that takes the lock after Shutdown sees true and skips the native call.
        /// </summary>
        private bool _shuttingDown;

        public virtual unsafe void Shutdown()
        {
            // The lock makes native shutdown wait for any Simulate call already running to finish.
            lock (this._steamApi)
            {
                // The flag is set before the native shutdown runs, so any Simulate waiting on the
                // lock finds it set once it gets in.
                this._shuttingDown = true;
                NativeMethods.ShutdownSteamAPI(SteamApiHandle.op_PointerDereference(this._steamApi));
                this._steamApps = null;
            }
        }

        public virtual event EventHandler<ContentListChangedArgs> PublishedListChanged;

        /// <summary>
        /// Copies the delegate to a local first, so a handler removed on another thread between the
        /// null check and the call cannot cause a NullReferenceException. Handlers run
        /// synchronously on the caller's thread, and an exception from one stops the rest.
        /// </summary>
        [SpecialName]
        protected virtual void raise_PublishedListChanged(object value0, ContentListChangedArgs value1)
        {
            EventHandler<ContentListChangedArgs> publishedListChanged = this.PublishedListChanged;
            if (publishedListChanged != null)
            {
                publishedListChanged(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<ContentListChangedArgs> SubscribedListChanged;

        /// <summary>
        /// Uses the same local-copy pattern as raise_PublishedListChanged, so a concurrent
        /// unsubscribe cannot leave the invoked delegate null.
        /// </summary>
        [SpecialName]
        protected virtual void raise_SubscribedListChanged(object value0, ContentListChangedArgs value1)
        {
            EventHandler<ContentListChangedArgs> subscribedListChanged = this.SubscribedListChanged;
            if (subscribedListChanged != null)
            {
                subscribedListChanged(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<ContentListChangedArgs> AddonListChanged;

        [SpecialName]
        protected virtual void raise_AddonListChanged(object value0, ContentListChangedArgs value1)
        {
            EventHandler<ContentListChangedArgs> addonListChanged = this.AddonListChanged;
            if (addonListChanged != null)
            {
                addonListChanged(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<UnpublishedArgs> Unpublished;

        /// <summary>
        /// When there are no subscribers, the event is null and the call does nothing.
        /// </summary>
        [SpecialName]
        protected virtual void raise_Unpublished(object value0, UnpublishedArgs value1)
        {
            EventHandler<UnpublishedArgs> unpublished = this.Unpublished;
            if (unpublished != null)
            {
                unpublished(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<QueryFailedEventArgs> SubscribedListFailed;

        [SpecialName]
        protected virtual void raise_SubscribedListFailed(object value0, QueryFailedEventArgs value1)
        {
            EventHandler<QueryFailedEventArgs> subscribedListFailed = this.SubscribedListFailed;
            if (subscribedListFailed != null)
            {
                subscribedListFailed(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<QueryFailedEventArgs> PublishedListFailed;

        [SpecialName]
        protected virtual void raise_PublishedListFailed(object value0, QueryFailedEventArgs value1)
        {
            EventHandler<QueryFailedEventArgs> publishedListFailed = this.PublishedListFailed;
            if (publishedListFailed != null)
            {
                publishedListFailed(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<WorkshopIdsArgs> WorkshopIdsRecieved;

        /// <summary>
        /// Passes sender and arguments through unchanged; the event name keeps its spelling because
        /// subscribers bind to it.
        /// </summary>
        [SpecialName]
        protected virtual void raise_WorkshopIdsRecieved(object value0, WorkshopIdsArgs value1)
        {
            EventHandler<WorkshopIdsArgs> workshopIdsRecieved = this.WorkshopIdsRecieved;
            if (workshopIdsRecieved != null)
            {
                workshopIdsRecieved(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<SubscribeArgs> Subscribed;

        [SpecialName]
        protected virtual void raise_Subscribed(object value0, SubscribeArgs value1)
        {
            EventHandler<SubscribeArgs> subscribed = this.Subscribed;
            if (subscribed != null)
            {
                subscribed(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<PublishedFailedArgs> SubscribeFailed;

        [SpecialName]
        protected virtual void raise_SubscribeFailed(object value0, PublishedFailedArgs value1)
        {
            EventHandler<PublishedFailedArgs> subscribeFailed = this.SubscribeFailed;
            if (subscribeFailed != null)
            {
                subscribeFailed(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<SubscribeArgs> Unsubscribed;

        [SpecialName]
        protected virtual void raise_Unsubscribed(object value0, SubscribeArgs value1)
        {
            EventHandler<SubscribeArgs> unsubscribed = this.Unsubscribed;
            if (unsubscribed != null)
            {
                unsubscribed(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<PublishedFailedArgs> UnsubscribeFailed;

        [SpecialName]
        protected virtual void raise_UnsubscribeFailed(object value0, PublishedFailedArgs value1)
        {
            EventHandler<PublishedFailedArgs> unsubscribeFailed = this.UnsubscribeFailed;
            if (unsubscribeFailed != null)
            {
                unsubscribeFailed(value0, value1);
            }
            return;
        }

        public virtual event EventHandler<EventArgs> Initialized;

        /// <summary>
        /// The only event here that carries plain EventArgs, so its handlers get no data beyond the
        /// sender.
        /// </summary>
        [SpecialName]
        protected virtual void raise_Initialized(object value0, EventArgs value1)
        {
            EventHandler<EventArgs> initialized = this.Initialized;
            if (initialized != null)
            {
                initialized(value0, value1);
            }
            return;
        }

        public virtual unsafe void Simulate()
        {
            // The native simulation step runs only while holding the lock, which keeps it from
            // overlapping with Shutdown.
            lock (this._steamApi)
            {
                if (!this._shuttingDown)
                {
                    NativeMethods.RunSimulate(SteamApiHandle.op_PointerDereference(this._steamApi));
                }
            }
        }

        public virtual unsafe int GetSubscribedItemsCount()
        {
            // Unlike Simulate and Shutdown, this and the calls below take no lock and do not check
            // _shuttingDown.
            return NativeMethods.GetSubscribedItemsCount(SteamApiHandle.op_PointerDereference(this._steamApi));
        }

        public virtual unsafe void Subscribe(ulong publishedId)
        {
            NativeMethods.Subscribe(SteamApiHandle.op_PointerDereference(this._steamApi), publishedId);
        }

        public virtual unsafe void Unsubscribe(ulong publishedId)
        {
            NativeMethods.Unsubscribe(SteamApiHandle.op_PointerDereference(this._steamApi), publishedId);
        }

        public virtual unsafe void Unpublish(ulong publishedId)
        {
            NativeMethods.Unpublish(SteamApiHandle.op_PointerDereference(this._steamApi), publishedId);
        }

        /// <summary>
        /// Calls GetNativeSteamTagList on anyTag, so anyTag must not be null; startOffset and count
        /// are passed to native code unchanged.
        /// </summary>
        public virtual unsafe void RequestWorkhopIds(uint startOffset, uint count, SteamTagListWrap anyTag)
        {
            NativeMethods.RequestWorkhopIds(SteamApiHandle.op_PointerDereference(this._steamApi), startOffset, count, anyTag.GetNativeSteamTagList());
        }

        public virtual unsafe MatchmakingServiceWrap CreateMatchmakingService()
        {
            // A null native result is returned as null rather than being wrapped, so callers must
            // check for null before using the service.
            Steam.MatchmakingService* matchmakingServicePtr = NativeMethods.CreateMatchmakingService(SteamApiHandle.op_PointerDereference(this._steamApi));
            if (matchmakingServicePtr == null)
            {
                return null;
            }
            return new MatchmakingServiceWrap(matchmakingServicePtr);
        }

        /// <summary>
        /// Wraps the pointer that the native factory returns directly in a new
        /// ServerRulesServiceWrap.
        /// </summary>
        public virtual unsafe ServerRulesServiceWrap CreateServerRulesService()
        {
            return new ServerRulesServiceWrap(NativeMethods.CreateServerRulesService(SteamApiHandle.op_PointerDereference(this._steamApi)));
        }

        public virtual unsafe bool IsSteamRunning
        {
            // MarshalAs U1 makes the bool a single byte at the native boundary, matching a
            // one-byte native bool instead of the four-byte default.
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return NativeMethods.IsSteamRunning(SteamApiHandle.op_PointerDereference(this._steamApi));
            }
        }

        public virtual unsafe bool IsSteamOnline
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return NativeMethods.IsSteamOnline(SteamApiHandle.op_PointerDereference(this._steamApi));
            }
        }

        public virtual unsafe bool IsSteamEnabled
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return NativeMethods.IsSteamEnabled(SteamApiHandle.op_PointerDereference(this._steamApi));
            }
        }

        public virtual unsafe bool IsInitialized
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // Reads one byte at a fixed offset inside the native object; any non-zero value
                // counts as true.
                return (*(((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 0xb0) != 0);
            }
        }

        /// <summary>
        /// This and the getters below simply return the field, which can be null if it was never
        /// assigned or, for SteamApps, once Shutdown has run.
        /// </summary>
        public virtual FileDownloaderWrap FileDownloader
        {
            get
            {
                return this._fileDownloader;
            }
        }

        public virtual SteamAppsWrap SteamApps
        {
            get
            {
                return this._steamApps;
            }
        }

        public virtual PublisherWrap Publisher
        {
            get
            {
                return this._publisher;
            }
        }

        public virtual ManagerConfigWrap Config
        {
            get
            {
                return this._cfg;
            }
        }

        public virtual unsafe ulong UserAccountId
        {
            get
            {
                // Reads eight bytes at a fixed offset as a signed long and reinterprets them as
                // ulong, keeping the bit pattern; for example, a stored -1 comes back as
                // 18446744073709551615.
                return (ulong) *((long*) (((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 360));
            }
        }

        public virtual IUGCDownloadMonitorWrap UGCDownloadMonitor
        {
            get
            {
                return this._ugcMonitor;
            }
        }

        public virtual SteamStatusCheckerWrap SteamStatusChecker
        {
            get
            {
                return this._steamStatusChecker;
            }
        }

        public virtual unsafe uint AppID
        {
            get
            {
                // Reads four bytes as int and casts to uint with the same bits; for example, a
                // stored -1 becomes 4294967295.
                return (uint) *((int*) (((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 332));
            }
        }

        public virtual UGCDetailClientWrap DetailClient
        {
            get
            {
                return this._detailClient;
            }
        }

        public virtual unsafe bool WasSubscribedListEverReceived
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // Like IsInitialized, this tests a single byte of native state, at a different
                // offset; any non-zero value counts as true.
                return (*(((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 0xec) != 0);
            }
        }

        public virtual AuthorNameServiceWrap AuthorNameService
        {
            get
            {
                return this._authorNameService;
            }
        }

        /// <summary>
        /// Unlike the other service getters, this one throws InvalidOperationException when the
        /// field is null rather than returning null.
        /// </summary>
        public virtual GameJoinWrap GameJoinCallback
        {
            get
            {
                GameJoinWrap wrap = this._gameJoin;
                if (wrap == null)
                {
                    throw new InvalidOperationException("SDK not initialized");
                }
                return wrap;
            }
        }

        public virtual MatchmakingServiceWrap MatchmakingService
        {
            get
            {
                return this._matchmakingService;
            }
        }

        public virtual ServerRulesManagerWrap ServerRulesService
        {
            get
            {
                return this._serverRulesService;
            }
        }

        public virtual ServerFavoritesServiceWrap ServerFavoritesService
        {
            get
            {
                return this._serverFavoritesService;
            }
        }

        /// <summary>
        /// Writes mode straight into native memory with no null check on the handle and no range
        /// check, so any int value is stored as given.
        /// </summary>
        public virtual unsafe void SetTagFilter(int mode)
        {
            *((int*) (((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 400)) = mode;
        }

        public virtual unsafe void SetRaiseAddonListChanged([MarshalAs(UnmanagedType.U1)] bool value)
        {
            // Skips the write when the handle converts to a null pointer, so calling this with no
            // native object is harmless.
            if (this._steamApi.op_Implicit() != null)
            {
                *((bool*) (((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 0x1a0)) = value;
            }
        }

        /// <summary>
        /// Same null-guarded single-byte write as SetRaiseAddonListChanged, at the next byte
        /// offset.
        /// </summary>
        public virtual unsafe void SetRaiseSubscribedItemsListChanged([MarshalAs(UnmanagedType.U1)] bool value)
        {
            if (this._steamApi.op_Implicit() != null)
            {
                *((bool*) (((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 0x1a1)) = value;
            }
        }

        /// <summary>
        /// Same pattern again, at the third consecutive byte offset.
        /// </summary>
        public virtual unsafe void SetRaisePublishedItemsListChanged([MarshalAs(UnmanagedType.U1)] bool value)
        {
            if (this._steamApi.op_Implicit() != null)
            {
                *((bool*) (((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 0x1a2)) = value;
            }
        }

        /// <summary>
        /// Reads a context pointer stored inside the native object, passes the apps interface
        /// obtained from it to _steamApps, and then sets up _gameJoin only when Steam reports
        /// online. _steamApps must still be set, which holds only before Shutdown clears it.
        /// </summary>
        private unsafe void InitServices()
        {
            _logger.Info("SteamAPIWrap::InitServices");
            SteamAPI* steamApiPtr;
            // Reinterprets the bytes at this offset as a pointer to SteamAPIContext rather than
            // reading a value, so the native layout must keep a pointer at that position.
            SteamAPIContext* context = *((SteamAPIContext**) (((byte*) SteamApiHandle.op_PointerDereference(this._steamApi)) + 372));
            this._steamApps.Init(NativeMethods.GetSteamApps(context));
            // When Steam is offline, _gameJoin is left as it was, and GameJoinCallback throws if
            // it was never set.
            if (NativeMethods.IsSteamOnline(SteamApiHandle.op_PointerDereference(this._steamApi)))
            {
                // Takes the pointer again after the online check, then passes the int at a fixed
                // offset to GameJoinWrap.Init.
                steamApiPtr = SteamApiHandle.op_PointerDereference(this._steamApi);
                this._gameJoin.Init(*((int*) (((byte*) steamApiPtr) + 264)));
            }
        }

        /// <summary>
        /// Ignores the native api pointer and raises Subscribed with this wrapper as the sender and
        /// the published id wrapped in SubscribeArgs.
        /// </summary>
        private unsafe void OnSubscribedItem(Steam.SteamAPI* api, ulong publishedId)
        {
            this.raise_Subscribed(this, new SubscribeArgs(publishedId));
        }

        /// <summary>
        /// The counterpart of OnSubscribedItem: it builds the same SubscribeArgs but raises
        /// Unsubscribed.
        /// </summary>
        private unsafe void OnUnsubscribedItem(Steam.SteamAPI* api, ulong publishedId)
        {
            this.raise_Unsubscribed(this, new SubscribeArgs(publishedId));
        }

        /// <summary>
        /// Runs InitServices synchronously on whatever thread delivers the native initialized
        /// signal.
        /// </summary>
        private unsafe void OnInitialized(Steam.SteamAPI* api)
        {
            this.InitServices();
        }

        /// <summary>
        /// Only writes an info log entry; it changes no state.
        /// </summary>
        private void OnStatusChanged(object sender, SteamStatusChangedArgs args)
        {
            _logger.Info("SteamAPIWrap::OnStatusChanged");
        }

        public void NoOp()
        {
        }

        /// <summary>
        /// The attribute lets corrupted-state exceptions, such as access violations raised from
        /// native code during a dispose, be processed in this method's handlers rather than
        /// bypassing them.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // When disposing is false, nothing is released here.
            if (disposing)
            {
                // Each nested try/finally ensures that every later Dispose still runs when an
                // earlier one throws. If more than one throws, the exception from the innermost
                // finally is the one that propagates.
                try
                {
                    ((IDisposable) this._steamApi).Dispose();
                }
                finally
                {
                    try
                    {
                        ((IDisposable) this._initialized).Dispose();
                    }
                    finally
                    {
                        try
                        {
                            ((IDisposable) this._unsubscribeItemFailed).Dispose();
                        }
                        finally
                        {
                            try
                            {
                                ((IDisposable) this._unsubscribedItem).Dispose();
                            }
                            finally
                            {
                                try
                                {
                                    ((IDisposable) this._subscribeItemFailed).Dispose();
                                }
                                finally
                                {
                                    try
                                    {
                                        ((IDisposable) this._subscribedItem).Dispose();
                                    }
                                    finally
                                    {
                                        try
                                        {
                                            ((IDisposable) this._workshopIdsAdapter).Dispose();
                                        }
                                        finally
                                        {
                                            try
                                            {
                                                ((IDisposable) this._unpublishedItem).Dispose();
                                            }
                                            finally
                                            {
                                                try
                                                {
                                                    ((IDisposable) this._publishedContentChanged).Dispose();
                                                }
                                                finally
                                                {
                                                    try
                                                    {
                                                        ((IDisposable) this._addonContentChanged).Dispose();
                                                    }
                                                    finally
                                                    {
                                                        try
                                                        {
                                                            ((IDisposable) this._subscribedContentChanged).Dispose();
                                                        }
                                                        finally
                                                        {
                                                            try
                                                            {
                                                                ((IDisposable) this._publishedContentFailed).Dispose();
                                                            }
                                                            finally
                                                            {
                                                                ((IDisposable) this._subscribedContentFailed).Dispose();
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        public void Dispose()
        {
            // Runs the full release chain, then tells the runtime not to call a finalizer for this
            // object.
            this.Dispose(true);
            GC.SuppressFinalize(this);
            return;
        }

        /// <summary>
        /// Private delegate types whose first parameter is the native SteamAPI pointer, matching
        /// how the On* handlers above take it. The second parameter varies: a list, data, id or
        /// failure releaser.
        /// </summary>
        private unsafe delegate void ContentListSignalDelegate(Steam.SteamAPI* api, ContentListReleaser* list);

        private unsafe delegate void EmptySignalDelegate(Steam.SteamAPI* api, NativeHandleStruct* data);

        private unsafe delegate void InitializedSignalDelegate(Steam.SteamAPI* api);

        /// <summary>
        /// Besides the id, this signature carries a NativeHandle pointer for a result.
        /// </summary>
        private unsafe delegate void ItemSignalDelegate(Steam.SteamAPI* api, ulong id, NativeHandle* result);

        private unsafe delegate void PublishedFailedArgsSignalDelegate(Steam.SteamAPI* api, PublishedFailedReleaser* failed);

        private unsafe delegate void PublishedIdSignalDelegate(Steam.SteamAPI* api, ulong id);

        /// <summary>
        /// The name keeps the same spelling as the WorkshopIdsRecieved event, and the delegate
        /// carries a pointer to native ids.
        /// </summary>
        private unsafe delegate void WorkshopIdsRecievedDelegate(Steam.SteamAPI* api, NativeIdsReleaser* ids);
    }
}
