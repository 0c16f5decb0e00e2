/*
 * Describes one content entry by its path and file-or-folder kind.
 */
namespace Publisher
{
    public interface IContentItem
    {
        string Path { get; }
        ContentItemType Type { get; }
    }
}
