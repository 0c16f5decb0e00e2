using System;
using System.Drawing;
using System.Windows.Forms;
using Launcher.Themes;

namespace Launcher.Forms
{
    /// <summary>
    /// A message window that shows itself when created: modal unless told otherwise, with a warning
    /// icon for warnings. A null title gives the program's name.
    /// </summary>
    public class DialogBox : Form
    {
        public DialogBox(string title, string message, bool modal = true, bool warning = false)
        {
            Text = title ?? Application.ProductName;
            var icon = new PictureBox
            {
                Image = (warning ? SystemIcons.Warning : SystemIcons.Information).ToBitmap(),
                Location = new Point(12, 12),
                Size = new Size(32, 32)
            };
            var label = new Label { Text = message, AutoSize = true, MaximumSize = new Size(400, 0), Location = new Point(56, 12) };
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            ok.Click += (s, e) => Close();
            Controls.AddRange(new Control[] { icon, label, ok });
            ClientSize = new Size(Math.Max(280, label.PreferredWidth + 72), Math.Max(44, label.PreferredHeight + 12) + 44);
            ok.Location = new Point(ClientSize.Width - ok.Width - 12, ClientSize.Height - ok.Height - 10);
            AcceptButton = ok;
            Generic.Initialize(this, FormType.DialogBox);

            if (modal)
                ShowDialog();
            else
                Show();
        }
    }
}
