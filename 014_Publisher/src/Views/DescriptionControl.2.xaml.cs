/*
 * A WPF user control for editing a description with bracket-style markup. It exposes the edited
 * workshop item as a dependency property, and its toolbar handlers wrap the text box selection in
 * tags, insert a link or open formatting help.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace Publisher.Views
{
    /// <summary>
    ///     Interaction logic for DescriptionControl.xaml
    /// </summary>
    public partial class DescriptionControl
    {
        /// <summary>
        /// Registered so XAML can bind PublishedItem; its default value is null.
        /// </summary>
        public static readonly DependencyProperty PublishedItemProperty = DependencyProperty.Register(
                "PublishedItem",
                typeof(WorkshopItemViewModel),
                typeof(DescriptionControl),
                new PropertyMetadata(default(WorkshopItemViewModel))
            );

        public WorkshopItemViewModel PublishedItem
        {
            get { return (WorkshopItemViewModel)GetValue(PublishedItemProperty); }
            set { SetValue(PublishedItemProperty, value); }
        }

        public DescriptionControl()
        {
            InitializeComponent();
        }

        private void AddSimpleTagButtonClick(object sender, RoutedEventArgs e)
        {
            var button = sender as Button;

            if (button != null)
            {
                var originalPosition = TextBox.SelectionStart;
                var originalLength = TextBox.SelectionLength;

                // The tag name comes from the clicked button's Tag; for example, Tag "b" with
                // selection "hi" gives "[b]hi[/b]".
                TextBox.SelectedText = string.Format("[{0}]{1}[/{0}]", button.Tag as string, TextBox.SelectedText ?? "");

                // Moves the selection past the opening "[tag]", which adds the tag length plus 2,
                // so with "b" the start shifts by 3 and the same text stays selected inside the
                // tags.
                TextBox.SelectionStart = originalPosition + ((string)button.Tag).Length + 2;
                TextBox.SelectionLength = originalLength;

                TextBox.Focus();
            }
        }

        private void LinkFormatButton_OnClick(object sender, RoutedEventArgs e)
        {
            // An empty or whitespace selection is replaced by placeholder text wrapped in the url
            // tag.
            TextBox.SelectedText = string.Format(
                    "[url=http://telvirix.com]{0}[/url]",
                    string.IsNullOrWhiteSpace(TextBox.SelectedText) ? "link text" : TextBox.SelectedText
            );
        }

        private void HelpButtonClick(object sender, RoutedEventArgs e)
        {
            try
            {
                // Any exception from starting the process is swallowed, so a failure here never
                // escapes the click handler.
                System.Diagnostics.Process.Start("https://steamcommunity.com/comment/ForumTopic/formattinghelp");
            }
            catch (Exception)
            {
            }
        }
    }
}
