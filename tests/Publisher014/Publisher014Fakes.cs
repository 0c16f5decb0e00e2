using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Publisher;
using Publisher.Steam;
using Publisher.ViewModels;
using Publisher.Windows;
using SteamLayerWrap;

namespace Tests.Publisher014
{
    /// <summary>
    /// Steam as the publisher's view models see it: a start-up result, a list of items, a quota,
    /// and uploads that record the descriptor and the files of the uploaded copy.
    /// </summary>
    internal class Publisher014Steam : ISteamFacade
    {
        public SteamInitStatus InitStatus = SteamInitStatus.Success;
        public List<SteamFileInfoWrap> Items = new List<SteamFileInfoWrap>();
        public StorageQuotaInfo Quota = new StorageQuotaInfo { Total = 100UL << 20, Free = 60UL << 20 };
        public PublishDesc Uploaded;
        public List<string> UploadedFiles = new List<string>();
        public ulong NextId = 500;

        public event EventHandler<SteamInitializedEventArgs> SteamInitialized;
        public event EventHandler<ContentListChangedArgs> PublishedListChanged;
        public event EventHandler<PublisherCompleteEventArgs> PublishCompleted { add { } remove { } }
        public event EventHandler<PublisherFailEventArgs> PublishFailed { add { } remove { } }
        public event EventHandler<PublisherProgressEventArgs> PublishProgress { add { } remove { } }
        public event EventHandler<PublisherCreateItemCompletedEventArgs> PublisherCreateItemCompleted { add { } remove { } }
        public event EventHandler<PublisherCreateItemFailedEventArgs> PublisherCreateItemFailed { add { } remove { } }
        public event EventHandler<FileDownloadAndCopyArg> FileCopyComplete { add { } remove { } }
        public event EventHandler<UnpublishedArgs> ItemUnpublished { add { } remove { } }
        public event EventHandler<UGCDetailsArgs> UgcDetailsReceived { add { } remove { } }
        public event EventHandler<PublishedFailedArgs> UgcDetailsFailed { add { } remove { } }

        public bool IsSteamInitialized { get; private set; }
        public bool IsSteamOnline { get { return IsSteamInitialized; } }
        public ulong UserAccountId { get { return 7; } }
        public string NickName { get { return "tester"; } }
        public string CachedNickName { get { return NickName; } }
        public AuthorNameServiceWrap AuthorNameService { get { return null; } }

        public void InitSteam()
        {
            IsSteamInitialized = InitStatus == SteamInitStatus.Success;
            SteamInitialized?.Invoke(this, new SteamInitializedEventArgs(InitStatus));
        }

        public void RaiseListChanged(params ulong[] added)
        {
            PublishedListChanged?.Invoke(this, new ContentListChangedArgs(Items.ToList(), new List<ulong>(), added.ToList(), 1));
        }

        public Task<ulong> CreateItemAsync()
        {
            return Task.FromResult(NextId);
        }

        public Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress, bool contentOnly, bool contributorItem)
        {
            Uploaded = descriptor;
            UploadedFiles = Directory.GetFiles(descriptor.ContentPath, "*", SearchOption.AllDirectories)
                .Select(f => f.Substring(descriptor.ContentPath.Length + 1).Replace('\\', '/')).OrderBy(f => f).ToList();
            return Task.FromResult(0);
        }

