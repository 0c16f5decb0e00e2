/*
 * Base event data for failed operations: a library error code, a separate Steam error code and a
 * message, all set through properties. PublishedFailedArgs adds a published id that has a getter
 * but no setter in its class.
 */
using System;
using System.Xml.Serialization;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class QueryFailedEventArgs:EventArgs
	{
		private int _errorCode;


		private int _steamErrorCode;


		private string _errorMessage;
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
	
	public class PublishedFailedArgs:QueryFailedEventArgs
	{
		private ulong _publishedId;
		public ulong PublishedId
		{
			get { return _publishedId; }
		}
	}
	
}
