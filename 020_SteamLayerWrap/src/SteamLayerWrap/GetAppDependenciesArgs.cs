/*
 * Carries the result of an app dependencies query for one published item: the item id, the total
 * result count and the returned ids, all exposed through getters only.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace SteamLayerWrap {
    [DataContract]
    public class GetAppDependenciesArgs : System.EventArgs
    {
        private ulong _publishedItemId;

        public ulong PublishedItemId { get { return this._publishedItemId; } }

        private uint _total;

        public uint TotalResultCount { get { return this._total; } }

        private IEnumerable<ulong> _ids;

        public IEnumerable<ulong> Ids { get { return this._ids; } }
    }
}
