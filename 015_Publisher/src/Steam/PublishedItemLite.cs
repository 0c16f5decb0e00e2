/*
 * Plain data holder for a published item's Steam ID, title, content path, change notes and
 * key-value tags.
 */
using System.Collections.Generic;
namespace Publisher.Steam
{
    public class PublishedItemLite
    {
        public ulong SteamId { get; set; }
        public string ChangeNotes { get; set; }
        public string ContentPath { get; set; }
        public string ItemTitle { get; set; }
        public ICollection<KeyValuePair<string, string>> KeyValueTags { get; set; }

        public PublishedItemLite()
        {
            // Starts with an empty tag list so callers can add tags without a null check.
            KeyValueTags = new List<KeyValuePair<string, string>>();
        }
    }
}
