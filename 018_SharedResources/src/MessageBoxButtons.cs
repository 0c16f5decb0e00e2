/*
 * A control that shows up to three template buttons and turns their clicks into a MessageBoxResult
 * according to the MessageBoxButton mode. OnApplyTemplate finds the parts and subscribes each
 * click to raise Click with the result that button stands for. It then calls SetButtonsContent to
 * hide unused buttons, set captions and mark the default and cancel buttons. Choices fill from the
 * right: the third button is the last choice in every mode (OK, Cancel or No), and the first is
 * shown only for YesNoCancel. The mode is read again at click time. Captions and visibility,
 * however, are set only while the template is applied.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using Utils;

namespace SharedResources
{
    /// <summary>
    /// Carries the result that the clicked button stands for in the current mode.
    /// </summary>
    public class MessageBoxButtonsArgs : EventArgs
    {
        public MessageBoxResult Result { get; set; }
    }

    [TemplatePart(Name = "PART_Button1", Type = typeof(ButtonBase))]
    [TemplatePart(Name = "PART_Button2", Type = typeof(ButtonBase))]
    [TemplatePart(Name = "PART_Button3", Type = typeof(ButtonBase))]
    public class MessageBoxButtons : Control
    {
        const string Button1PartName = "PART_Button1";
        const string Button2PartName = "PART_Button2";
        const string Button3PartName = "PART_Button3";

        /// <summary>
        /// Template parts looked up in OnApplyTemplate. Each is null if the template lacks that
        /// part.
        /// </summary>
        private ButtonBase _first;
        private ButtonBase _second;
        private ButtonBase _third;

        // The default template (Themes/Generic.xaml) is found by this key.
        static MessageBoxButtons()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(MessageBoxButtons), new FrameworkPropertyMetadata(typeof(MessageBoxButtons)));
        }

        public static DependencyProperty ButtonStyleProperty =
            DependencyProperty.Register("ButtonStyle", typeof(Style), typeof(MessageBoxButtons));

        public Style ButtonStyle
        {
            get { return (Style)GetValue(ButtonStyleProperty); }
            set { SetValue(ButtonStyleProperty, value); }
        }

        /// <summary>
        /// Selects which buttons show and what each click reports. Its default is
        /// MessageBoxButton.OK, the enum's default value.
        /// </summary>
        public static DependencyProperty MessageBoxButtonProperty =
            DependencyProperty.Register("MessageBoxButton", typeof(MessageBoxButton), typeof(MessageBoxButtons));

        public MessageBoxButton MessageBoxButton
        {
            get { return (MessageBoxButton)GetValue(MessageBoxButtonProperty); }
            set { SetValue(MessageBoxButtonProperty, value); }
        }

        public event EventHandler<MessageBoxButtonsArgs> Click;

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            _first = (ButtonBase)GetTemplateChild(Button1PartName);
            if (_first != null)
            {
                // The first button reports Yes only in YesNoCancel mode. In every other mode it is
                // collapsed and raises nothing.
                _first.Click += (s, e) =>
                {
                    switch (MessageBoxButton)
                    {
                        case MessageBoxButton.YesNoCancel:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.Yes });
                            break;
                    }
                };
            }

            _second = (ButtonBase)GetTemplateChild(Button2PartName);
            if (_second != null)
            {
                // The second button reports OK for OKCancel, Yes for YesNo and No for YesNoCancel.
                // In OK mode it is collapsed and raises nothing.
                _second.Click += (s, e) =>
                {
                    switch (MessageBoxButton)
                    {
                        case MessageBoxButton.OKCancel:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.OK });
                            break;

                        case MessageBoxButton.YesNo:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.Yes });
                            break;
                        case MessageBoxButton.YesNoCancel:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.No });
                            break;
                    }
                };
            }

            _third = (ButtonBase)GetTemplateChild(Button3PartName);
            if (_third != null)
            {
                // The third button always holds the last choice. For example, a YesNo box reports
                // No here and an OKCancel box reports Cancel.
                _third.Click += (s, e) =>
                {
                    switch (MessageBoxButton)
                    {
                        case MessageBoxButton.OK:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.OK });
                            break;

                        case MessageBoxButton.OKCancel:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.Cancel });
                            break;

                        case MessageBoxButton.YesNo:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.No });
                            break;
                        case MessageBoxButton.YesNoCancel:
                            Click.Raise(this, new MessageBoxButtonsArgs() { Result = MessageBoxResult.Cancel });
                            break;
                    }
                };
            }

            // Runs after all three lookups, because it writes to each button field directly.
            SetButtonsContent();
        }

        /// <summary>
        /// These are plain CLR properties, not dependency properties, so changing them after the
        /// template is applied does not update the captions. Null values fall back to the text in
        /// Strings.
        /// </summary>
        public object OkContent { get; set; }
        public object YesContent { get; set; }
        public object NoContent { get; set; }
        public object CancelContent { get; set; }

        private void SetButtonsContent()
        {
            // The third button gets IsCancel in every mode, so Escape clicks it. In OK mode this
            // means Escape reports OK, and in OKCancel it reports Cancel.
            SetCancelButton(_third);
            switch (MessageBoxButton)
            {
                case MessageBoxButton.OK:
                    // In OK mode only the third button stays visible. It shows OK and is also the
                    // default, so Enter selects it.
                    _first.Visibility = Visibility.Collapsed;
                    _second.Visibility = Visibility.Collapsed;
                    
                    _third.Content = OkContent ?? Strings.Button_OK;

                    SetDefaultButton(_third);
                    break;

                // The second and third buttons show OK and Cancel. OK is the default for Enter,
                // and Cancel responds to Escape.
                case MessageBoxButton.OKCancel:
                    _first.Visibility = Visibility.Collapsed;

                    _second.Content = OkContent ?? Strings.Button_OK;
                    _third.Content = CancelContent ?? Strings.Button_Cancel;
                    
                    SetDefaultButton(_second);
                    break;

                case MessageBoxButton.YesNo:
                    _first.Visibility = Visibility.Collapsed;

                    _second.Content = YesContent ?? Strings.Button_Yes;
                    _third.Content = NoContent ?? Strings.Button_No;

                    SetDefaultButton(_second);
                    break;
                // All three buttons are visible. Enter gives Yes through the first button, and
                // Escape gives Cancel through the third.
                case MessageBoxButton.YesNoCancel:
                    _first.Content = YesContent ?? Strings.Button_Yes;
                    _second.Content = NoContent ?? Strings.Button_No;

                    _third.Content = CancelContent ?? Strings.Button_Cancel;

                    SetDefaultButton(_first);
                    break;
            }
        }

        /// <summary>
        /// Only Button has IsDefault and IsCancel. A part that is some other ButtonBase is left
        /// unchanged by these two helpers.
        /// </summary>
        void SetDefaultButton(ButtonBase buttonBase)
        {
            var btnControl = buttonBase as Button;
            if (btnControl != null) btnControl.IsDefault = true;
        }

        void SetCancelButton(ButtonBase buttonBase)
        {
            var btnControl = buttonBase as Button;
            if (btnControl != null)
                btnControl.IsCancel = true;
        }
    }
}
