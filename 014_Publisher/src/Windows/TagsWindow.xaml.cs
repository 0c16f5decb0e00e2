/*
 * Window that binds to a supplied TagsViewModel and closes itself when the view model raises
 * RequestClose. DataContext is set before InitializeComponent, so bindings see the view model
 * immediately.
 */
using System.Windows;

using Publisher.ViewModels;

using SharedResources.Mvvm;

namespace Publisher.Windows
{
    /// <summary>
    /// Interaction logic for TagsWindow.xaml
    /// </summary>
    public partial class TagsWindow
    {
        private readonly TagsViewModel _vm;
        public TagsWindow(TagsViewModel vm)
        {
            _vm = vm;
            DataContext = _vm;

            _vm.RequestClose += (sender, args) => this.Close();

            InitializeComponent();
        }
    }
}
