/*
 * Code-behind for a modal about dialog whose OK button and version label come from the control
 * template. OnApplyTemplate looks up these named parts, wires the button to close the window and
 * adds the application version to the label. The constructor makes the application's main window
 * the owner.
 */
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Markup;
using SharedResources;
using Utils;

namespace AddonBuilder
{
    [TemplatePart(Name = OkBtn_PART, Type = typeof(ButtonBase))]
    [TemplatePart(Name = VersionLabel_PART, Type = typeof(Label))]
    public partial class AboutWindow : WindowBase, IComponentConnector
    {
        public AboutWindow()
        {
            InitializeComponent();
            Owner = Application.Current.MainWindow;
        }

        private const string OkBtn_PART = "OkBtn_PART";
        private const string VersionLabel_PART = "VersionLabel_PART";

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            var okBtn = (ButtonBase) GetTemplateChild(OkBtn_PART);
            okBtn.Click += OkBtn_Click;

            var versionLabel = (Label) GetTemplateChild(VersionLabel_PART);
            // Appends rather than replaces, so the template's label text stays as a prefix:
            // "About" becomes "About v" followed by the version string.
            versionLabel.Content = versionLabel.Content + " v" + Application.Current.GetVersion();
        }

        private void OkBtn_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void ExitBtn_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
    }
}
