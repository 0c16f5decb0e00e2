// Stand-in for the Steam client and native API behind 020_SteamLayerWrap (decompiled C++/CLI that
// cannot be built here): the managed API of the 020 classes that 015_Publisher calls, working on the
// plain folder of WorkshopStore. Every result arrives later as an event, raised from Simulate, which
// 015's SteamAPIRunner calls on its own thread; never inside the call that asked for it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using UtilsCLI;

namespace SteamLayerWrap
{
    public enum InitResult
    {
        Online,
        Offline,
        SteamNotRunning,
        Failed,
        Exception,
    }

    public class PublishedVisibility
    {
        public static int Public { get { return 0; } }
        public static int FriendsOnly { get { return 1; } }
        public static int Private { get { return 2; } }
    }

    public class RequestIdentityWrap
    {
        public ulong ID { get; set; }
    }

    public class SteamFileInfoWrap
    {
        public ulong PublishedId { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public List<string> Tags { get; set; }
        public int Visibility { get; set; }
        public ulong AuthorId { get; set; }
        /// <summary>
        /// The author's name (014's dependency list); the store knows only the signed-in user's.
        /// </summary>
        public string Author { get; set; }
        public ulong FileSize { get; set; }
        /// <summary>
        /// The handle of the item's preview image (previews/handle); 0 when it has none.
        /// </summary>
        public ulong PrevfileHandle { get; set; }
    }

    public class AuthorNameServiceWrap
    {
    }

    public class ParamFileParseException : Exception
    {
        public ParamFileParseException(string message) : base(message)
        {
        }
    }

    public partial class LoggingService
    {
        // The native layer's logger: there is no native layer here, so there is nothing to start.
        private static void InitSteamLayerLogger()
        {
        }
    }

    /// <summary>
    /// The tag configuration (config.bin): one "Category=Tag,Tag" line per category.
    /// </summary>
    public class ManagerConfigWrap
    {
        private readonly Dictionary<string, List<string>> _tags = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);

        public void Load(string path)
        {
            foreach (var line in File.ReadAllLines(path).Where(l => l.Trim().Length > 0))
            {
                var i = line.IndexOf('=');
                if (i <= 0) throw new ParamFileParseException(string.Format("{0}: not a Category=Tag,Tag line: {1}", path, line));
                _tags[line.Substring(0, i).Trim()] = line.Substring(i + 1).Split(',').Select(t => t.Trim()).Where(t => t.Length > 0).ToList();
            }
        }

        public List<string> GetAllTags()
        {
            return _tags.Values.SelectMany(t => t).Distinct().ToList();
        }

        public List<string> GetTagsTitles(string category)
        {
            return _tags.TryGetValue(category, out var tags) ? tags : new List<string>();
        }
    }

    /// <summary>
    /// Results waiting for Simulate. Like answers from the Steam servers, each is due only some
    /// time after its request, so a caller always gets to store what its call returned first.
    /// </summary>
    internal class CallbackQueue
    {
        private static readonly TimeSpan Latency = TimeSpan.FromMilliseconds(50);
        private readonly Queue<KeyValuePair<DateTime, Action>> _pending = new Queue<KeyValuePair<DateTime, Action>>();

        public void Post(Action callback)
        {
            lock (_pending) _pending.Enqueue(new KeyValuePair<DateTime, Action>(DateTime.UtcNow + Latency, callback));
        }

        public void RunAll()
        {
            var due = new List<Action>();
            lock (_pending)
            {
                while (_pending.Count > 0 && _pending.Peek().Key <= DateTime.UtcNow) due.Add(_pending.Dequeue().Value);
            }
            foreach (var callback in due) callback();
        }
    }

    public interface ISteamAPIWrap
    {
        InitResult Init(ManagerConfigWrap cfg);
        void Shutdown();
        void Simulate();
        event EventHandler<ContentListChangedArgs> PublishedListChanged;
        event EventHandler<UnpublishedArgs> Unpublished;
        List<SteamFileInfoWrap> GetPublishedContentList();
        void Unpublish(ulong publishedId);
        bool IsSteamOnline { get; }
        FileDownloaderWrap FileDownloader { get; }
        PublisherWrap Publisher { get; }
        UGCDetailClientWrap DetailClient { get; }
        AuthorNameServiceWrap AuthorNameService { get; }
        void GetRemoteStorageQuota(out ulong total, out ulong available);
        ulong UserAccountId { get; }
        string UserNickName { get; }
    }

