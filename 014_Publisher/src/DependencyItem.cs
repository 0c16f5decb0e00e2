/*
 * Describes a dependency by display name and author, built empty, from a numeric id, from a name,
 * or from Steam file information.
 */
using SteamLayerWrap;

namespace Publisher
{
    public class DependencyItem
    {
        public DependencyItem()
        {
        }

        public DependencyItem(ulong id)
        {
            // Only the id's decimal text fills Name; Author stays null.
            Name = id.ToString();
        }

        public DependencyItem(string name)
        {
            Name = name;
        }

        public string Name { get; set; }

        public string Author { get; set; }

        public static DependencyItem FromFileInfo(SteamFileInfoWrap fileInfo)
        {
            // The file's title becomes Name and its author is copied across.
            return new DependencyItem
            {
                Name = fileInfo.Title,
                Author = fileInfo.Author
            };
        }
    }
}
