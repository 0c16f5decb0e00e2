/*
 * Event data naming, by published id, the item whose download finished; the constructor sets the
 * id.
 */
using System;

namespace SteamLayerWrap
{
	public class UGCDownloadItemCompleteArgs : EventArgs
	{
		private ulong _publishedId;
		public UGCDownloadItemCompleteArgs(ulong publishedId)
		{
			PublishedId = publishedId;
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
	}
}
