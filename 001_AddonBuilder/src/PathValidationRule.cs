/*
 * Validates a bound string as a usable path. An empty value can be allowed via IsEmptyPathValid, a
 * rooted path is required when Kind is Absolute, and otherwise Path.GetFullPath throwing is what
 * rejects a malformed path. Every failure message ends with ErrorText.
 */
using System;
using System.IO;
using System.Windows.Controls;

using log4net;

namespace AddonBuilder
{
    internal class PathValidationRule : ValidationRule
    {
        #region Static Fields
        private static readonly ILog Logger = LogManager.GetLogger("PathValidationRule");
        #endregion

        #region Constructors and Destructors

        public PathValidationRule()
        {
            // setting the default values
            this.IsEmptyPathValid = false;
            // Any Kind other than Absolute skips the rooted check, so relative paths pass by
            // default.
            this.Kind = UriKind.RelativeOrAbsolute;
        }

        #endregion

        #region Public Properties

        public UriKind Kind { get; set; }
        public bool IsEmptyPathValid { get; set; }

        /// <summary>
        /// Gets or sets a detailed error text.
        /// </summary>
        public string ErrorText { get; set; }

        #endregion

        #region Public Methods

        public override ValidationResult Validate(object value, System.Globalization.CultureInfo cultureInfo)
        {
            var path = (string)value;
            // When empty paths are not allowed, null or empty goes on: with Kind Absolute it fails
            // the rooted check, otherwise GetFullPath throws and the catch rejects it.
            if (IsEmptyPathValid && string.IsNullOrEmpty(path))
            {
                return new ValidationResult(true, null);
            }

            try
            {
                if (Kind == UriKind.Absolute && !Path.IsPathRooted(path))
                {
                    return new ValidationResult(false, "Provided path is not absolute. " + this.ErrorText);
                }
                // Its result is discarded; the call is made only so that invalid characters or
                // formats raise an exception.
                Path.GetFullPath(path);
            }
            catch (Exception e)
            {
                Logger.Debug(e);
                return new ValidationResult(false, "Provided directory is invalid. " + this.ErrorText);
            }

            return new ValidationResult(true, null);
        }
        #endregion
    }
}
