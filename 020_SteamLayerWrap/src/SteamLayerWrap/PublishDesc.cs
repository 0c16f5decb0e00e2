/*
 * Describes one item to publish or update, with its content, text fields, tags, visibility and key
 * changes. Members marked DataMember take part in data contract serialization; Metadata, KeysToAdd
 * and KeysToRemove do not. The constructor sets the three collections to empty lists, so callers
 * can add to them without null checks.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Utils;

namespace SteamLayerWrap
{
	[DataContract]
	public class PublishDesc
	{
		private ulong dts;


		private string dtt;


		private ulong dtu;


		private string dtv;


		private string dtw;


		private string dtx;


		private string dty;


		private List<string> dtz;


		private byte[] dua;


		private string dub;


		private IList<KeyValuePair<string, string>> duc;


		private IList<string> dud;


		/// <summary>
		/// Stored as the integer value of a PublishedVisibility member.
		/// </summary>
		private int _visibility;
		public PublishDesc()
		{
			dtz = new List<string>();
			duc = new List<KeyValuePair<string, string>>();
			dud = new List<string>();
		}

		[DataMember]
		public ulong PublishedId
		{
			get
			{
				return dts;
			}
			set
			{
				dts = value;
			}
		}

		[DataMember]
		public string ContentPath
		{
			get
			{
				return dtt;
			}
			set
			{
				dtt = value;
			}
		}

		[DataMember]
		public ulong ContentSize
		{
			get
			{
				return dtu;
			}
			set
			{
				dtu = value;
			}
		}

		[DataMember]
		public string PrevFile
		{
			get
			{
				return dtv;
			}
			set
			{
				dtv = value;
			}
		}

		[DataMember]
		public string Name
		{
			get
			{
				return dtw;
			}
			set
			{
				dtw = value;
			}
		}

		[DataMember]
		public string Desc
		{
			get
			{
				return dtx;
			}
			set
			{
				dtx = value;
			}
		}

		[DataMember]
		public string ChangeNotes
		{
			get
			{
				return dty;
			}
			set
			{
				dty = value;
			}
		}
        
		[DataMember]
		public List<string> Tags
		{
			get
			{
				return dtz;
			}
			set
			{
				dtz = value;
			}
		}

		[DataMember]
		public int Visibility
		{
			get
			{
				return _visibility;
			}
			set
			{
				_visibility = value;
			}
		}

		public byte[] Metadata
		{
			get
			{
				return dua;
			}
			set
			{
				dua = value;
			}
		}

		/// <summary>
		/// Maps an exact, case-sensitive tag to a visibility: "private", "friends" or "public". Any
		/// other value, including null or "Public", throws ArgumentException and leaves the
		/// visibility unchanged. This method does not update VisibilityName.
		/// </summary>
		public void SetVisibility(string tag)
		{
			if (tag == "private")
			{
				_visibility = (int)PublishedVisibility.Private;
			}
			else
			{
				if (tag == "friends")
				{
					_visibility = (int)PublishedVisibility.FriendsOnly;
				}
				else
				{
					if (tag == "public")
					{
						_visibility = (int)PublishedVisibility.Public;
					}
					else
					{
						throw new ArgumentException("tag");
					}
				}
			}
		}

		
		/// <summary>
		/// Kept apart from Visibility, so setting one does not change the other.
		/// </summary>
		[DataMember]
		public string VisibilityName
		{
			get
			{
				return dub;
			}
			set
			{
				dub = value;
			}
		}

		/// <summary>
		/// Pairs to add are kept as an ordered list, so a repeated key stays in it more than once.
		/// </summary>
		public IList<KeyValuePair<string, string>> KeysToAdd
		{
			get
			{
				return duc;
			}
			set
			{
				duc = value;
			}
		}
		public IList<string> KeysToRemove
		{
			get
			{
				return dud;
			}
			set
			{
				dud = value;
			}
		}
		public string Dump()
		{
			return "";
		}
	}

}
