namespace Publisher.Views
{
    /// <summary>
    ///     Interaction logic for MainWindowFooterControl.xaml
    /// </summary>
    public partial class MainWindowFooterControl
    {
        /// <summary>
        /// Only loads the XAML; the footer defines no behaviour of its own.
        /// </summary>
        public MainWindowFooterControl()
        {
            InitializeComponent();
        }
    }
}
