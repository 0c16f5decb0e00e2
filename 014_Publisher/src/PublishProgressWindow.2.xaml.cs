/*
 * Window that shows one publish run. It makes a PublishProgressViewModel its DataContext and
 * starts publishing once loaded. On closing it asks for confirmation while the facade still
 * reports publishing, then runs the view model's CloseWindow command.
 */
namespace Publisher
{
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows;
    using System.Windows.Controls;

    using Properties;
    using SharedResources;
    using Steam;

    using Utils;

    public partial class PublishProgressWindow
    {
        private readonly PublishProgressViewModel _vm;

        internal PublishProgressWindow(
            ISteamFacade api,
            WorkshopItemViewModel workshopItemViewModel,
            IEnumerable<IModContentProcessor> processors)
        {
            _vm = new PublishProgressViewModel(api, workshopItemViewModel, processors);
            DataContext = _vm;
            InitializeComponent();

            Loaded += PublishWindow_Loaded;
            Closing += PublishWindow_Closing;
        }

        private void PublishWindow_Closing(object sender, CancelEventArgs e)
        {
            // The close is cancelled unless the user answers Yes; when nothing is publishing, the
            // window closes without asking.
            if (_vm.IsPublishing && ModernMessageBox.Show(MessageBoxTemplates.CancelModPublishing, "") != MessageBoxResult.Yes)
            {
                e.Cancel = true;
                return;
            }

            _vm.CloseWindow.Execute(null);
        }

        private void PublishWindow_Loaded(object sender, RoutedEventArgs e)
        {
            _vm.PublishItem.Execute(null);
        }

        protected override void InitPlacement() => _PlacementSetting = Settings.Default.PublishWindowPlacement = new WindowPlacementRef();

        private void ButtonBase_OnClick(object sender, RoutedEventArgs e)
        {
            // Hands back success or failure as the dialog result before closing.
            DialogResult = _vm.IsCompletedSuccessfully;
            Close();
        }
    }
}
