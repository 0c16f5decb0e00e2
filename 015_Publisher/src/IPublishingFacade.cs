/*
 * Declares the publishing contract over the Steam wrapper: publishing, updating, unpublishing and
 * creating items from a PublishDesc. Synchronous calls return nothing, so callers must subscribe
 * to the completion, failure and progress events before calling, while the async variants return
 * Tasks.
 */
using System;
using System.Threading.Tasks;
using SteamLayerWrap;
using Utils;

namespace Publisher
{
    public interface IPublishingFacade
    {
        event EventHandler<PublisherCompleteEventArgs> PublishCompleted;
        event EventHandler<PublisherFailEventArgs> PublishFailed;
        event EventHandler<PublisherProgressEventArgs> PublishProgress;

        event EventHandler<PublisherCreateItemCompletedEventArgs> PublisherCreateItemCompleted;
        event EventHandler<PublisherCreateItemFailedEventArgs> PublisherCreateItemFailed;

        /// <summary>
        /// Descriptor parameters here carry NotNull, unlike those of UpdateAsync.
        /// </summary>
        void Publish([NotNull] PublishDesc descriptor);
        void UpdateOrPublish([NotNull] PublishDesc descriptor);
        void Update([NotNull] PublishDesc descriptor);
        Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress);
        /// <summary>
        /// Adds contentOnly and contributorItem flags to the two-argument overload; progress
        /// arrives as int values.
        /// </summary>
        Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress, bool contentOnly, bool contributorItem);
        void UnpublishById(ulong publishedId);
        void CancelPublishing();
        /// <summary>
        /// True while an UpdateAsync waits for Steam's result.
        /// </summary>
        bool IsPublishing();
        void CreateItem();
        /// <summary>
        /// Yields the new item's id as a UInt64, the same type UnpublishById accepts.
        /// </summary>
        Task<UInt64> CreateItemAsync();
    }
}
