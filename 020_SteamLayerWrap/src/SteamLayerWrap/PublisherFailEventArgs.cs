/*
 * Failure data for a publish, adding the item's id and a new-item flag to the error code, Steam
 * error code and message it inherits.
 */
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class PublisherFailEventArgs:QueryFailedEventArgs
	{
		private ulong duj;


		private bool duk;
		public PublisherFailEventArgs():base()
		{
		}
		public ulong PublishedId
		{
			get
			{
				return duj;
			}
			set
			{
				duj = value;
			}
		}
		
		public bool IsNewItem
		{
			[return: MarshalAs( UnmanagedType.U1 )]	get
			{
				return duk;
			}
			[param: MarshalAs( UnmanagedType.U1 )]
			set
			{
				duk = value;
			}
		}
	}

}
