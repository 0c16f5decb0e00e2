/*
 * Validates a bound path by requiring that a file exists there, with IsEmptyFileValid deciding
 * whether a null or empty value passes.
 */
using System.Globalization;
using System.IO;
using System.Windows.Controls;

namespace AddonBuilder
{
    internal class FileValidationRule : ValidationRule
    {
        #region Public Properties

        /// <summary>
        /// False unless set, so an empty value fails with the same message as a missing file.
        /// </summary>
        public bool IsEmptyFileValid { get; set; }


        #endregion

        #region Public Methods and Operators

        public override ValidationResult Validate(object value, CultureInfo cultureInfo)
        {
            var filePath = (string)value;
            // Only null and empty are handled here; whitespace-only text falls through to
            // File.Exists, which returns false, so it fails.
            if (string.IsNullOrEmpty(filePath))
            {
                if (this.IsEmptyFileValid)
                {
                    return new ValidationResult(true, null);
                }

                return new ValidationResult(false, "Provided filename does not exists!");
            }

            // Path to a file...
            if (File.Exists(filePath))
            {
                return new ValidationResult(true, null);
            }

            // File does not exist, thus bad file path!
            return new ValidationResult(false, "Provided filename does not exists!");
        }

        #endregion
    }
}
