/*
 * Code-behind for the licence agreement view. Hyperlink navigation requests go, as URI strings, to
 * the OpenWebPage command of the PublisherViewModel DataContext.
 */
using System.Windows.Navigation;

namespace Publisher.Views
{
    /// <summary>
    ///     Interaction logic for LicenceAgreementControl.xaml
    /// </summary>
    public partial class LicenceAgreementControl
    {
        public LicenceAgreementControl()
        {
            InitializeComponent();
        }

        private void Hyperlink_OnRequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            var vm = (PublisherViewModel)DataContext;
            vm.OpenWebPage.Execute(e.Uri.ToString());
        }
    }
}
