/*
 * Code-behind for the main window. It binds the window to a PublisherViewModel, calls Init once
 * the window has loaded, and calls Shutdown once it has closed. It also subscribes to width
 * changes of every BiColumnDefinition column in MainGrid. Window placement is stored in the
 * MainWindowPlacement2 user setting, and settings are saved when placement is stored and when the
 * window closes.
 */
using System.Linq;

using System.Windows;

using Microsoft.Win32;

using SharedResources;

using Utils;

using log4net;

namespace Publisher
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow
    {
        
        private readonly PublisherViewModel _viewModel = new PublisherViewModel();
        private static readonly ILog Logger = LogManager.GetLogger("Publisher");

        public MainWindow()
        {
            // DataContext is set before InitializeComponent so that bindings resolve against the
            // view model from the start.
            DataContext = _viewModel;

            InitializeComponent();
            
            Closed += MainWindow_Closed;
            Loaded += MainWindow_Loaded;
        }

        private void MainWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Init runs on Loaded rather than in the constructor, so the visual tree and MainGrid
            // exist when it and the column hookup run.
            _viewModel.Init();

            // Intercept the width changes in grid columns
            foreach (BiColumnDefinition cd in MainGrid.ColumnDefinitions.OfType<BiColumnDefinition>())
            {
                cd.OnWidthChanged += COnOnWidthChanged;
            }
        }

        private void COnOnWidthChanged(object sender, System.EventArgs eventArgs)
        {
        }

        private void MainWindow_Closed(object sender, System.EventArgs e)
        {
            // Closed fires after OnClosed below, so settings are already saved when the view model
            // shuts down.
            _viewModel.Shutdown();
        }

        private void ChangeNotesControl_OnChangePboLinkClicked(object sender, System.EventArgs e)
        {
            PublisherMetadata.EnterPbo();
        }

        private void FrameworkElement_OnSizeChanged(object sender, SizeChangedEventArgs e)
        {
            
        }

        private void MainWindow_OnSizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        protected override WindowPlacementData LoadPlacementSettings()
        {
            return Properties.Settings.Default.MainWindowPlacement2;
        }

        /// <summary>
        /// The placement is saved to disk immediately, before the base class handles it.
        /// </summary>
        protected override void SavePlacementSettings(WindowPlacementData placementData)
        {
            Properties.Settings.Default.MainWindowPlacement2 = placementData;
            Properties.Settings.Default.Save();

            base.SavePlacementSettings(placementData);
        }

        protected override void OnClosed(System.EventArgs e)
        {
            Properties.Settings.Default.Save();

            base.OnClosed(e);
        }

        /// <summary>
        /// DataContext must still be a PublisherViewModel here, or the cast throws. The link's URI
        /// is passed as a string to the OpenWebPage command.
        /// </summary>
        private void Hyperlink_OnRequestNavigate(object sender, System.Windows.Navigation.RequestNavigateEventArgs e)
        {
            ((PublisherViewModel)DataContext).OpenWebPage.Execute(e.Uri.ToString());
        }
    }
}
