using System.Windows.Controls;

namespace Publisher.Views
{
    /// <summary>
    /// Логика взаимодействия для ItemHeaderControl.xaml
    /// </summary>
    public partial class ItemHeaderControl : UserControl
    {
        /// <summary>
        /// This code-behind only loads the XAML and holds no logic of its own.
        /// </summary>
        public ItemHeaderControl()
        {
            this.InitializeComponent();
        }
    }
}
