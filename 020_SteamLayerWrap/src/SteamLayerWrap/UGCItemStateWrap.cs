/*
 * Takes a snapshot of a native UGCItemState at construction: the published id and six status
 * flags. Later changes to the native state are not seen, and the setters change only this copy.
 */
using Steam.Query;
using Utils;

namespace SteamLayerWrap
{
	public class UGCItemStateWrap
	{
		private ulong _publishedId;
		private bool _isInstalled;
		private bool _isQueued;
		private bool _isDownloading;
		private bool _isLegacyItem;
		private bool _isTrackedByClient;
		private bool _isUpdateNeeded;
		public unsafe UGCItemStateWrap(UGCItemState* native)
		{
			// Reads the first eight bytes of the native struct as the published id, so this relies
			// on that id sitting at offset zero of UGCItemState.
			_publishedId = *(ulong*)native;
			// Each native query returns a number, and any non-zero value counts as true.
			_isQueued = (native->IsQueued() != 0);
			_isDownloading = (native->IsDownloading() != 0);
			_isInstalled = (native->IsInstalled() != 0);
			_isLegacyItem = (native->IsLegacyItem() != 0);
			_isTrackedByClient = (native->IsTrackedByClient() != 0);
			_isUpdateNeeded = (native->IsUpdateNeeded() != 0);
		}

		public ulong PublishedId
		{
			get
			{
				return _publishedId;
			}
			set
			{
				_publishedId = value;
			}
		}

		public bool IsInstalled
		{
			get
			{
				return _isInstalled;
			}
			set
			{
				_isInstalled = value;
			}
		}

		public bool IsQueued
		{
			get
			{
				return _isQueued;
			}
			set
			{
				_isQueued = value;
			}
		}

		public bool IsDownloading
		{
			get
			{
				return _isDownloading;
			}
			set
			{
				_isDownloading = value;
			}
		}

		public bool IsLegacyItem
		{
			get
			{
				return _isLegacyItem;
			}
			set
			{
				_isLegacyItem = value;
			}
		}

		public bool IsTrackedByClient
		{
			get
			{
				return _isTrackedByClient;
			}
			set
			{
				_isTrackedByClient = value;
			}
		}

		public bool IsUpdateNeeded
		{
			get
			{
				return _isUpdateNeeded;
			}
			set
			{
				_isUpdateNeeded = value;
			}
		}
	}

}
