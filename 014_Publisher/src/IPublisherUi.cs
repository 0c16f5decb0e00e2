using System.Collections.Generic;
using Publisher.ViewModels;
using Publisher.Windows;

namespace Publisher
{
    /// <summary>
    /// The dialogs and windows the main view model opens. Keys are the property names of
    /// MessageBoxTemplates and Strings, which are their resource keys in Resources.xaml.
    /// </summary>
    public interface IPublisherUi
    {
        /// <summary>
        /// Shows a MessageBoxTemplates template filled with the arguments; true when the user
        /// answered Yes or OK.
        /// </summary>
        bool ShowMessage(string templateKey, params object[] args);

        /// <summary>
        /// Shows the Strings text under the Strings caption; true when the user answered Yes or OK.
        /// </summary>
        bool ShowText(string textKey, string captionKey, bool askYesNo);

        /// <summary>
        /// The folder the user picked, or null when cancelled.
        /// </summary>
        string SelectFolder(string titleKey, string initialFolder);

        /// <summary>
        /// The image file the user picked, or null when cancelled.
        /// </summary>
        string SelectImageFile(string titleKey);

        /// <summary>
        /// Publishes or updates the item in the progress window; true when it completed.
        /// </summary>
        bool ShowPublishWindow(ISteamFacade steam, WorkshopItemViewModel item, IEnumerable<IModContentProcessor> processors);

        /// <summary>
        /// True when the user applied the tags.
        /// </summary>
        bool ShowTagsWindow(TagsViewModel tags);

        void ShowOptionsWindow();

        void ShowInfoWindow(InfoWindowMode mode);

        void OpenWebPage(string url);
    }
}
