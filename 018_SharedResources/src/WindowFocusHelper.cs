using System.Diagnostics;

namespace SharedResources
{
    /// <summary>
    /// Brings another process's main window to the front, restoring it when minimized.
    /// </summary>
    public static class WindowFocusHelper
    {
        private const int SW_RESTORE = 9;

        public static void ActivateProcessMainWindow(Process process)
        {
            var handle = process.MainWindowHandle;
            if (NativeMethods.IsIconic(handle))
                NativeMethods.ShowWindow(handle, SW_RESTORE);
            NativeMethods.SetForegroundWindow(handle);
        }
    }
}
