/*
 * Implements IPublisherUi with WPF: each method looks up its resource keys in the application's
 * resources, shows a modal window owned by the main window, and turns the answer into a bool or a
 * path. TagsWindow's result comes from its view model's close request instead of the dialog
 * result.
 */
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using Microsoft.Win32;
using Publisher.ViewModels;
using Publisher.Windows;
using SharedResources;
using SharedResources.Win32.FileDialogs;

namespace Publisher
{
    /// <summary>
    /// The WPF windows and message boxes of the publisher, owned by the main window.
    /// </summary>
    public class PublisherDialogs : IPublisherUi
    {
        private static Window Owner
        {
            // Null when no WPF application is running; the dialogs then have no owner.
            get { return Application.Current == null ? null : Application.Current.MainWindow; }
        }

        public bool ShowMessage(string templateKey, params object[] args)
        {
            // The resource under the key must be a MessageBoxTemplate, or the cast throws.
            var template = (MessageBoxTemplate)Application.Current.Resources[templateKey];
            return IsPositive(ModernMessageBox.Show(Owner, template, args));
        }

        public bool ShowText(string textKey, string captionKey, bool askYesNo)
        {
            var resources = Application.Current.Resources;
            // A yes/no question gets the question icon; a plain OK message gets the error icon.
            return IsPositive(ModernMessageBox.Show(Owner, (string)resources[textKey], (string)resources[captionKey],
                askYesNo ? MessageBoxButton.YesNo : MessageBoxButton.OK,
                askYesNo ? MessageBoxImage.Question : MessageBoxImage.Error));
        }

        public string SelectFolder(string titleKey, string initialFolder)
        {
            var dialog = new OpenFolderDialog { Title = (string)Application.Current.Resources[titleKey], SelectedFolder = initialFolder };
            return dialog.ShowDialog(Owner) ? dialog.SelectedFolder : null;
        }

        public string SelectImageFile(string titleKey)
        {
            var dialog = new OpenFileDialog
            {
                Title = (string)Application.Current.Resources[titleKey],
                Filter = "Images (*.jpg;*.jpeg;*.png;*.gif)|*.jpg;*.jpeg;*.png;*.gif",
            };
            // Win32 ShowDialog returns a nullable bool, so a null answer counts as cancelled.
            return dialog.ShowDialog(Owner) == true ? dialog.FileName : null;
        }

        public bool ShowPublishWindow(ISteamFacade steam, WorkshopItemViewModel item, IEnumerable<IModContentProcessor> processors)
        {
            var window = new PublishProgressWindow(steam, item, processors) { Owner = Owner };
            return window.ShowDialog() == true;
        }

        public bool ShowTagsWindow(TagsViewModel tags)
        {
            var window = new TagsWindow(tags) { Owner = Owner };
            var applied = false;
            // The handler is attached before ShowDialog, which blocks until closing; a window
            // closed without RequestClose leaves false.
            tags.RequestClose += (sender, args) => applied = args.DialogResult;
            window.ShowDialog();
            return applied;
        }

        public void ShowOptionsWindow()
        {
            new OptionsWindow { Owner = Owner }.ShowDialog();
        }

        public void ShowInfoWindow(InfoWindowMode mode)
        {
            new InfoWindow(mode) { Owner = Owner }.ShowDialog();
        }

        public void OpenWebPage(string url)
        {
            // Starting a URL hands it to the shell, which opens it with the default handler.
            Process.Start(url);
        }

        private static bool IsPositive(MessageBoxResult result)
        {
            // No, Cancel and None all count as negative.
            return result == MessageBoxResult.Yes || result == MessageBoxResult.OK;
        }
    }
}
