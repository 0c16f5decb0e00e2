/*
 * Mutable preview-image cache state: a downloading flag and a file handle.
 */
namespace Publisher
{
    public interface IPreviewImageCacheItemCore
    {
        bool IsDownloading { get; set; }
        ulong PrevFileHandle { get; set; }
    }
}
