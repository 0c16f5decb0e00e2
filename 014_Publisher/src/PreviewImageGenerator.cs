using System.IO;
using System.Threading.Tasks;
using System.Windows.Media.Imaging;

namespace Publisher
{
    /// <summary>
    /// Writes the item's preview image as a JPEG file into the publish folder, for upload with the
    /// item.
    /// </summary>
    public class PreviewImageGenerator : IPreviewImageGenerator
    {
        public const string PreviewFileName = "preview.jpg";

        private readonly BitmapSource _image;

        public PreviewImageGenerator(BitmapSource image)
        {
            _image = image;
        }

        public Task<string> CreatePreviewImageAsync(string rootPath)
        {
            var path = Path.Combine(rootPath, PreviewFileName);
            var encoder = new JpegBitmapEncoder { QualityLevel = 90 };
            encoder.Frames.Add(BitmapFrame.Create(_image));
            using (var file = File.Create(path))
            {
                encoder.Save(file);
            }

            return Task.FromResult(path);
        }
    }
}
