/*
 * Failure data for item creation: the inherited error fields plus the published id and a new-item
 * flag, all left at defaults until set.
 */
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class CreateItemOnlyFailedEventArgs:QueryFailedEventArgs
	{
		private ulong dul;


		private bool dum;
		
		public CreateItemOnlyFailedEventArgs():base()
		{
		}
		
		public ulong PublishedId
		{
			get
			{
				return dul;
			}
			set
			{
				dul = value;
			}
		}
		public bool IsNewItem
		{
			[return: MarshalAs( UnmanagedType.U1 )]	get
			{
				return dum;
			}
			[param: MarshalAs( UnmanagedType.U1 )]
			set
			{
				dum = value;
			}
		}
	}
}
