/*
 * Event data for a failed download: the published id plus an error code, a Steam error code and a
 * message. It repeats the fields of QueryFailedEventArgs but derives from EventArgs directly, so
 * handlers that expect QueryFailedEventArgs cannot take it.
 */
using System;

namespace SteamLayerWrap
{
	public class UGCDownloadFailedArgs:EventArgs
	{
		private ulong _publishedId;


		private int _errorCode;


		private int _steamErrorCode;


		private string _errorMessage;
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
		
		public int ErrorCode
		{
			get
			{
				return _errorCode;
			}
			set
			{
				_errorCode = value;
			}
		}

		public int SteamErrorCode
		{
			get
			{
				return _steamErrorCode;
			}
			set
			{
				_steamErrorCode = value;
			}
		}

		public string ErrorMessage
		{
			get
			{
				return _errorMessage;
			}
			set
			{
				_errorMessage = value;
			}
		}
	}

}
