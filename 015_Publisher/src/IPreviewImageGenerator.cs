/*
 * Asynchronously creates a preview image from a root path and yields a string.
 */
using System.Threading.Tasks;

namespace Publisher
{
    public interface IPreviewImageGenerator
    {
        Task<string> CreatePreviewImageAsync(string rootPath);
    }
}
