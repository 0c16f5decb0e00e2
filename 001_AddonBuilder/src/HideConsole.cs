/*
 * Hides the current process's main window with the Win32 ShowWindow call. It is used to remove the
 * console before a message box or the main window appears.
 */
namespace AddonBuilder
{
    using System;
    using System.Diagnostics;
    using System.Runtime.InteropServices;

    internal sealed class HideConsole
    {
        #region Dll imports

        [DllImport("user32.dll")]
        private static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        #endregion DLL imports

        public static void HideConsoleWindow()
        {
            // Hide console window
            IntPtr handle = Process.GetCurrentProcess().MainWindowHandle;
            // A zero handle means the process has no main window, so nothing is hidden.
            if (handle != IntPtr.Zero)
            {
                const int SW_HIDE = 0;
                ShowWindow(handle, SW_HIDE);
            }
        }
    }
}
