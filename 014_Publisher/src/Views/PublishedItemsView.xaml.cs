/*
 * Code-behind for the published items view. It exposes a CollectionViewSource dependency property
 * named ItemsSource, null by default, that callers can set or bind.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace Publisher.Views
{
    /// <summary>
    ///     Interaction logic for PublishedItemsView.xaml
    /// </summary>
    public partial class PublishedItemsView
    {
        public static readonly DependencyProperty ItemsSourceProperty = DependencyProperty.Register(
                "ItemsSource",
                typeof(CollectionViewSource),
                typeof(PublishedItemsView),
                new PropertyMetadata(default(CollectionViewSource))
            );

        /// <summary>
        /// Reads and writes go through the dependency property, so bindings and styles can supply
        /// the value.
        /// </summary>
        public CollectionViewSource ItemsSource
        {
            get { return (CollectionViewSource)GetValue(ItemsSourceProperty); }
            set { SetValue(ItemsSourceProperty, value); }
        }

        public PublishedItemsView()
        {
            InitializeComponent();
        }

        private void ButtonBase_OnClick(object sender, RoutedEventArgs e)
        {
        }
    }
}
