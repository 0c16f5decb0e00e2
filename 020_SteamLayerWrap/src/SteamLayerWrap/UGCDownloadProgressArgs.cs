/*
 * Event data for the download progress of one published item: its id plus a DownloadProgressWrap
 * built from done and total counts.
 */
using System;
using Steam;
using Steam.Query;
using Utils;

namespace SteamLayerWrap
{
	public class UGCDownloadProgressArgs : EventArgs
	{
		private ulong _publishedId;
		private DownloadProgressWrap _downloadProgress;
		public UGCDownloadProgressArgs(ulong publishedId, ulong done, ulong total)
		{
			PublishedId = publishedId;
			_downloadProgress = new DownloadProgressWrap(done, total);
		}
		
		/// <summary>
		/// Reads Done and Total from the native struct and hands them to the numeric constructor,
		/// so no pointer is kept.
		/// </summary>
		public unsafe UGCDownloadProgressArgs(ulong publishedId, DownloadProgress *progress)
			: this(publishedId, progress->Done, progress->Total)
		{
		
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

		/// <summary>
		/// Nests the wrapper's own text; for example, id 7 with 40 of 100 gives "[PublishedId]=7,
		/// [Progress]=[Total]=100, [Done]=40".
		/// </summary>
		public string LogDump()
		{
			return string.Format("[PublishedId]={0}, [Progress]={1}", PublishedId, _downloadProgress.LogDump());
		}

		public DownloadProgressWrap DownloadProgress
		{
			get
			{
				return _downloadProgress;
			}
		}
	}

}
