/*
 * Event data for a change to the content list: the full wrapped list, the updated and added ids,
 * and an event index, all serializable through the data contract.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Runtime.Serialization;
using UtilsCLI;


namespace SteamLayerWrap
{
    [DataContract]
	public class ContentListChangedArgs : EventArgs
    {
		public ContentListChangedArgs(List<SteamFileInfoWrap> list, List<ulong> updated, List<ulong> added, ulong eventIndex)
		{
			this.List = list;
			this.Updated = updated;
			this.Added = added;
			this.EventIndex = eventIndex;
		}
		
		/// <summary>
		/// Starts with empty lists and index 0, so serializing or enumerating the args needs no
		/// null checks.
		/// </summary>
		public ContentListChangedArgs()
		{
			this.List = new List<SteamFileInfoWrap>();
			this.Updated = new List<ulong>();
			this.Added = new List<ulong>();
		}

		/// <summary>
		/// Returns the whole object serialized to text by SerializeUtils.
		/// </summary>
		public string Dump()
		{
			return Utils.SerializeUtils.SerializeToString(this);
		}
	    
        [DataMember]
		public List<SteamFileInfoWrap> List { get; set; }
		
        [DataMember]
		public List<ulong> Updated { get; set; }
		
        [DataMember]
		public List<ulong> Added { get; set; }
		
        [DataMember]
		public ulong EventIndex { get; set; }
	}
}