        public Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress) { return UpdateAsync(descriptor, progress, false, false); }
        public IList<SteamFileInfoWrap> GetPublishedContentList() { return Items.ToList(); }
        public StorageQuotaInfo GetStorageQuota() { return Quota; }
        public void Shutdown() { IsSteamInitialized = false; }
        public void SetSynchronizationContext() { }
        public bool CheckOnlineStatus() { return IsSteamOnline; }
        public ISet<string> GetTags() { return new HashSet<string>(); }
        public void CancelPublishing() { }
        public bool IsPublishing() { return false; }
        public void Publish(PublishDesc descriptor) { throw new NotSupportedException(); }
        public void UpdateOrPublish(PublishDesc descriptor) { throw new NotSupportedException(); }
        public void Update(PublishDesc descriptor) { throw new NotSupportedException(); }
        public void UnpublishById(ulong publishedId) { throw new NotSupportedException(); }
        public void CreateItem() { throw new NotSupportedException(); }
        public void DownloadPreviewImages(string destinationBase, IEnumerable<IPreviewImageCacheItemCore> list) { throw new NotSupportedException(); }
        public RequestIdentityWrap RequestDetails(ICollection<ulong> collection) { throw new NotSupportedException(); }
        public RequestIdentityWrap RequestDetails(ulong id) { throw new NotSupportedException(); }
    }

    /// <summary>
    /// Records each message, window and page the view model opens, answers questions with Answer,
    /// and publishes as the progress window does: through PublishingWorker, into a temporary folder.
    /// Publishing records the facade's IsPublishing, which the window's close question reads, at each
    /// progress report and after the upload.
    /// </summary>
    internal class Publisher014Ui : IPublisherUi, IPublishProgressReporter
    {
        public readonly List<string> Shown = new List<string>();
        public bool Answer = true;
        public List<IModContentProcessor> Processors;
        public string TempDir;
        public ulong CompletedId;
        public Action AfterUpload;
        public readonly List<bool> Publishing = new List<bool>();
        private ISteamFacade _steam;

        public bool ShowMessage(string templateKey, params object[] args)
        {
            Shown.Add(templateKey);
            return Answer;
        }

        public bool ShowText(string textKey, string captionKey, bool askYesNo)
        {
            Shown.Add(textKey);
            return Answer;
        }

        public bool ShowPublishWindow(ISteamFacade steam, WorkshopItemViewModel item, IEnumerable<IModContentProcessor> processors)
        {
            Shown.Add("PublishWindow");
            _steam = steam;
            Processors = processors.ToList();
            var upload = new PublishingWorker(Processors, item, null, steam, new MaliciousFilesChecker(), this, TempDir).PublishWorkshopItemAsync();
            (SynchronizationContext.Current as UiThread)?.Pump(() => upload.IsCompleted);
            upload.Wait();
            Publishing.Add(steam.IsPublishing());
            AfterUpload?.Invoke();
            item.Changed = false;
            return true;
        }

        public void OpenWebPage(string url) { Shown.Add(url); }
        public string SelectFolder(string titleKey, string initialFolder) { return null; }
        public string SelectImageFile(string titleKey) { return null; }
        public bool ShowTagsWindow(TagsViewModel tags) { return false; }
        public void ShowOptionsWindow() { }
        public void ShowInfoWindow(InfoWindowMode mode) { }

        public void SetState(PublishState state) { }
        public void SetState(PublishState state, object param) { }
        public void SetProgress(int progress) { Publishing.Add(_steam.IsPublishing()); }
        public void SetCompleted(ulong publishedId) { CompletedId = publishedId; }
        public void ReportCleanupError(Exception exception) { throw exception; }
    }

    /// <summary>
    /// A user interface thread as WPF's dispatcher runs it: Post queues the action for the thread,
    /// Send queues it and waits for it (on the thread itself it runs at once), and a modal window
    /// keeps running the queue until it closes (Pump).
    /// </summary>
    internal class UiThread : SynchronizationContext
    {
        private readonly BlockingCollection<Action> _queue = new BlockingCollection<Action>();
        private readonly Thread _thread;

        public UiThread()
        {
            _thread = new Thread(() => { SetSynchronizationContext(this); Pump(() => false); }) { IsBackground = true };
            _thread.Start();
        }

        public override void Post(SendOrPostCallback d, object state) { _queue.Add(() => d(state)); }

        public override void Send(SendOrPostCallback d, object state)
        {
            if (Thread.CurrentThread == _thread) d(state);
            else Run(() => d(state), Timeout.InfiniteTimeSpan);
        }

        public void Pump(Func<bool> done)
        {
            while (!done()) if (_queue.TryTake(out var action, 10)) action();
        }

        /// <summary>Runs the action on the thread; false when it has not ended within the time.</summary>
        public bool Run(Action action, TimeSpan timeout)
        {
            Exception error = null;
            var ended = new ManualResetEventSlim();
            _queue.Add(() => { try { action(); } catch (Exception e) { error = e; } ended.Set(); });
            if (!ended.Wait(timeout)) return false;
            if (error != null) throw new AggregateException(error);
            return true;
        }

        /// <summary>Waits until the condition, read on the thread, holds; false after the time.</summary>
        public bool WaitFor(Func<bool> condition, TimeSpan timeout)
        {
            var met = false;
            for (var end = DateTime.UtcNow + timeout; !met && DateTime.UtcNow < end; Thread.Sleep(20)) Run(() => met = condition(), timeout);
            return met;
        }
    }
}
