/*
 * Event data carrying one published id, fixed at construction with no setter.
 */
using System;
using System.Xml.Serialization;

using UtilsCLI;

namespace SteamLayerWrap
{
	public class PublishedIdArgs:EventArgs
	{
		private ulong _publishedId;
		public PublishedIdArgs(ulong id)
		{
			_publishedId = id;
		}
		public ulong PublishedId
		{
			get { return _publishedId; }
		}
	}
}
