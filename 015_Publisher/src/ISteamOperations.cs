/*
 * Contract for Steam operations other than publishing: initialization and online status, the
 * user's account id and nickname, tags, the published content list, preview image downloads,
 * storage quota and shutdown. It also raises events for initialization, file copies,
 * published-list changes and unpublished items.
 */
using System;
using System.Collections.Generic;
using SteamLayerWrap;
using Utils;

namespace Publisher
{
    public interface ISteamOperations
    {
        bool IsSteamInitialized { get; }
        bool IsSteamOnline { get; }
        bool CheckOnlineStatus();
        UInt64 UserAccountId { get; }
        string NickName { get; }
        string CachedNickName { get; }
        void SetSynchronizationContext();
        event EventHandler<SteamInitializedEventArgs> SteamInitialized;
        void InitSteam();
        event EventHandler<FileDownloadAndCopyArg> FileCopyComplete;
        event EventHandler<ContentListChangedArgs> PublishedListChanged;
        event EventHandler<UnpublishedArgs> ItemUnpublished;
        /// <summary>
        /// Both the destination base and the list of cache items are marked NotNull.
        /// </summary>
        void DownloadPreviewImages([NotNull] string destinationBase, [NotNull] IEnumerable<IPreviewImageCacheItemCore> list);
        ISet<string> GetTags();
        IList<SteamFileInfoWrap> GetPublishedContentList();
        void Shutdown();
        StorageQuotaInfo GetStorageQuota();
    }
}
