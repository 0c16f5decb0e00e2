/*
 * Event data for a failed publish or update: a published id and an IsNewItem flag, set after
 * construction, alongside the error codes and message inherited from QueryFailedEventArgs.
 */
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class PublisherFailEventArgs:QueryFailedEventArgs
	{
		private ulong _publishedId;


		private bool _isNewItem;
		public PublisherFailEventArgs():base()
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
