/*
 * Code-behind for the options dialog. The constructor builds and loads an OptionsViewModel, then
 * sets it as DataContext before InitializeComponent so the bindings resolve against it. When the
 * view model raises RequestClose, the window closes with the result it carries. Two click handlers
 * let the user browse for an executable or an exclude list and write the chosen path into the
 * DefaultOption control that raised the click.
 */
using System.Windows;
using log4net;
using Microsoft.Win32;
using SharedResources.Controls;

namespace AddonBuilder
{
    public partial class OptionsWindow
    {
        private static readonly ILog Logger = LogManager.GetLogger("OptionsWindow");

        private readonly OptionsViewModel _viewModel;

        public OptionsWindow()
        {
            _viewModel = new OptionsViewModel();
            _viewModel.RequestClose += ViewModelOnRequestClose;
            _viewModel.Load();

            DataContext = _viewModel;
            InitializeComponent();

            // The main window becomes the owner so the dialog stays above it.
            Owner = Application.Current.MainWindow;
        }

        private void ViewModelOnRequestClose(object sender, RequestCloseDialogEventArgs e)
        {
            DialogResult = e.DialogResult;
            Close();
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

        }

        private void ChangeExeOption_Click(object sender, RoutedEventArgs e)
        {
            // The cast requires that the handler be attached to a DefaultOption control. When the
            // file dialog is cancelled, the control's text is left unchanged.
            var defaultOption = (DefaultOption) sender;
            string fileName;
            if (SelectFile(out fileName, "Application (*.exe)|*.exe"))
            {
                defaultOption.Text = fileName;
            }
        }

        private void ChangeExcludeFile_Click(object sender, RoutedEventArgs e)
        {
            var defaultOption = (DefaultOption) sender;
            string fileName;
            if (SelectFile(out fileName, "Plain text (*.lst)|*.lst"))
            {
                defaultOption.Text = fileName;
            }
        }

        private static bool SelectFile(out string filename, string filter)
        {
            var ofd = new OpenFileDialog
            {
                Filter = filter
            };

            // ShowDialog returns a nullable bool. Only an explicit false counts as cancelled here.
            if (ofd.ShowDialog() == false)
            {
                Logger.Debug("user closed open file dialog");
                filename = null;
                return false;
            }

            filename = ofd.FileName;
            return true;
        }
    }
}
