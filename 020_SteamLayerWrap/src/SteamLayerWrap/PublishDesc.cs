/*
 * Describes one item to publish or update: ids, content path and size, text fields, tags,
 * visibility, metadata and key/value changes. As a DataContract, only members tagged DataMember
 * take part in data-contract serialization, so Metadata, KeysToAdd and KeysToRemove are left out.
 * Visibility is held as the integer value of PublishedVisibility and can be set from a text tag
 * through SetVisibility.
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
		private ulong _publishedId;


		private string _contentPath;


		private ulong _contentSize;


		private string _prevFile;


		private string _name;


		private string _desc;


		private string _changeNotes;


		private List<string> _tags;


		private byte[] _metadata;


		private string _visibilityName;


		private IList<KeyValuePair<string, string>> _keysToAdd;


		private IList<string> _keysToRemove;


		private int _visibility;
		/// <summary>
		/// Starts the three lists empty so callers can add to them without a null check.
		/// DataContractSerializer does not run this constructor when it deserializes. KeysToAdd and
		/// KeysToRemove have no DataMember, so they are null on deserialized instances.
		/// </summary>
		public PublishDesc()
		{
			_tags = new List<string>();
			_keysToAdd = new List<KeyValuePair<string, string>>();
			_keysToRemove = new List<string>();
		}

		[DataMember]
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

		[DataMember]
		public string ContentPath
		{
			get
			{
				return _contentPath;
			}
			set
			{
				_contentPath = value;
			}
		}

		[DataMember]
		public ulong ContentSize
		{
			get
			{
				return _contentSize;
			}
			set
			{
				_contentSize = value;
			}
		}

		[DataMember]
		public string PrevFile
		{
			get
			{
				return _prevFile;
			}
			set
			{
				_prevFile = value;
			}
		}

		[DataMember]
		public string Name
		{
			get
			{
				return _name;
			}
			set
			{
				_name = value;
			}
		}

		[DataMember]
		public string Desc
		{
			get
			{
				return _desc;
			}
			set
			{
				_desc = value;
			}
		}

		[DataMember]
		public string ChangeNotes
		{
			get
			{
				return _changeNotes;
			}
			set
			{
				_changeNotes = value;
			}
		}
        
		[DataMember]
		public List<string> Tags
		{
			get
			{
				return _tags;
			}
			set
			{
				_tags = value;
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
				return _metadata;
			}
			set
			{
				_metadata = value;
			}
		}

		/// <summary>
		/// Maps a tag to a PublishedVisibility value stored as int. Only "private", "friends" and
		/// "public" are accepted, and the comparison is case-sensitive, so "Public" or null throws
		/// ArgumentException. VisibilityName is left unchanged.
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

		
		[DataMember]
		public string VisibilityName
		{
			get
			{
				return _visibilityName;
			}
			set
			{
				_visibilityName = value;
			}
		}

		public IList<KeyValuePair<string, string>> KeysToAdd
		{
			get
			{
				return _keysToAdd;
			}
			set
			{
				_keysToAdd = value;
			}
		}
		public IList<string> KeysToRemove
		{
			get
			{
				return _keysToRemove;
			}
			set
			{
				_keysToRemove = value;
			}
		}
		public string Dump()
		{
			return "";
		}
	}

}
