using SteamLayerWrap;
using System;
using System.Collections.Generic;

namespace Publisher
{
    /// <summary>
    /// Combines publishing with general client operations plus detail lookups and author names.
    /// </summary>
    public interface ISteamFacade : IPublishingFacade, ISteamOperations
    {
        /// <summary>
        /// Both details events are raised for requests made through RequestDetails.
        /// </summary>
        event EventHandler<UGCDetailsArgs> UgcDetailsReceived;
        event EventHandler<PublishedFailedArgs> UgcDetailsFailed;

        /// <summary>
        /// Requests an UGC details. Loaded values will be fired in events: UgcDetailsReceived and UgcDetailsFailed
        /// </summary>
        RequestIdentityWrap RequestDetails(ICollection<ulong> collection);
        /// <summary>
        /// Requests an UGC details. Loaded values will be fired in events: UgcDetailsReceived and UgcDetailsFailed
        /// </summary>
        RequestIdentityWrap RequestDetails(ulong id);

        /// <summary>
        /// Looks up author names for workshop items.
        /// </summary>
        AuthorNameServiceWrap AuthorNameService { get; }
    }
}
