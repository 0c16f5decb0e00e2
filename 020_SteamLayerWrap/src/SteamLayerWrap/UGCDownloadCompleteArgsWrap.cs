/*
 * Event data for a finished download, with destination path, published id and install status,
 * built either from native args or from managed values.
 */
using System;
using Steam.Query;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class UGCDownloadCompleteArgsWrap : EventArgs
	{
		private string dvt;
		private ulong dvu;
		private EInstallStatus dvv;
		public unsafe UGCDownloadCompleteArgsWrap(Steam.Query.UGCDownloadCompleteArgs* nativeArgs)
		{
		    // Converts the native character pointer to a string and casts the native status
		    // integer straight to the enum, so 0 gives NEW_INSTALLATION and 1 gives
		    // ALREADY_INSTALLED.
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
				return dvt;
			}
			set
			{
				dvt = value;
			}
		}
		
		public ulong PublishedId
		{
			get
			{
				return dvu;
			}
			set
			{
				dvu = value;
			}
		}
		
		public EInstallStatus Status
		{
			get
			{
				return dvv;
			}
			set
			{
				dvv = value;
			}
		}

		public enum EInstallStatus
		{
			NEW_INSTALLATION,
			ALREADY_INSTALLED,
		}
	}
}
