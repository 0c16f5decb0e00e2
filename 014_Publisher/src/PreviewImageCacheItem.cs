/*
 * Cache entry for one preview image, pairing its file handle with a local image path and the
 * published item ids that use it. Protobuf-net persists the path, ids and handle, while the loaded
 * ImageSource and download flag live only in memory.
 */
using System.Collections.Generic;
using System.Windows.Media;
using Utils;

namespace Publisher
{
    [ProtoBuf.ProtoContract]
    public class PreviewImageCacheItem : IPreviewImageCacheItemCore
    {
        private string _imagePath;

        public PreviewImageCacheItem()
        {
            PublishedIds = new List<ulong>();
        }

        [ProtoBuf.ProtoMember(1)]
        public string ImagePath
        {
            get { return _imagePath; }
            set
            {
                // The image is loaded on every set, including during deserialization; if loading
                // yields null, the stored path is cleared too, so a path whose image cannot be
                // loaded is not kept.
                ImageSource = BitmapImageHelper.CreateImageSource(value);
                _imagePath = ImageSource == null ? null : value;
            }
        }

        [ProtoBuf.ProtoMember(2)]
        public List<ulong> PublishedIds { get; private set; }

        [ProtoBuf.ProtoMember(3)]
        public ulong PrevFileHandle { get; set; }

        public bool IsDownloading { get; set; }

        public ImageSource ImageSource { get; private set; }

        public string Dump()
        {
            return this.SerializeToString();
        }
    }
}
