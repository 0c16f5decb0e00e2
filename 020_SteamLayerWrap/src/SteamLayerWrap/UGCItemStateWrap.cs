/*
 * Managed snapshot of a native item state: the published id and six status flags, all read once in
 * the constructor and settable afterward.
 */
using Steam.Query;
using Utils;

namespace SteamLayerWrap
{
	public class UGCItemStateWrap
	{
		private ulong dvm;
		private bool dvn;
		private bool dvo;
		private bool dvp;
		private bool dvq;
		private bool dvr;
		private bool dvs;
		public unsafe UGCItemStateWrap(UGCItemState* native)
		{
			// Reads the first eight bytes of the native state as the published id.
			dvm = *(ulong*)native;
			// Each native query returns an integer, and any nonzero value becomes true, so 2 also
			// reads as true.
			dvo = (native->IsQueued() != 0);
			dvp = (native->IsDownloading() != 0);
			dvn = (native->IsInstalled() != 0);
			dvq = (native->IsLegacyItem() != 0);
			dvr = (native->IsTrackedByClient() != 0);
			dvs = (native->IsUpdateNeeded() != 0);
		}

		public ulong PublishedId
		{
			get
			{
				return dvm;
			}
			set
			{
				dvm = value;
			}
		}

		public bool IsInstalled
		{
			get
			{
				return dvn;
			}
			set
			{
				dvn = value;
			}
		}

		public bool IsQueued
		{
			get
			{
				return dvo;
			}
			set
			{
				dvo = value;
			}
		}

		public bool IsDownloading
		{
			get
			{
				return dvp;
			}
			set
			{
				dvp = value;
			}
		}

		public bool IsLegacyItem
		{
			get
			{
				return dvq;
			}
			set
			{
				dvq = value;
			}
		}

		public bool IsTrackedByClient
		{
			get
			{
				return dvr;
			}
			set
			{
				dvr = value;
			}
		}

		public bool IsUpdateNeeded
		{
			get
			{
				return dvs;
			}
			set
			{
				dvs = value;
			}
		}
	}

}
