/*
 * Event data naming, by published id, the item whose download has started.
 */
using System;

namespace SteamLayerWrap
{
	public class UGCDownloadStartedArgs : EventArgs
	{
		private ulong _publishedId;
		public UGCDownloadStartedArgs(ulong publishedId)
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
