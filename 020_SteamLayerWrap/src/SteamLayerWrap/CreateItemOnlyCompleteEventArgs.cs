/*
 * Event data for a finished item creation, carrying the published id and a flag telling whether
 * the item is new.
 */
using System;
using System.Xml.Serialization;
using System.Runtime.InteropServices;

using UtilsCLI;

namespace SteamLayerWrap
{
	public class CreateItemOnlyCompleteEventArgs:EventArgs
	{
		private ulong dun;


		private bool duo;
		
		public CreateItemOnlyCompleteEventArgs(ulong publishedId)
		{
			PublishedId = publishedId;
		}
		
		/// <summary>
		/// Leaves PublishedId at 0 and IsNewItem false until they are set.
		/// </summary>
		public CreateItemOnlyCompleteEventArgs():base()
		{
		}
		
		public ulong PublishedId
		{
			get
			{
				return dun;
			}
			set
			{
				dun = value;
			}
		}
		public bool IsNewItem
		{
			// U1 marshals the flag as a single byte across the native boundary.
			[return: MarshalAs( UnmanagedType.U1 )]	get
			{
				return duo;
			}
			[param: MarshalAs( UnmanagedType.U1 )]
			set
			{
				duo = value;
			}
		}
	}
}
