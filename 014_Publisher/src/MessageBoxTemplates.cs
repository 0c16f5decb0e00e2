/*
 * Gives the rest of the program typed access to message box templates kept in the WPF
 * application's resource dictionary. Each static property passes a fixed string key to
 * GetResource, which looks the key up in Application.Current.Resources, and then casts the result
 * to MessageBoxTemplate. Nothing is cached, so every read does a fresh lookup and sees whatever
 * the application's resources hold at that moment. The keys must match resources registered at
 * application level, so the application object has to exist, with its resources loaded, before any
 * property is read.
 */
using System.Windows;

using SharedResources;

namespace Publisher
{
    /// <summary>
    /// The class is static and holds no fields, so callers may read the properties in any order;
    /// the only thing they depend on is the application's resources being filled in.
    /// </summary>
    public static class MessageBoxTemplates
    {
        /// <summary>
        /// Every property below follows the same pattern, and its key string matches its property
        /// name: GeneralError reads the resource stored under "GeneralError". The key is a literal,
        /// so renaming a property leaves its lookup unchanged, while renaming the resource means
        /// editing the literal here.
        /// </summary>
        public static MessageBoxTemplate GeneralError
        {
            // The explicit cast throws InvalidCastException if the resource under this key is of
            // another type; a null result passes through the cast unchanged.
            get { return (MessageBoxTemplate) GetResource("GeneralError"); }
        }

        public static MessageBoxTemplate SteamFailure
        {
            get { return (MessageBoxTemplate) GetResource("SteamFailure"); }
        }

        public static MessageBoxTemplate NotEnoughSpaceInCloud
        {
            get { return (MessageBoxTemplate) GetResource("NotEnoughSpaceInCloud"); }
        }

        public static MessageBoxTemplate SteamIsNotRunning
        {
            get { return (MessageBoxTemplate) GetResource("SteamIsNotRunning"); }
        }

        public static MessageBoxTemplate SteamIsOffline
        {
            get { return (MessageBoxTemplate) GetResource("SteamIsOffline"); }
        }

        public static MessageBoxTemplate SteamInitializationFailed
        {
            get { return (MessageBoxTemplate) GetResource("SteamInitializationFailed"); }
        }

        public static MessageBoxTemplate CorruptedApplicationSettings
        {
            get { return (MessageBoxTemplate) GetResource("CorruptedApplicationSettings"); }
        }

        public static MessageBoxTemplate NotEnoughDiskSpaceOnDisk
        {
            get { return (MessageBoxTemplate) GetResource("NotEnoughDiskSpaceOnDisk"); }
        }

        public static MessageBoxTemplate NoAddonsDirInContent
        {
            get { return (MessageBoxTemplate) GetResource("NoAddonsDirInContent"); }
        }

        public static MessageBoxTemplate WrongModStructureWarning
        {
            get { return (MessageBoxTemplate) GetResource("WrongModStructureWarning"); }
        }

        public static MessageBoxTemplate WrongModStructure
        {
            get { return (MessageBoxTemplate) GetResource("WrongModStructure"); }
        }

        public static MessageBoxTemplate ScenarioTagNotAllowed
        {
            get { return (MessageBoxTemplate) GetResource("ScenarioTagNotAllowed"); }
        }

        public static MessageBoxTemplate UnableToDeleteTempFolder
        {
            get { return (MessageBoxTemplate) GetResource("UnableToDeleteTempFolder"); }
        }

        public static MessageBoxTemplate UnableToCreateTempFolder
        {
            get { return (MessageBoxTemplate) GetResource("UnableToCreateTempFolder"); }
        }

        public static MessageBoxTemplate TempFolderPermissionsDenied
        {
            get { return (MessageBoxTemplate) GetResource("TempFolderPermissionsDenied"); }
        }

        public static MessageBoxTemplate ContentCopyError
        {
            get { return (MessageBoxTemplate) GetResource("ContentCopyError"); }
        }

        public static MessageBoxTemplate DuplicateContentItem
        {
            get { return (MessageBoxTemplate) GetResource("DuplicateContentItem"); }
        }

        public static MessageBoxTemplate NoConnection
        {
            get { return (MessageBoxTemplate) GetResource("NoConnection"); }
        }

        public static MessageBoxTemplate DescriptionTooLongError
        {
            get { return (MessageBoxTemplate) GetResource("DescriptionTooLongError"); }
        }

        public static MessageBoxTemplate ChangeNotesTooLongError
        {
            get { return (MessageBoxTemplate) GetResource("ChangeNotesTooLongError"); }
        }

        public static MessageBoxTemplate TitleTooLongError
        {
            get { return (MessageBoxTemplate) GetResource("TitleTooLongError"); }
        }

        public static MessageBoxTemplate NotAnImageError
        {
            get { return (MessageBoxTemplate) GetResource("NotAnImageError"); }
        }

        public static MessageBoxTemplate ImageReadError
        {
            get { return (MessageBoxTemplate) GetResource("ImageReadError"); }
        }

        public static MessageBoxTemplate CantAddFileWithReservedFileName
        {
            get { return (MessageBoxTemplate) GetResource("CantAddFileWithReservedFileName"); }
        }

        public static MessageBoxTemplate DeleteItem
        {
            get { return (MessageBoxTemplate) GetResource("DeleteItem"); }
        }

        public static MessageBoxTemplate CancelModPublishing
        {
            get { return (MessageBoxTemplate) GetResource("CancelModPublishing"); }
        }

        private static object GetResource(string resourceKey)
        {
            // Application.Current is the running WPF application. The raw object is returned, so
            // each property does its own cast to MessageBoxTemplate.
            return Application.Current.Resources[resourceKey];
        }
    }
}
