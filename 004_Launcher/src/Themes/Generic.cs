using System;
using System.Windows.Forms;

namespace Launcher.Themes
{
    /// <summary>
    /// Static-only theme helper; the private constructor keeps it from being instantiated.
    /// </summary>
    internal class Generic : Utils
    {
        private Generic() { }

        /// <summary>
        /// Form and DialogBox each apply their own setup and then fall through to the SplashScreen
        /// case, so every window type ends up fixed-border with no minimize or maximize box. Any
        /// value outside these three throws.
        /// </summary>
        public static void Initialize(Form form, FormType formType = FormType.Form)
        {
            switch (formType)
            {
                case FormType.Form:
                    Form(form);
                    // C# forbids implicit fall-through, so goto carries Form into the shared
                    // SplashScreen settings.
                    goto case FormType.SplashScreen;
                case FormType.DialogBox:
                    DialogBox(form);
                    goto case FormType.SplashScreen;
                case FormType.SplashScreen:
                    form.MaximizeBox = form.MinimizeBox = false;
                    form.FormBorderStyle = FormBorderStyle.FixedDialog;
                    break;
                default:
                    throw new
                        ArgumentOutOfRangeException(nameof(formType), formType, null);
            }
        }

        /// <summary>
        /// Walks only the form's direct children, plus one level inside GroupBox, TabControl and
        /// TableLayoutPanel. Buttons placed directly on the form, or nested deeper, get no hover
        /// handlers. The return value is always false.
        /// </summary>
        private static bool UpdateControls(Form f)
        {
            f.Move += Events.FormMove;
            foreach (Control control in f.Controls)
            {
                if (control is GroupBox)
                    foreach (var c in ((GroupBox) control).Controls)
                        UpdateControl((Control) c);
                else if (control is TabControl)
                {
                    ((TabControl) control).SelectedIndexChanged += Events.TabChange;
                    // Tab pages are handed to UpdateControl, which recurses into their children.
                    foreach (TabPage tabPage in ((TabControl) control).TabPages)
                        UpdateControl(tabPage);
                }
                else if (control is TableLayoutPanel)
                    foreach (var c in ((TableLayoutPanel) control).Controls)
                        UpdateControl((Control) c);
            }
            return false;
        }

        /// <summary>
        /// Only Buttons get mouse handlers. TabPages recurse into their children and are repainted
        /// with the system control colour; any other control is left unchanged.
        /// </summary>
        private static bool UpdateControl(Control control)
        {
            if (control is Button)
            {
                ((Button) control).MouseEnter += Events.ButtonMouseEnter;
                ((Button) control).MouseHover += Events.ButtonMouseHover;
                ((Button) control).MouseLeave += Events.ButtonMouseLeave;
            }
            else if (control is TabPage)
            {
                TabPage ctrl = (TabPage) control;
                foreach (Control c in ctrl.Controls)
                    UpdateControl(c);
                // The back colour is set after the children are processed, so nested tab pages are
                // recoloured first.
                ctrl.BackColor = System.Drawing.SystemColors.Control;
            }
            return false;
        }

        /// <summary>
        /// Dialogs open centred on their owner and show no icon.
        /// </summary>
        private static void DialogBox(Form form)
        {
            UpdateControls(form);
            form.StartPosition = FormStartPosition.CenterParent;
            form.ShowIcon = false;
        }

        /// <summary>
        /// The size is captured before the border becomes FixedDialog, which locks the form at its
        /// designed dimensions.
        /// </summary>
        private static void Form(Form form)
        {
            form.MaximumSize = form.MinimumSize = form.Size;
            UpdateControls(form);
        }

        private class Events
        {
            internal static void ButtonMouseEnter(object sender, EventArgs e)
            {
                Button b = (sender as Button);
                LogEvent($"{b?.GetContainerControl()} {b?.Name}");
            }
            internal static void ButtonMouseLeave(object sender, EventArgs e)
            {
                Button b = (sender as Button);
                LogEvent($"{b?.GetContainerControl()} {b?.Name}");
            }

            internal static void ButtonMouseHover(object sender, EventArgs e)
            {
                Button b = (sender as Button);
                LogEvent($"{b?.GetContainerControl()} {b?.Name}");
            }

            internal static void TabChange(object sender, EventArgs e)
            {
                TabControl tabControl = (sender as TabControl);
                LogEvent($"{tabControl?.GetContainerControl()} {tabControl?.Name} - TabChanged - New index {tabControl?.SelectedIndex}");
            }

            internal static void FormMove(object sender, EventArgs e)
            {
                Form form = (sender as Form);
                LogEvent($"{form?.GetContainerControl()} {form?.Name}");
            }

            /// <summary>
            /// Every handler above routes its text here, and the body does nothing with it, so
            /// these events currently produce no output.
            /// </summary>
            private static void LogEvent(string message)
            {
            }
        }
    }
}
