/*
 * Converts a bound file path string to true when a file exists there; converting back always
 * yields null.
 */
using System.Globalization;
using System.IO;
using System.Windows.Data;

namespace AddonBuilder
{
    [ValueConversion(typeof(string), typeof(bool))]
    internal class FileToBoolConverter : IValueConverter
    {
        #region Public Methods and Operators

        public object Convert(object value, System.Type targetType, object parameter, CultureInfo culture)
        {
            // A non-string value throws InvalidCastException; a null or empty path gives false.
            return File.Exists((string)value);
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, CultureInfo culture)
        {
            return null;
        }

        #endregion
    }
}
