/*
 * Event data naming the published id of an item whose download completed.
 */
using System;

namespace SteamLayerWrap
{
	public class UGCDownloadItemCompleteArgs : EventArgs
	{
		private ulong dvy;
		public UGCDownloadItemCompleteArgs(ulong publishedId)
		{
			PublishedId = publishedId;
		}
		public ulong PublishedId
		{
			get
			{
				return dvy;
			}
			set
			{
				dvy = value;
			}
		}
	}
}
