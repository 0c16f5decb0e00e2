using System;
using System.Windows.Media.Imaging;

namespace Utils
{
    public static class BitmapImageHelper
    {
        /// <summary>
        /// The image at the location (a file path or a URI, e.g. a pack URI), loaded at once and
        /// frozen so any thread may read it; null when there is no location or it holds no
        /// readable image.
        /// </summary>
        public static BitmapImage CreateImageSource(string location)
        {
            if (string.IsNullOrWhiteSpace(location))
            {
                return null;
            }

            try
            {
                var image = new BitmapImage();
                image.BeginInit();
                image.CacheOption = BitmapCacheOption.OnLoad;
                image.UriSource = new Uri(location, UriKind.RelativeOrAbsolute);
                image.EndInit();
                image.Freeze();
                return image;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
