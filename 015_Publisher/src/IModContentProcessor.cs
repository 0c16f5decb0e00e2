/*
 * Contract for processing the mod content that a PublishDesc describes.
 */
using SteamLayerWrap;

namespace Publisher
{
    public interface IModContentProcessor
    {
        void Process(PublishDesc desc);
    }
}
