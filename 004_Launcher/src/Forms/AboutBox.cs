using System.Diagnostics;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Launcher.Themes;

namespace Launcher.Forms
{
    /// <summary>The program's name, version and copyright from its assembly.</summary>
    public class AboutBox : Form
    {
        public AboutBox()
        {
            var info = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
            Text = $"About {Application.ProductName}";
            var label = new Label
            {
                Text = $"{Application.ProductName}\nVersion {Application.ProductVersion}\n{info.LegalCopyright}",
                AutoSize = true,
                Location = new Point(12, 12)
            };
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(197, 80) };
            Controls.AddRange(new Control[] { label, ok });
            ClientSize = new Size(284, 115);
            AcceptButton = ok;
            Generic.Initialize(this, FormType.DialogBox);
        }
    }
}
