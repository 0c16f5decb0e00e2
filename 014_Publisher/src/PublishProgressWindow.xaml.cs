namespace Publisher
{
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows;

    using SharedResources;

    /// <summary>
    /// Логика взаимодействия для PublishProgressWindow.xaml
    /// </summary>
    public partial class PublishProgressWindow : WindowBase
    {
        private readonly PublishProgressViewModel _vm;

        internal PublishProgressWindow(ISteamFacade api, WorkshopItemViewModel workshopItemViewModel, IEnumerable<IModContentProcessor> processors)
        {
            this._vm = new PublishProgressViewModel(api, workshopItemViewModel, processors);
            // Set before InitializeComponent, so bindings resolve against the view model while the
            // XAML loads.
            this.DataContext = this._vm;
            this.InitializeComponent();
            // Publishing starts once the window is loaded, not in the constructor.
            this.Loaded += this.PublishWindow_Loaded;
            this.Closing += this.PublishWindow_Closing;
        }

        /// <summary>
        /// Closing while the facade still reports an upload in progress asks the user to confirm.
        /// Any answer other than Yes keeps the window open and the upload running.
        /// </summary>
        private void PublishWindow_Closing(object sender, CancelEventArgs e)
        {
            if (this._vm.IsPublishing && ModernMessageBox.Show(MessageBoxTemplates.CancelModPublishing, "") != MessageBoxResult.Yes)
            {
                e.Cancel = true;
                return;
            }

            // Runs on every close, whether from the button or the title bar.
            this._vm.CloseWindow.Execute(null);
        }

        private void PublishWindow_Loaded(object sender, RoutedEventArgs e)
        {
            this._vm.PublishItem.Execute(null);
        }

        protected override void InitPlacement()
        {
            // The same new placement object is stored in settings and used here, so no earlier
            // position is restored.
            this._PlacementSetting = Properties.Settings.Default.PublishWindowPlacement = new WindowPlacementRef();
        }

        private void ButtonBase_OnClick(object sender, RoutedEventArgs e)
        {
            // The caller's ShowDialog returns true only when publishing completed successfully.
            this.DialogResult = this._vm.IsCompletedSuccessfully;
            this.Close();
        }
    }
}
