/*
 * Serializable event arguments naming an unpublished workshop item by ID and name. Both properties
 * take part in data-contract serialization.
 */
using System;

using System.Runtime.Serialization;


namespace SteamLayerWrap
{
    [DataContract]
    public class UnpublishedArgs : EventArgs
    {
        [DataMember]
        public ulong PublishedId { get; set; }
        [DataMember]
        public string Name { get; set; }

        public UnpublishedArgs(ulong id, string name)
        {
            PublishedId = id;
            Name = name;
        }
    }
}
