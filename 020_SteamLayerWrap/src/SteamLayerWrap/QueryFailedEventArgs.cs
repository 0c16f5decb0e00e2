/*
 * Base failure data with an error code, a Steam error code and a message; several failure argument
 * types derive from it.
 */
using System;
using System.Xml.Serialization;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class QueryFailedEventArgs:EventArgs
	{
		private int due;


		private int duf;


		private string dug;
		public int ErrorCode
		{
			get
			{
				return due;
			}
			set
			{
				due = value;
			}
		}
		public int SteamErrorCode
		{
			get
			{
				return duf;
			}
			set
			{
				duf = value;
			}
		}

		public string ErrorMessage
		{
			get
			{
				return dug;
			}
			set
			{
				dug = value;
			}
		}
	}
	
	/// <summary>
	/// Adds a read-only published id.
	/// </summary>
	public class PublishedFailedArgs:QueryFailedEventArgs
	{
		private ulong _publishedId;
		public ulong PublishedId
		{
			get { return _publishedId; }
		}
	}
	
}
