/*
 * Typed access to message box templates stored as application resources. Each property looks up
 * its key in Application.Current.Resources on every access and casts the result, so the XAML
 * resource must exist under exactly that key.
 */
using System.Windows;
using SharedResources;

namespace AddonBuilder
{
    public static class MessageBoxTemplates
    {
        public static MessageBoxTemplate AuthorNameConflict => (MessageBoxTemplate) GetResource("AuthorNameConflict");

        public static MessageBoxTemplate InvalidInput => (MessageBoxTemplate)GetResource("InvalidInput");

        public static MessageBoxTemplate PublicKeyAlreadyExists =>
            (MessageBoxTemplate)GetResource("PublicKeyAlreadyExists");

        public static MessageBoxTemplate DestPBOAlreadyExists => (MessageBoxTemplate)GetResource("DestPBOAlreadyExists");

        public static MessageBoxTemplate BuildCanceled => (MessageBoxTemplate)GetResource("BuildCanceled");

        public static MessageBoxTemplate BuildSuccessful => (MessageBoxTemplate)GetResource("BuildSuccessful");

        public static MessageBoxTemplate BuildFailed => (MessageBoxTemplate)GetResource("BuildFailed");

        public static MessageBoxTemplate AuthorHandlingFailed => (MessageBoxTemplate)GetResource("AuthorHandlingFailed");

        public static MessageBoxTemplate ProjectNotSourceSubfolder => (MessageBoxTemplate)GetResource("ProjectNotSourceSubfolder");

        /// <summary>
        /// A missing key returns null, which the casts pass through as a null template. A resource
        /// of another type makes the cast throw.
        /// </summary>
        private static object GetResource(string resourceKey)
        {
            return Application.Current.Resources[resourceKey];
        }
    }
}
