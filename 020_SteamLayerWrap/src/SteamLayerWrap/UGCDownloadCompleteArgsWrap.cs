/*
 * Event data for a finished download: the published id, the destination path, and whether the item
 * was newly installed or already present. It is built either from a native UGCDownloadCompleteArgs
 * struct or from managed values.
 */
using System;
using Steam.Query;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class UGCDownloadCompleteArgsWrap : EventArgs
	{
		private string _destination;
		private ulong _publishedId;
		private EInstallStatus _status;
		/// <summary>
		/// Copies all three fields out of the native struct. The numeric status is cast straight to
		/// EInstallStatus, so 0 gives NEW_INSTALLATION, 1 gives ALREADY_INSTALLED, and other
		/// numbers pass through unchecked.
		/// </summary>
		public unsafe UGCDownloadCompleteArgsWrap(Steam.Query.UGCDownloadCompleteArgs* nativeArgs)
		{
		    Destination = Helpers.CharToString(nativeArgs->Destination);
		    PublishedId = nativeArgs->PublishedId;
		    Status = (EInstallStatus)nativeArgs->Status;
		}

		public UGCDownloadCompleteArgsWrap(ulong id, string destination, EInstallStatus status)
		{
			this.PublishedId = id;
			this.Destination = destination;
			this.Status = status;
		}

		/// <summary>
		/// Defaults the status to NEW_INSTALLATION.
		/// </summary>
		public UGCDownloadCompleteArgsWrap(ulong id, string destination)
			: this(id, destination, EInstallStatus.NEW_INSTALLATION)
		{
		}

		public string Destination
		{
			get
			{
				return _destination;
			}
			set
			{
				_destination = value;
			}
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
		
		public EInstallStatus Status
		{
			get
			{
				return _status;
			}
			set
			{
				_status = value;
			}
		}

		public enum EInstallStatus
		{
			NEW_INSTALLATION,
			ALREADY_INSTALLED,
		}
	}
}