    public class SteamAPIWrap : ISteamAPIWrap
    {
        private readonly WorkshopStore _store = new WorkshopStore();
        private readonly CallbackQueue _callbacks = new CallbackQueue();
        private bool _initialized;
        private ulong _eventIndex;

        public SteamAPIWrap()
        {
            Publisher = new PublisherWrap(_store, _callbacks, this);
            DetailClient = new UGCDetailClientWrap(_store, _callbacks);
            FileDownloader = new FileDownloaderWrap(_store, _callbacks);
            AuthorNameService = new AuthorNameServiceWrap();
        }

        public event EventHandler<ContentListChangedArgs> PublishedListChanged;
        public event EventHandler<UnpublishedArgs> Unpublished;

        public FileDownloaderWrap FileDownloader { get; private set; }
        public PublisherWrap Publisher { get; private set; }
        public UGCDetailClientWrap DetailClient { get; private set; }
        public AuthorNameServiceWrap AuthorNameService { get; private set; }

        public InitResult Init(ManagerConfigWrap cfg)
        {
            if (cfg == null) return InitResult.Failed;
            if (!_store.IsRunning) return InitResult.SteamNotRunning;
            _initialized = true;
            return InitResult.Online;
        }

        public void Shutdown()
        {
            _initialized = false;
        }

        public void Simulate()
        {
            _callbacks.RunAll();
        }

        public bool IsSteamOnline { get { return _initialized && _store.IsRunning; } }
        public ulong UserAccountId { get { return ulong.Parse(_store.Account()["id"]); } }
        public string UserNickName { get { return _store.Account()["name"]; } }

        public List<SteamFileInfoWrap> GetPublishedContentList()
        {
            return _store.Ids().Select(id => Info(_store, id)).Where(i => i.AuthorId == UserAccountId).ToList();
        }

        public void Unpublish(ulong publishedId)
        {
            _callbacks.Post(() =>
            {
                if (!_store.Exists(publishedId)) return;
                var title = Info(_store, publishedId).Title;
                _store.Delete(publishedId);
                Unpublished?.Invoke(this, new UnpublishedArgs(publishedId, title));
                ListChanged(new List<ulong>(), new List<ulong>());
            });
        }

        /// <summary>
        /// This stub computes both figures from the local drive. Available is the drive's free
        /// space, and total is that plus the content size of every item in the store. Steam's
        /// remote storage quota is different: it reports the user's Steam Cloud allowance and what
        /// is left of it.
        /// </summary>
        public void GetRemoteStorageQuota(out ulong total, out ulong available)
        {
            available = (ulong)new DriveInfo(Path.GetPathRoot(Path.GetFullPath(_store.Root))).AvailableFreeSpace;
            total = available + _store.Ids().Aggregate(0ul, (sum, id) => sum + _store.ContentSize(id));
        }

        internal void ListChanged(List<ulong> updated, List<ulong> added)
        {
            PublishedListChanged?.Invoke(this, new ContentListChangedArgs(GetPublishedContentList(), updated, added, ++_eventIndex));
        }

        internal static SteamFileInfoWrap Info(WorkshopStore store, ulong id)
        {
            var values = store.Read(id);
            string value;
            return new SteamFileInfoWrap
            {
                PublishedId = id,
                Title = values.TryGetValue("title", out value) ? value : "",
                Description = values.TryGetValue("description", out value) ? value : "",
                Tags = values.TryGetValue("tags", out value) ? value.Split(',').Select(t => t.Trim()).Where(t => t.Length > 0).ToList() : new List<string>(),
                Visibility = values.TryGetValue("visibility", out value) ? int.Parse(value) : PublishedVisibility.Public,
                AuthorId = values.TryGetValue("author", out value) ? ulong.Parse(value) : 0,
                Author = values.TryGetValue("author", out value) && value == store.Account()["id"] ? store.Account()["name"] : null,
                FileSize = store.ContentSize(id),
                PrevfileHandle = values.TryGetValue("preview", out value) ? ulong.Parse(value) : 0,
            };
        }
    }

