namespace Publisher.Views
{
    /// <summary>
    ///     Interaction logic for StorageControl.xaml
    /// </summary>
    public partial class StorageControl
    {
        /// <summary>
        /// Only loads the XAML; the control defines no behaviour of its own.
        /// </summary>
        public StorageControl()
        {
            InitializeComponent();
        }
    }
}
