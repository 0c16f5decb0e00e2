/*
 * Event arguments carrying one published workshop ID, fixed at construction and read-only
 * afterward.
 */
using System;


namespace SteamLayerWrap
{
    public class SubscribeArgs : EventArgs
    {
        private ulong _publishedId;

        public SubscribeArgs(ulong publishedId)
        {
            _publishedId = publishedId;
        }

        public ulong PublishedId { get { return _publishedId; } }
    }
}
