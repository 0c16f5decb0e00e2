/*
 * Failure counterpart of the create-item-only result: adds a published id and an IsNewItem flag to
 * the error codes and message inherited from QueryFailedEventArgs, all set through properties
 * after construction.
 */
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class CreateItemOnlyFailedEventArgs:QueryFailedEventArgs
	{
		private ulong _publishedId;


		private bool _isNewItem;
		
		public CreateItemOnlyFailedEventArgs():base()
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
