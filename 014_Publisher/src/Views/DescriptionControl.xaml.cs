/*
 * Description editor control. Its toolbar buttons wrap the text box selection in bracketed
 * formatting tags, and a help button opens a formatting help page in the browser.
 */
namespace Publisher.Views
{
    using System;
    using System.Diagnostics;
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    /// Логика взаимодействия для DescriptionControl.xaml
    /// </summary>
    public partial class DescriptionControl : UserControl
    {
        public WorkshopItemViewModel PublishedItem
        {
            get
            {
                return (WorkshopItemViewModel)this.GetValue(PublishedItemProperty);
            }
            set
            {
                this.SetValue(PublishedItemProperty, value);
            }
        }

        public static readonly DependencyProperty PublishedItemProperty =
            DependencyProperty.Register("PublishedItem", typeof(WorkshopItemViewModel), typeof(DescriptionControl), new PropertyMetadata(null));

        public DescriptionControl()
        {
            this.InitializeComponent();
        }

        private void AddSimpleTagButtonClick(object sender, RoutedEventArgs e)
        {
            var button = sender as Button;
            if (button != null)
            {
                int selectionStart = this.TextBox.SelectionStart;
                int selectionLen = this.TextBox.SelectionLength;
                // Button.Tag names the tag, so with Tag "b" and "hi" selected, the selection
                // becomes "[b]hi[/b]".
                this.TextBox.SelectedText = string.Format("[{0}]{1}[/{0}]", button.Tag as string, this.TextBox.SelectedText ?? "");
                // Skips the opening tag, its name plus two brackets, so the original text is
                // reselected. For example, start 5 with tag "b" becomes 8, and the length stays 2.
                this.TextBox.SelectionStart = selectionStart + ((string)button.Tag).Length + 2;
                this.TextBox.SelectionLength = selectionLen;
                this.TextBox.Focus();
            }
        }

        private void LinkFormatButton_OnClick(object sender, RoutedEventArgs e)
        {
            // An empty or whitespace selection is replaced by placeholder link text. The address
            // written is the same fixed text every time.
            this.TextBox.SelectedText = string.Format("[url=http://studio.example]{0}[/url]", string.IsNullOrWhiteSpace(this.TextBox.SelectedText) ? "link text" : this.TextBox.SelectedText);
        }

        private void HelpButtonClick(object sender, RoutedEventArgs e)
        {
            try
            {
                // Any failure to start the browser is swallowed, so the click then has no further
                // effect.
                Process.Start("https://steamcommunity.com/comment/ForumTopic/formattinghelp");
            }
            catch (Exception)
            {
                // ignored
            }
        }
    }
}