    public class PublisherWrap
    {
        private const int EResultFail = 2, EResultFileNotFound = 9, EResultAccessDenied = 15;
        private readonly WorkshopStore _store;
        private readonly CallbackQueue _callbacks;
        private readonly SteamAPIWrap _api;

        internal PublisherWrap(WorkshopStore store, CallbackQueue callbacks, SteamAPIWrap api)
        {
            _store = store;
            _callbacks = callbacks;
            _api = api;
        }

        public event EventHandler<PublisherProgressEventArgs> OnProgressChanged;
        public event EventHandler<PublisherCompleteEventArgs> OnPublishComplete;
        public event EventHandler<PublisherFailEventArgs> OnPublishFail;
        public event EventHandler<CreateItemOnlyCompleteEventArgs> OnCreateItemComplete;
        public event EventHandler<CreateItemOnlyFailedEventArgs> OnCreateItemFailed;

        public void CreateItem()
        {
            _callbacks.Post(() =>
            {
                if (!_store.IsRunning)
                {
                    OnCreateItemFailed?.Invoke(this, new CreateItemOnlyFailedEventArgs { ErrorCode = 1, SteamErrorCode = EResultFail, ErrorMessage = "Steam is not running.", IsNewItem = true });
                    return;
                }
                var id = _store.NewId();
                _store.Write(id, new Dictionary<string, string> { { "author", _api.UserAccountId.ToString() } });
                OnCreateItemComplete?.Invoke(this, new CreateItemOnlyCompleteEventArgs(id) { IsNewItem = true });
                _api.ListChanged(new List<ulong>(), new List<ulong> { id });
            });
        }

        /// <summary>
        /// Creates a new item from the descriptor.
        /// </summary>
        public void Publish(PublishDesc desc)
        {
            _callbacks.Post(() =>
            {
                var id = _store.NewId();
                _store.Write(id, new Dictionary<string, string> { { "author", _api.UserAccountId.ToString() } });
                Upload(desc, id, true, false, true);
            });
        }

        /// <summary>
        /// Title, description, tags, visibility and content of the descriptor replace the item's.
        /// </summary>
        public void Update(PublishDesc desc, ulong publishedId)
        {
            _callbacks.Post(() => Upload(desc, publishedId, true, false, false));
        }

        /// <summary>
        /// Content and change note only; the descriptor's tags are added to the item's.
        /// </summary>
        public void UpdateContentOnly(PublishDesc desc, ulong publishedId)
        {
            _callbacks.Post(() => Upload(desc, publishedId, false, false, false));
        }

        /// <summary>
        /// As Update, for an item of another author that the user contributes to.
        /// </summary>
        public void UpdateContributorItem(PublishDesc desc, ulong publishedId)
        {
            _callbacks.Post(() => Upload(desc, publishedId, true, true, false));
        }

