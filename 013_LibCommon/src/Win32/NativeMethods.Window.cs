using System;
using System.Windows.Forms;

namespace Microsoft.OneCode.Utilities {
    public static partial class NativeMethods {
        /// <summary>Brings this process's window with the handle to the front; false for any other handle.</summary>
        public static bool SetForegroundWindow(IntPtr hWnd) {
            if (!(Control.FromHandle(hWnd) is Form form)) return false;
            form.Activate();
            return true;
        }
    }
}
