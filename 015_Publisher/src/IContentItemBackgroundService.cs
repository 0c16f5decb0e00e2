/*
 * Contract for getting a DirectoryMeasure for a content directory given as a path.
 */
using Utils.IO;

namespace Publisher
{
    public interface IContentItemBackgroundService
    {
        DirectoryMeasure GetContentDirectoryMeasure(string dir);
    }
}
