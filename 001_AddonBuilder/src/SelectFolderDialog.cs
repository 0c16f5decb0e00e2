/*
 * Wraps a WinForms folder browser that starts at initialDir, returns the dialog result, and sets
 * dir to the chosen folder on OK, otherwise to null.
 */
using System.Windows.Forms;

namespace AddonBuilder
{
    class SelectFolderDialog
    {
        public static DialogResult Show(out string dir, string initialDir = null)
         {

             var dialog = new FolderBrowserDialog {SelectedPath = initialDir};
             var result = dialog.ShowDialog();
             if (result == DialogResult.OK)
             {
                 dir = dialog.SelectedPath;
                 return result;

             }
             dir = null;
             return result;
         }   
    }
}
