/*
 * Tells whether a content item's path names a file or a folder.
 */
namespace Publisher
{
    public enum ContentItemType
    {
        File,
        Folder,
    }
}
