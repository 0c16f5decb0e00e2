/*
 * Event data for a finished publish. It wraps the SteamFileInfoWrap that PublisherWrap builds from
 * the native file info before raising OnPublishComplete.
 */
using System;
using System.Xml.Serialization;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class PublisherCompleteEventArgs:EventArgs
	{
		private SteamFileInfoWrap _steamFileInfo;
		public PublisherCompleteEventArgs(SteamFileInfoWrap info)
		{
			this.SteamFileInfo = info;
			
		}
		public SteamFileInfoWrap SteamFileInfo
		{
			get
			{
				return _steamFileInfo;
			}
			set
			{
				_steamFileInfo = value;
			}
		}
	}
}
