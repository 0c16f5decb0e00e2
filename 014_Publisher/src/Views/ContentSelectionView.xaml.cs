namespace Publisher.Views
{
    using System.Windows.Controls;

    /// <summary>
    /// Логика взаимодействия для ContentSelectionView.xaml
    /// </summary>
    public partial class ContentSelectionView : UserControl
    {
        /// <summary>
        /// This code-behind only loads the XAML and holds no logic of its own.
        /// </summary>
        public ContentSelectionView()
        {
            this.InitializeComponent();
        }
    }
}