        private void Upload(PublishDesc desc, ulong id, bool metadata, bool contributor, bool isNew)
        {
            string error = null;
            var code = EResultFileNotFound;
            if (!_store.Exists(id)) error = string.Format("Workshop item {0} does not exist.", id);
            else if (!Directory.Exists(desc.ContentPath)) error = string.Format("Content folder '{0}' does not exist.", desc.ContentPath);
            else if (!contributor && SteamAPIWrap.Info(_store, id).AuthorId != _api.UserAccountId)
            {
                error = string.Format("Workshop item {0} belongs to another user.", id);
                code = EResultAccessDenied;
            }
            if (error != null)
            {
                OnPublishFail?.Invoke(this, new PublisherFailEventArgs { PublishedId = id, IsNewItem = isNew, ErrorCode = 1, SteamErrorCode = code, ErrorMessage = error });
                return;
            }

            OnProgressChanged?.Invoke(this, new PublisherProgressEventArgs(0));
            var values = _store.Read(id);
            var tags = metadata ? desc.Tags : SteamAPIWrap.Info(_store, id).Tags.Union(desc.Tags).ToList();
            values["tags"] = string.Join(",", tags);
            if (metadata)
            {
                values["title"] = desc.Name ?? "";
                values["description"] = desc.Desc ?? "";
                values["visibility"] = desc.Visibility.ToString();
            }
            if (!string.IsNullOrEmpty(desc.PrevFile) && File.Exists(desc.PrevFile))
            {
                // Each uploaded preview gets a handle of its own, as a new file would.
                var handle = (ulong)DateTime.UtcNow.Ticks;
                Directory.CreateDirectory(Path.Combine(_store.Root, "previews"));
                File.Copy(desc.PrevFile, Path.Combine(_store.Root, "previews", handle.ToString()), true);
                values["preview"] = handle.ToString();
            }
            _store.Write(id, values);
            _store.Upload(id, desc.ContentPath, desc.ChangeNotes);
            OnProgressChanged?.Invoke(this, new PublisherProgressEventArgs(100));
            OnPublishComplete?.Invoke(this, new PublisherCompleteEventArgs(SteamAPIWrap.Info(_store, id)));
            _api.ListChanged(isNew ? new List<ulong>() : new List<ulong> { id }, isNew ? new List<ulong> { id } : new List<ulong>());
        }
    }

    public class UGCDetailClientWrap
    {
        private readonly WorkshopStore _store;
        private readonly CallbackQueue _callbacks;
        private long _lastRequest;

        internal UGCDetailClientWrap(WorkshopStore store, CallbackQueue callbacks)
        {
            _store = store;
            _callbacks = callbacks;
        }

        public event EventHandler<UGCDetailsArgs> DetailsReceived;
        public event EventHandler<QueryFailedEventArgs> DetailsFailed;

        /// <summary>
        /// Details of the items that exist; the query fails when none of them does. The four
        /// switches choose extra data that this folder does not hold.
        /// </summary>
        public RequestIdentityWrap RequestUGCDetails(ICollection<ulong> ids, bool longDescription, bool metadata, bool keyValueTags, bool children)
        {
            var request = new RequestIdentityWrap { ID = (ulong)Interlocked.Increment(ref _lastRequest) };
            var wanted = ids.ToList();
            _callbacks.Post(() =>
            {
                var found = wanted.Where(_store.Exists).Select(id => SteamAPIWrap.Info(_store, id)).ToList();
                if (found.Count == 0)
                {
                    DetailsFailed?.Invoke(this, new PublishedFailedArgs { ErrorCode = 1, SteamErrorCode = 9, ErrorMessage = "No such workshop item: " + string.Join(", ", wanted) });
                    return;
                }
                DetailsReceived?.Invoke(this, new UGCDetailsArgs(request, found));
            });
            return request;
        }
    }

    public class FileDownloaderWrap
    {
        private readonly WorkshopStore _store;
        private readonly CallbackQueue _callbacks;

        internal FileDownloaderWrap(WorkshopStore store, CallbackQueue callbacks)
        {
            _store = store;
            _callbacks = callbacks;
        }

        public event EventHandler<FileDownloadAndCopyArg> CopyComplete;
        public event EventHandler<FileDownloadAndCopyArg> CopyFailed;

        /// <summary>
        /// Copies the preview file with this handle (previews/handle) to the destination.
        /// </summary>
        public void StartDownload(ulong handle, ulong publishedId, string destination)
        {
            _callbacks.Post(() =>
            {
                var source = Path.Combine(_store.Root, "previews", handle.ToString());
                var arg = new FileDownloadAndCopyArg { FileHandle = handle, PublishedId = publishedId, Filename = source, Destination = destination };
                if (!File.Exists(source))
                {
                    CopyFailed?.Invoke(this, arg);
                    return;
                }
                arg.FileSize = (int)new FileInfo(source).Length;
                File.Copy(source, destination, true);
                CopyComplete?.Invoke(this, arg);
            });
        }
    }
}
