/*
 * Declares the managed contract over a native Steam layer: a flags enum for a set of content
 * packs, the main API interface, a download-monitor interface bound to a native pointer, and the
 * result codes of initialisation. The main interface groups startup and shutdown, content-list and
 * subscription events, list queries, and accessors for downloader, publisher, matchmaking and
 * server services. The interfaces carry only signatures, so when events fire and how lists are
 * filled is left to their implementers. Several bool parameters and getters carry MarshalAs U1, so
 * across the interop boundary they travel as one byte rather than the default four-byte BOOL.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

using UtilsCLI;

using HRESULT = System.Int32;
using AppId_t = System.UInt32;

namespace SteamLayerWrap
{
    /// <summary>
    /// Each member is a distinct single bit, so several can be or-ed into one int; EKart | EHeli
    /// gives 0x5, and masking with &amp; tests whether a member is in the set.
    /// </summary>
    [Flags]
    public enum DLC
    {
        EKart = 0x1,
        EMarksmen = 0x2,
        EHeli = 0x4,
        EZeus = 0x8,
        EExpansion = 0x10,
        EJets = 0x20,
        EOrange = 0x40,
        EArgo = 0x80,
        ETacOps = 0x100,
        ETanks = 0x200
    }

	public interface ISteamAPIWrap
	{
		/// <summary>
		/// Two overloads: one takes the tag lists and creator app ids as separate arrays, the other
		/// takes them bundled in a ManagerConfigWrap.
		/// </summary>
		InitResult Init(string[] allTags, string[] modTags, int[] creatorAppIds, [MarshalAs(UnmanagedType.U1)] bool allowUnknownTags);
        InitResult Init(ManagerConfigWrap cfg);

		void Shutdown();

		event EventHandler<ContentListChangedArgs> PublishedListChanged;
		event EventHandler<ContentListChangedArgs> SubscribedListChanged;
		event EventHandler<ContentListChangedArgs> AddonListChanged;
		event EventHandler<UnpublishedArgs> Unpublished;
		event EventHandler<QueryFailedEventArgs> SubscribedListFailed; 

		event EventHandler<WorkshopIdsArgs> WorkshopIdsRecieved;

		event EventHandler<SubscribeArgs> Subscribed;
		event EventHandler<PublishedFailedArgs> SubscribeFailed;

		event EventHandler<SubscribeArgs> Unsubscribed;
		event EventHandler<PublishedFailedArgs> UnsubscribeFailed;

		void Simulate();

		List<SteamFileInfoWrap> GetPublishedContentList();
		/// <summary>
		/// The overload with anyTags narrows the subscribed list by a tag list; the parameterless
		/// one applies no tag argument.
		/// </summary>
		List<SteamFileInfoWrap> GetSubscribedContentList(SteamTagListWrap anyTags);
		List<SteamFileInfoWrap> GetSubscribedContentList();
		List<SteamFileInfoWrap> GetAddonContentList();

        int GetSubscribedItemsCount();
        List<UInt64> GetSubscribedItems();

		// Server list stuff
		MatchmakingServiceWrap CreateMatchmakingService();
        ServerRulesServiceWrap CreateServerRulesService();

		void LoadContentLists(String dir);
		void SaveContentLists(String dir);

		void Subscribe(UInt64 publishedId);
		void Unsubscribe(UInt64 publishedId);
		void Unpublish(UInt64 publishedId);

		/// <summary>
		/// Returns nothing and has no out parameter, so any ids it yields must come back through
		/// another channel such as the WorkshopIdsRecieved event; startOffset and count select a
		/// page.
		/// </summary>
		void RequestWorkhopIds(UInt32 startOffset, UInt32 count, SteamTagListWrap anyTag);

		bool IsSteamRunning { [return: MarshalAs(UnmanagedType.U1)] get; }
		bool IsSteamOnline { [return: MarshalAs(UnmanagedType.U1)] get; }
        bool IsSteamEnabled { [return: MarshalAs(UnmanagedType.U1)] get; }
        bool IsInitialized { [return: MarshalAs(UnmanagedType.U1)] get; }

		FileDownloaderWrap FileDownloader { get; }

		SteamAppsWrap SteamApps { get; }
		PublisherWrap Publisher { get; }
		ManagerConfigWrap Config { get; }

		void GetRemoteStorageQuota(out int total, out int available);

		UInt64 UserAccountId { get; }
		String UserNickName { get; }

		SteamStatusCheckerWrap SteamStatusChecker { get; }

		uint AppID { get; }
        GameJoinWrap GameJoinCallback { get; }
        IUGCDownloadMonitorWrap UGCDownloadMonitor { get; }
        UGCDetailClientWrap DetailClient { get; }
        AuthorNameServiceWrap AuthorNameService { get; }

        MatchmakingServiceWrap MatchmakingService { get; }
        ServerRulesManagerWrap ServerRulesService { get; }
        ServerFavoritesServiceWrap ServerFavoritesService { get; }

        /// <summary>
        /// The three SetRaise toggles pair by name with the AddonListChanged, SubscribedListChanged
        /// and PublishedListChanged events.
        /// </summary>
        void SetTagFilter(int mode);
        void SetRaiseAddonListChanged([MarshalAs(UnmanagedType.U1)] bool value);
        void SetRaiseSubscribedItemsListChanged([MarshalAs(UnmanagedType.U1)] bool value);
        void SetRaisePublishedItemsListChanged([MarshalAs(UnmanagedType.U1)] bool value);
	}

    /// <summary>
    /// Marked unsafe because Init takes a raw pointer to the native monitor object.
    /// </summary>
    public unsafe interface IUGCDownloadMonitorWrap
    {
        void Init(Steam.IUGCDownloadMonitor* native);

        event EventHandler<UGCDownloadStartedArgs> DownloadStarted;
        event EventHandler<UGCDownloadCompleteArgsWrap> DownloadComplete;
        event EventHandler<UGCDownloadItemCompleteArgs> DownloadItemComplete;
        event EventHandler<UGCDownloadFailedArgs> DownloadFailed;
        event EventHandler<UGCDownloadProgressArgs> DownloadProgressChanged;
        event EventHandler<UGCItemStatusChangedEventArgs> ItemStatusChanged;

        UGCItemStateWrap GetItemState(UInt64 publishedId);
        UGCItemStateWrap GetItemStateDirect(UInt64 publishedId);
        [return: MarshalAs(UnmanagedType.U1)]
        bool RequestItemDownload(UInt64 id, [MarshalAs(UnmanagedType.U1)] bool highPriority);
        UGCInstallInfoWrap GetItemInstallInfo(UInt64 id);
        DownloadProgressWrap GetDownloadInfo(UInt64 id);
        
        [return: MarshalAs(UnmanagedType.U1)]
        bool IsMonitored(UInt64 id);
    }

    /// <summary>
    /// APIInitFailed is zero, so default(InitResult) or an unassigned field reads as a failure.
    /// </summary>
    public enum InitResult
    {
		APIInitFailed				= 0,
		Online						= 1,
        Offline						= 2,
        AlreadyInitialized			= 3,
        Disabled					= 4,
        SteamNotRunning				= 5,
        ContextCreationFailed		= 6
    }
}
