/*
 * Runs a delegate on the control's UI thread. It marshals through a blocking Invoke when called
 * from another thread, and otherwise calls the delegate directly.
 */
using System.Windows.Forms;

namespace LibCommon.Extension_methods
{
    public static class FormsExtensionMethods
    {
        public delegate void InvokeHandler();

        public static void SafeInvoke(this Control control, InvokeHandler handler)
        {
            if (control.InvokeRequired)
            {
                control.Invoke(handler);
                return;
            }
            handler();
        }
    }
}
