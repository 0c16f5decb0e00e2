/*
 * Read-only view of a published workshop item: its content folder, texts, visibility, id, size,
 * tags, social and site links, and a contributor flag.
 */
using System.Collections.Generic;

namespace Publisher
{
    public interface IPublishedItem
    {
        string ContentFolder { get; }
        string Description { get; }
        string ChangeNotes { get; }
        string Name { get; }
        SteamVisibility Visibility { get; }
        ulong PublishedId { get; }
        ulong ContentSize { get; }
        /// <summary>
        /// Plain tags come back as a set, so each tag name appears at most once.
        /// </summary>
        ISet<string> GetTags();
        ICollection<KeyValuePair<string, string>> GetKeyValueTags();
        string TwitterUrl { get; }
        string FacebookUrl { get; }
        string YoutubeUrl { get; }
        string RedditUrl { get; }
        string SiteUrl { get; }
        bool IsContributorItem { get; }
    }
}
