/*
 * Carries a create-item-only result to event handlers. The one-argument constructor sets the
 * published id; IsNewItem stays false unless it is set afterwards.
 */
using System;
using System.Xml.Serialization;
using System.Runtime.InteropServices;

using UtilsCLI;

namespace SteamLayerWrap
{
	public class CreateItemOnlyCompleteEventArgs:EventArgs
	{
		private ulong _publishedId;


		private bool _isNewItem;
		
		public CreateItemOnlyCompleteEventArgs(ulong publishedId)
		{
			PublishedId = publishedId;
		}
		
		public CreateItemOnlyCompleteEventArgs():base()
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
		public bool IsNewItem
		{
			// MarshalAs U1 marks the bool as a one-byte value wherever this accessor crosses an
			// interop boundary.
			[return: MarshalAs( UnmanagedType.U1 )]	get
			{
				return _isNewItem;
			}
			[param: MarshalAs( UnmanagedType.U1 )]
			set
			{
				_isNewItem = value;
			}
		}
	}
}
