/*
 * User control that shows change notes for the item in the PublishedItem dependency property.
 * Clicking its hyperlink does not navigate; it raises ChangePboLinkClicked so that the host
 * decides what happens.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;

namespace Publisher.Views
{
    /// <summary>
    /// Interaction logic for ChangeNotesControl.xaml
    /// </summary>
    public partial class ChangeNotesControl
    {
        /// <summary>
        /// The default is null, so the control has no item until one is bound or set.
        /// </summary>
        public static readonly DependencyProperty PublishedItemProperty = DependencyProperty.Register("PublishedItem", typeof(WorkshopItemViewModel), typeof(ChangeNotesControl), new PropertyMetadata(null));

        public WorkshopItemViewModel PublishedItem
        {
            get
            {
                return (WorkshopItemViewModel)GetValue(PublishedItemProperty);
            }
            set
            {
                SetValue(PublishedItemProperty, value); 
            }
        }

        public event System.EventHandler ChangePboLinkClicked;
        public ChangeNotesControl()
        {
            InitializeComponent();
        }

        protected virtual void OnChangePboLinkClicked()
        {
            // The handler is copied to a local variable first, so an unsubscribe between the null
            // check and the call cannot cause a NullReferenceException.
            System.EventHandler handler = ChangePboLinkClicked;
            if (handler != null)
            {
                handler(this, System.EventArgs.Empty);
            }
        }

        private void Hyperlink_OnRequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            // The link's URI is ignored; only the event is raised.
            OnChangePboLinkClicked();
        }
    }
}
