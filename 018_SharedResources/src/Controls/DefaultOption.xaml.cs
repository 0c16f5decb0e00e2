using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Markup;
using log4net;
using Utils;

namespace SharedResources.Controls
{
    /// <summary>
    /// A UI class that can have a default value that may or may not be set in the processing
    /// logic or set to a user value.  Example usage is in the scan/path settings
    /// </summary>
    [TemplatePart(Name = "DefaultToggle_PART", Type = typeof(ToggleButton))]
    [TemplatePart(Name = "TextBox_PART", Type = typeof(TextBox))]
    [TemplatePart(Name = "ChangeTextBtn_PART", Type = typeof(ButtonBase))]
    [ContentProperty("Text")]
    [SuppressMessage("ReSharper", "HollowTypeName")]
    public partial class DefaultOption
    {
        /// <summary>
        /// The name of the data item to be shown on the UI/logged.<para/>
        /// Example: Work Folder:
        /// </summary>
        public string OptionName
        {
            get => (string)GetValue(OptionNameProperty);
            set => SetValue(OptionNameProperty, value);
        }

        /// <summary>
        /// The default text for the option<para/>
        /// Example: Default Value:
        /// </summary>
        public string DefaultText
        {
            get => (string)GetValue(DefaultTextProperty);
            set => SetValue(DefaultTextProperty, value);
        }

        /// <summary>
        /// The user input text if the default is not used<para/>
        /// Example: a network scan folder path
        /// </summary>
        public string Text
        {
            get => (string)GetValue(TextProperty);
            set
            {
                SetValue(TextProperty, value);
                // Before OnApplyTemplate has run _pathTextBox is null, and the copy is made there
                // instead. Bindings and XAML set TextProperty directly and skip this copy.
                if (_pathTextBox != null)
                    _pathTextBox.Text = value;
            }
        }

        /// <summary>
        /// True if using the default option, false if using user supplied text
        /// </summary>
        public bool IsDefault
        {
            get => (bool)GetValue(IsDefaultProperty);
            set => SetValue(IsDefaultProperty, value);
        }

        private static readonly ILog Logger = LogManager.GetLogger(nameof(DefaultOption));
        /// <summary>
        /// Text and IsDefault bind two-way by default, so changes flow back to the bound source
        /// without Mode=TwoWay.
        /// </summary>
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(DefaultOption), new FrameworkPropertyMetadata(default(String),FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty IsDefaultProperty = DependencyProperty.Register("IsDefault", typeof(bool), typeof(DefaultOption), new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty DefaultTextProperty = DependencyProperty.Register("DefaultText", typeof(string), typeof(DefaultOption));
        public static readonly DependencyProperty OptionNameProperty = DependencyProperty.Register("OptionName", typeof(string), typeof(DefaultOption));
        public event EventHandler<RoutedEventArgs> ChangeClick;

        private TextBox _pathTextBox;

        public DefaultOption()
        {
            InitializeComponent();
            Loaded += DefaultOption_Loaded;
        }

        private void DefaultOption_Loaded(object sender, RoutedEventArgs e)
        {
            // IsDefault starts true, so the default text replaces any bound Text on load. Going
            // through the CLR setter also copies it into the text box.
            if(IsDefault)
                Text = DefaultText;
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            // Only a CheckBox is hooked up, and only its Checked event. Unchecking leaves Text as
            // it is.
            if (GetTemplateChild("DefaultToggle_PART") is CheckBox useDefaultCheck)
            {
                useDefaultCheck.Checked += UseDefaultCheck_Checked;
            }
            if (GetTemplateChild("ChangeTextBtn_PART") is ButtonBase changeTextBtn)
            {
                changeTextBtn.Click += Button_Click;
            }

            // The text box part is required, and a template without it fails here. The toggle and
            // button parts are optional.
            _pathTextBox = GetTemplateChild("TextBox_PART") as TextBox;
            if (_pathTextBox == null)
            {
                throw new NullReferenceException("TextBox_PART is missing");
            }
            _pathTextBox.Text = Text;
        }

        private void UseDefaultCheck_Checked(object sender, RoutedEventArgs e)
        {
            Text = DefaultText;
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // Forwards the button's routed args, with this control as the sender.
            ChangeClick.Raise(this, e);
        }
    }
}
