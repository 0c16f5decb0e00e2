/*
 * Code-behind for an image picker that exposes a workshop item and a default image collection as
 * dependency properties. A predefined-images button opens a gallery popup, which a custom
 * placement callback positions. Each gallery button closes the popup and then runs its own bound
 * command. For files or text dropped on the control, only the first entry is passed to the
 * SetCurrentImage command of the PublisherViewModel DataContext.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using Publisher.Properties;

namespace Publisher.Views
{
    /// <summary>
    ///     Interaction logic for ImageControl.xaml
    /// </summary>
    public partial class ImageControl
    {
        public static readonly DependencyProperty PublishedItemProperty = DependencyProperty.Register(
                "PublishedItem",
                typeof(WorkshopItemViewModel),
                typeof(ImageControl),
                new PropertyMetadata(default(WorkshopItemViewModel))
            );

        public static readonly DependencyProperty ImageCollectionProperty = DependencyProperty.Register(
                "ImageCollection",
                typeof(DefaultImageCollection),
                typeof(ImageControl),
                new PropertyMetadata(default(DefaultImageCollection))
            );

        public WorkshopItemViewModel PublishedItem
        {
            get { return (WorkshopItemViewModel)GetValue(PublishedItemProperty); }
            set { SetValue(PublishedItemProperty, value); }
        }

        public DefaultImageCollection ImageCollection
        {
            get { return (DefaultImageCollection)GetValue(ImageCollectionProperty); }
            set { SetValue(ImageCollectionProperty, value); }
        }

        public ImageControl()
        {
            InitializeComponent();
            GalleryPopup.CustomPopupPlacementCallback = CustomPopupPlacementCallback;
        }

        CustomPopupPlacement[] CustomPopupPlacementCallback(Size popupSize, Size targetSize, Point offset)
        {
            // Translating the origin into the button's own coordinates gives (0, 0). The offset
            // then moves the popup left by its width minus the button's width, and up by its full
            // height. With a 300×200 popup and a 100-wide button the point is (−200, −200), so the
            // popup's right edge lines up with the button's right edge and its bottom sits on the
            // target's top.
            var pt = PredefinedImagesButton.TranslatePoint(new Point(0, 0), PredefinedImagesButton);
            pt.Offset(-(popupSize.Width - PredefinedImagesButton.ActualWidth), -popupSize.Height);

            var placement = new CustomPopupPlacement(pt, PopupPrimaryAxis.Horizontal);

            return new CustomPopupPlacement[]
            {
                placement
            };
        }

        private void PredefinedImagesButton_OnClick(object sender, RoutedEventArgs e)
        {
            GalleryPopup.IsOpen = true;
        }

        private void ButtonBase_OnClick(object sender, RoutedEventArgs e)
        {
            // Closing first means the gallery is gone before the command runs, whatever the
            // command does.
            GalleryPopup.IsOpen = false;
            var button = (Button)sender;
            button.Command.Execute(button.CommandParameter);
        }

        private void UIElement_OnPreviewDrop(object sender, DragEventArgs e)
        {
            string[] data = null;
            // File drops take precedence over text when both formats are offered.
            if (e.Data.GetFormats(true).Contains(DataFormats.FileDrop))
            {
                data = (string[])e.Data.GetData(DataFormats.FileDrop);
            }
            else if (e.Data.GetDataPresent(DataFormats.Text))
            {
                var text = (string)e.Data.GetData(DataFormats.Text);
                data = new string[] { text };
            }

            if (data != null && data.Any())
            {
                var vm = (PublisherViewModel)DataContext;
                vm.SetCurrentImage.Execute(data[0]);
            }

            // Marked handled even when nothing usable was dropped, so this preview handler
            // consumes every drop on the control.
            e.Handled = true;
        }
    }
}
