/*
 * Code-behind for the options dialog. Its view model receives the window itself and closes it
 * through CloseRequested. The temp folder "change" click is forwarded to the view model.
 */
using System.Windows;

namespace Publisher
{
    /// <summary>
    /// Interaction logic for OptionsWindow.xaml
    /// </summary>
    public partial class OptionsWindow
    {
        private readonly OptionsViewModel _viewModel;

        public OptionsWindow()
        {
            // The handler is attached before DataContext is set, so a close request is never
            // missed once bindings exist.
            _viewModel = new OptionsViewModel(this);
            _viewModel.CloseRequested += _viewModel_CloseRequested;

            DataContext = _viewModel;
            InitializeComponent();
        }

        private void _viewModel_CloseRequested(object sender, System.EventArgs e)
        {
            Close();
        }

        private void tempDirCtrl_ChangeClick(object sender, RoutedEventArgs e)
        {
            _viewModel.SelectTempFolder();
        }
    }
}
