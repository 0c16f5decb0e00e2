/*
 * A themed modal window that stands in for the system message box. Each static Show overload
 * builds the window, blocks in ShowDialog and returns _result once the window closes. The result
 * arrives by one of two paths. The Closing handler DefaultClose stores the mode's fallback answer.
 * A click in the PART_Buttons control stores the clicked answer, unsubscribes DefaultClose and
 * then closes, so the fallback never overwrites a real choice. The template overloads format the
 * body and caption with string.Format and pass custom button captions to the buttons control when
 * the window's template is applied.
 */
using System;
using System.ComponentModel;
using System.Text;
using System.Windows;
using System.Windows.Input;
using Utils;

namespace SharedResources
{
    [TemplatePart(Name = "PART_Buttons", Type = typeof(MessageBoxButtons))]
    public class ModernMessageBox : Window
    {
        public string Caption { get; set; }
        public string Message { get; set; }
        public ICommand CopyToClipboard { get; private set; }

        public MessageBoxButton Buttons { get; set; }
        public MessageBoxImage Image { get; set; }

        const string ButtonsPartName = "PART_Buttons";

        private MessageBoxButtons _buttons;
        /// <summary>
        /// Holds MessageBoxResult.None until either DefaultClose or a button click assigns it.
        /// </summary>
        private MessageBoxResult _result;


        /// <summary>
        /// Set only by the template-based Show overloads, through an object initializer. That
        /// initializer runs after the constructor and before ShowDialog, so the value is present
        /// when OnApplyTemplate reads it.
        /// </summary>
        private MessageBoxTemplate _template;

        // The default template (Themes/Generic.xaml) is found by this key.
        static ModernMessageBox()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(ModernMessageBox), new FrameworkPropertyMetadata(typeof(ModernMessageBox)));
        }

        private ModernMessageBox(Window owner, string message, string caption, MessageBoxButton buttons,
            MessageBoxImage image)
        {
            Message = message;
            Caption = caption;
            Buttons = buttons;
            Image = image;

            CopyToClipboard = new RelayCommand((() => CopyMessageToClipboard()));
            Owner = owner;
            
            WindowStartupLocation = WindowStartupLocation.CenterOwner;

            // Subscribed in the constructor so that any way of closing the window still produces a
            // result.
            Closing += DefaultClose;

            KeyDown += OnKeyDown;
        }

        private void CopyMessageToClipboard()
        {
            var sb = new StringBuilder();
            // The copied text lists the message, the caption and the button mode's name (for
            // example "YesNo"), each preceded by a dashed separator line.
            sb.AppendLine("--------------------------------")
                .AppendLine(Message)
                .AppendLine("--------------------------------")
                .AppendLine(Caption)
                .AppendLine("--------------------------------")
                .AppendLine(Buttons.ToString());
            ClipboardUtils.SetTextToClipboardSafe(sb.ToString());
        }

        private void OnKeyDown(object sender, KeyEventArgs e)
        {
            // Any modifier set that includes Ctrl counts, so Ctrl+Shift+C also copies.
            if ((Keyboard.Modifiers & (ModifierKeys.Control)) == ModifierKeys.Control)
                if (e.Key == Key.C)
                    CopyToClipboard.Execute(null);
        }

        /// <summary>
        /// The shortest form: no owner, an OK button only and no image, so the result is always OK.
        /// </summary>
        public static MessageBoxResult Show(string message,
                                            string caption)
        {
            var messageBoxWin = new ModernMessageBox(null, message, caption, MessageBoxButton.OK, MessageBoxImage.None);
            messageBoxWin.ShowDialog();
            return messageBoxWin._result;
        }

        public static MessageBoxResult Show([CanBeNull] Window owner,
                                            string message,
                                            string caption,
                                            MessageBoxButton buttons,
                                            MessageBoxImage image)
        {
            var messageBoxWin = new ModernMessageBox(owner, message, caption, buttons, image);
            messageBoxWin.ShowDialog();
            return messageBoxWin._result;
        }

        public static MessageBoxResult Show(MessageBoxTemplate template,
                                            params object[] args)
        {
            // Body and Caption are format strings. For example, Body "Delete {0}?" with args
            // "a.txt" shows "Delete a.txt?". string.Format throws FormatException when a
            // placeholder index exceeds the number of args.
            var messageBoxWin = new ModernMessageBox(null, string.Format(template.Body, args),
                string.Format(template.Caption, args), template.Buttons, template.Image) {_template = template};
            messageBoxWin.ShowDialog();
            return messageBoxWin._result;
        }

        public static MessageBoxResult Show([CanBeNull] Window owner,
                                            MessageBoxTemplate template,
                                            params object[] args)
        {
            var messageBoxWin = new ModernMessageBox(owner, string.Format(template.Body, args),
                string.Format(template.Caption, args), template.Buttons, template.Image) {_template = template};
            messageBoxWin.ShowDialog();
            return messageBoxWin._result;
        }

        private void DefaultClose(object s, CancelEventArgs e)
        {
            _result = GetDefaultResult();
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            _buttons = (MessageBoxButtons)GetTemplateChild(ButtonsPartName);
            if (_buttons != null)
            {
                // Will override defult result if user close the wingow
                _buttons.Click += (s, e) =>
                                  {
                                      _result = e.Result;
                                      // Unsubscribing before Close stops DefaultClose from
                                      // replacing e.Result with the fallback during the Closing
                                      // event that Close raises.
                                      Closing -= DefaultClose;
                                      Close();
                                  };

                // Caption overrides exist only for template-based boxes. A null caption here falls
                // back to the built-in strings in MessageBoxButtons.
                if (_template != null)
                {
                    _buttons.OkContent = _template.OkContent;
                    _buttons.YesContent = _template.YesContent;
                    _buttons.NoContent = _template.NoContent;
                    _buttons.CancelContent = _template.CancelContent;
                }
            }
        }

        /// <summary>
        /// This is the answer used when the window closes without a button click. It is the
        /// negative choice where one exists: closing a YesNo box yields No, while an OK box yields
        /// OK. Any other mode value throws inside the Closing event.
        /// </summary>
        private MessageBoxResult GetDefaultResult()
        {
            switch (Buttons)
            {
                case MessageBoxButton.OK:
                    return MessageBoxResult.OK;
                case MessageBoxButton.OKCancel:
                    return MessageBoxResult.Cancel;
                case MessageBoxButton.YesNo:
                    return MessageBoxResult.No;
                case MessageBoxButton.YesNoCancel:
                    return MessageBoxResult.Cancel;
                default:
                    throw new ArgumentOutOfRangeException();
            }
        }
    }
}
