/*
 * Event data carrying the published ID that is returned when a Workshop item is created.
 */
namespace Publisher
{
    using System;

    public class PublisherCreateItemCompletedEventArgs :EventArgs
    {
        public ulong PublishedId { get; private set; }

        public PublisherCreateItemCompletedEventArgs(ulong publishedId)
        {
            PublishedId = publishedId;
        }
    }
}
