/*
 * Window with a tab control that opens on the tab chosen by the mode passed in.
 */
namespace Publisher.Windows
{
    using System.Windows;

    /// <summary>
    /// Логика взаимодействия для InfoWindow.xaml
    /// </summary>
    public partial class InfoWindow : Window
    {
        public InfoWindow(InfoWindowMode mode)
        {
            this.InitializeComponent();
            // Info selects the first tab and Links the second; any other value keeps whatever tab
            // the XAML selects.
            switch (mode)
            {
                case InfoWindowMode.Info:
                    this.TabControl.SelectedIndex = 0;
                    break;
                case InfoWindowMode.Links:
                    this.TabControl.SelectedIndex = 1;
                    break;
            }
        }
    }
}
