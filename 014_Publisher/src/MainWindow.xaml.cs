namespace Publisher
{
    #region

    using System;
    using System.Linq;
    using System.Windows;
    using System.Windows.Navigation;
    using Properties;
    using SharedResources;
    using log4net;

    #endregion

    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : ResizeableWindowBase
    {
        private static readonly ILog Logger = LogManager.GetLogger("Publisher");

        /// <summary>
        /// The view model
        /// </summary>
        private readonly PublisherViewModel _viewModel = new PublisherViewModel();

        /// <summary>
        /// Initializes a new instance of the <see cref="MainWindow"/> class.
        /// </summary>
        public MainWindow()
        {
            // The DataContext is assigned before InitializeComponent, so bindings resolve against
            // the view model as soon as they are created.
            this.DataContext = this._viewModel;
            InitializeComponent();

            this.Closed += this.MainWindow_Closed;
            this.Loaded += this.MainWindow_Loaded;
        }

        /// <summary>
        /// Handles the Loaded event of the MainWindow control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
        void MainWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Init runs once the window has loaded rather than in the constructor, so
            // PublisherMetadata and the other named elements already exist.
            this._viewModel.Init();

            // Only BiColumnDefinition columns raise OnWidthChanged, and plain ColumnDefinition
            // entries are skipped.
            foreach (BiColumnDefinition column in this.MainGrid.ColumnDefinitions.OfType<BiColumnDefinition>())
            {
                column.OnWidthChanged += this.COnOnWidthChanged;
            }
        }

        private void COnOnWidthChanged(object sender, EventArgs eventArgs)
        {
        }

        /// <summary>
        /// Handles the Closed event of the MainWindow control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void MainWindow_Closed(object sender, EventArgs e)
        {
            // This Closed handler runs inside base.OnClosed, after the settings save in the
            // OnClosed override.
            this._viewModel.Shutdown();
        }

        /// <summary>
        /// Handles the OnChangePboLinkClicked event of the ChangeNotesControl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ChangeNotesControl_OnChangePboLinkClicked(object sender, EventArgs e)
        {
            this.PublisherMetadata.EnterPbo();
        }

        /// <summary>
        /// Handles the SizeChanged event of the FrameworkElement control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.SizeChangedEventArgs"/> instance containing the event data.</param>
        private void FrameworkElement_OnSizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        private void MainWindow_OnSizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        /// <summary>
        /// Loads the placement settings.
        /// </summary>
        /// <returns></returns>
        protected override WindowPlacementData LoadPlacementSettings()
        {
            // Must read the same setting that SavePlacementSettings writes.
            return Settings.Default.MainWindowPlacement2;
        }

        /// <summary>
        /// Saves the placement settings.
        /// </summary>
        /// <param name="placementData">The placement data.</param>
        protected override void SavePlacementSettings(WindowPlacementData placementData)
        {
            Settings.Default.MainWindowPlacement2 = placementData;
            // Saved immediately, so the placement is persisted without waiting for the save on
            // close or exit.
            Settings.Default.Save();

            base.SavePlacementSettings(placementData);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Window.Closed"/> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.EventArgs"/> that contains the event data.</param>
        protected override void OnClosed(EventArgs e)
        {
            // This save happens before base.OnClosed raises Closed, so it precedes the view model
            // Shutdown. Changes made during Shutdown rely on the save in the application's Exit
            // handler.
            Settings.Default.Save();

            base.OnClosed(e);
        }

        /// <summary>
        /// Handles the RequestNavigate event of the Hyperlink control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Navigation.RequestNavigateEventArgs"/> instance containing the event data.</param>
        private void Hyperlink_OnRequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            // This relies on the constructor's DataContext assignment. Any other DataContext type
            // throws InvalidCastException here.
            PublisherViewModel viewModel = (PublisherViewModel)this.DataContext;
            // The URI is handed to the view model command as a string.
            viewModel.OpenWebPage.Execute(e.Uri.ToString());
        }
    }
}
