/*
 * Event data naming the published id of an item whose download started.
 */
using System;

namespace SteamLayerWrap
{
	public class UGCDownloadStartedArgs : EventArgs
	{
		private ulong dvx;
		public UGCDownloadStartedArgs(ulong publishedId)
		{
			PublishedId = publishedId;
		}
		public ulong PublishedId
		{
			get
			{
				return dvx;
			}
			set
			{
				dvx = value;
			}
		}
	}
}
