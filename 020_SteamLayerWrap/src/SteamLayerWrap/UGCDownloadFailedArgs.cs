/*
 * Event data for a failed download: the item's published id, an error code, a Steam error code and
 * a message, all plain settable values.
 */
using System;

namespace SteamLayerWrap
{
	public class UGCDownloadFailedArgs:EventArgs
	{
		private ulong dvz;


		private int dwa;


		private int dwb;


		private string dwc;
		public ulong PublishedId
		{
			get
			{
				return dvz;
			}
			set
			{
				dvz = value;
			}
		}
		
		public int ErrorCode
		{
			get
			{
				return dwa;
			}
			set
			{
				dwa = value;
			}
		}

		public int SteamErrorCode
		{
			get
			{
				return dwb;
			}
			set
			{
				dwb = value;
			}
		}

		public string ErrorMessage
		{
			get
			{
				return dwc;
			}
			set
			{
				dwc = value;
			}
		}
	}

}
