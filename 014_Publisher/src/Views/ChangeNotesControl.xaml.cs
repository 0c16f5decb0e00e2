/*
 * Change-notes editor control. It exposes the item being published as a bindable property and
 * turns a hyperlink click into a plain ChangePboLinkClicked event for its owner.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;

namespace Publisher.Views
{
    /// <summary>
    /// Логика взаимодействия для ChangeNotesControl.xaml
    /// </summary>
    public partial class ChangeNotesControl : UserControl
    {
        public event System.EventHandler ChangePboLinkClicked;


        public WorkshopItemViewModel PublishedItem
        {
            get { return (WorkshopItemViewModel)this.GetValue(PublishedItemProperty); }
            set { this.SetValue(PublishedItemProperty, value); }
        }

        /// <summary>
        /// Defaults to null until the owner sets or binds the item.
        /// </summary>
        public static readonly DependencyProperty PublishedItemProperty =
            DependencyProperty.Register("PublishedItem", typeof(WorkshopItemViewModel), typeof(ChangeNotesControl), new PropertyMetadata(null));

        public ChangeNotesControl()
        {
            this.InitializeComponent();
        }
        

        protected virtual void OnChangePboLinkClicked()
        {
            // The handler is copied to a local first, so a handler removed on another thread
            // between the check and the call cannot cause a null invocation.
            System.EventHandler handler = this.ChangePboLinkClicked;
            if (handler != null)
            {
                handler(this, System.EventArgs.Empty);
            }
        }

        private void Hyperlink_OnRequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            this.OnChangePboLinkClicked();
        }
    }
}
