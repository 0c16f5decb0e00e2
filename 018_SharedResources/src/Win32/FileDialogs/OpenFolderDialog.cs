using System;
using System.Windows;
using System.Windows.Interop;

namespace SharedResources.Win32.FileDialogs
{
    /// <summary>
    /// Lets the user pick a folder, modal to the owner window. SelectedFolder is the folder shown
    /// first and, after a confirmed choice, the folder chosen.
    /// </summary>
    public class OpenFolderDialog
    {
        public string Title { get; set; }

        public string SelectedFolder { get; set; }

        /// <summary>
        /// True when the user confirmed a folder; cancelling leaves SelectedFolder as it was.
        /// </summary>
        public bool ShowDialog(Window owner)
        {
            using (var dialog = new System.Windows.Forms.FolderBrowserDialog())
            {
                dialog.Description = Title ?? string.Empty;
                dialog.SelectedPath = SelectedFolder ?? string.Empty;
                var handle = owner == null ? IntPtr.Zero : new WindowInteropHelper(owner).Handle;
                if (dialog.ShowDialog(new OwnerHandle(handle)) != System.Windows.Forms.DialogResult.OK)
                {
                    return false;
                }

                SelectedFolder = dialog.SelectedPath;
                return true;
            }
        }

        private class OwnerHandle : System.Windows.Forms.IWin32Window
        {
            public OwnerHandle(IntPtr handle)
            {
                Handle = handle;
            }

            public IntPtr Handle { get; private set; }
        }
    }
}
