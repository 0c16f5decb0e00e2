/*
 * Main window that sets a MainViewModel as its data context and copies the view model's log
 * collection into a text box. The view model is created before InitializeComponent so bindings
 * find it. Saved settings are upgraded and then filled with defaults during construction, while
 * ViewLoaded and DPI scaling wait for the Loaded event. Window placement is stored in application
 * settings.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using log4net;
using SharedResources;

namespace AddonBuilder
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : ResizeableWindowBase
    {
        private readonly MainViewModel _mainViewModel;

        private static readonly ILog Logger = LogManager.GetLogger( "MainWindow" );

        public MainWindow()
        {
            _mainViewModel = new MainViewModel();
            DataContext = _mainViewModel;

            InitializeComponent();
            // Errors on load are logged and then rethrown.
            Loaded += (s, e) =>
            {
                try
                {
                    _mainViewModel.ViewLoaded();
                    HandleDpiScaling();
                }
                catch ( Exception ex )
                {
                    Logger.Error( ex );
                    throw;
                }
            };
            _mainViewModel.UpgradeSettingsFromPreviousVersion();
            _mainViewModel.UpdateSettingsWithDefaults();
            _mainViewModel.LogMessages.CollectionChanged += LogMessagesOnCollectionChanged;
        }

        private void LogMessagesOnCollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            //NOTE this MUST be done this way instead of using a ListView because we want to be able to find and copy/paste text from the log. ListView just won't let us do this easily.
            var logTextBox = Resources[ "LogTextBox" ] as TextBox;
            if( logTextBox != null )
            {
                if( e.Action == System.Collections.Specialized.NotifyCollectionChangedAction.Add )
                {
                    // Only NewItems[0] is rendered, and it must be a LoggingEvent or the cast
                    // throws.
                    var item = ( log4net.Core.LoggingEvent )e.NewItems[ 0 ];
                    logTextBox.AppendText( item.RenderedMessage );
                    logTextBox.AppendText( Environment.NewLine );
                    logTextBox.ScrollToEnd();
                }
                else if( e.Action == System.Collections.Specialized.NotifyCollectionChangedAction.Reset )
                {
                    // A Reset of the collection empties the text box as well.
                    logTextBox.Clear();
                }
            }
        }

        private void HandleDpiScaling()
        {
            var hwndSource = PresentationSource.FromVisual( this );
            if( hwndSource != null && hwndSource.CompositionTarget != null )
            {
                // Max with 1 means the window only ever grows. For example, at 150% scaling M11 is
                // 1.5, so a width of 800 becomes 1200.
                Width *= Math.Max( 1, hwndSource.CompositionTarget.TransformToDevice.M11 );
                Height *= Math.Max( 1, hwndSource.CompositionTarget.TransformToDevice.M22 );
            }
        }

        protected override SharedResources.WindowPlacementData LoadPlacementSettings()
        {
            return Properties.Settings.Default.MainWindowPlacement2;
        }


        protected override void SavePlacementSettings(SharedResources.WindowPlacementData placementData)
        {
            // Settings are saved straight away, before the base class handles the placement.
            Properties.Settings.Default.MainWindowPlacement2 = placementData;
            Properties.Settings.Default.Save();

            base.SavePlacementSettings( placementData );
        }
    }
}
