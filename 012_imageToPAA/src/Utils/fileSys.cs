/*
 * Checks whether a path is an existing file or folder and opens Windows Explorer on it.
 * isDirectory and isFile both go through getPathType. openInExplorer shows the folder that holds a
 * file, or the path itself otherwise. viewInExplorer highlights a file inside its folder and hands
 * any other path to openInExplorer. Both show a message box when Explorer fails to start and then
 * rethrow.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace imageToPAA.Utils
{
    class fileSys
    {
        private enum pathType
        {
            directory,
            file,
            unknown
        }
        /// <summary>
        /// A path that is neither an existing file nor an existing folder, including a missing one,
        /// counts as unknown.
        /// </summary>
        private static pathType getPathType(string path)
        {
            // The file check runs first, so a path that is a file never reaches the directory
            // check.
            if (File.Exists(path))
            {
                return pathType.file;
            }
            if (Directory.Exists(path))
            {
                return pathType.directory;
            }

            return pathType.unknown;
        }
        public static bool isDirectory(string path)
        {
            if(getPathType(path) != pathType.directory)
            {
                return false;
            }
            return true;
        }
        public static bool isFile(string path)
        {
            if (getPathType(path) != pathType.file)
            {
                return false;
            }
            return true;
        }
        public static bool isValidFile(string path)
        {
            return false;
        }
        public static void openInExplorer(string path)
        {
            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = "explorer.exe";
            // A file path is cut to its parent folder, so C:\img\a.png opens C:\img.
            if (isFile(path))
            {
                string tmp = System.IO.Path.GetDirectoryName(path);
                path = tmp;
            }
            // The quotes keep a path with spaces as one argument.
            process.StartInfo.Arguments = String.Format("\"{0}\"", path);
            try
            {
                process.Start();
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
                // A bare throw keeps the original stack trace after the user has seen the message.
                throw ;
            }
            
        }
        public static void viewInExplorer(string path)
        {
            Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = "explorer.exe";
            // Folders and paths that are neither go to openInExplorer, and the process created
            // above is never started.
            if (!isFile(path))
            {
                openInExplorer(path);
                return;
            }
            
            // /select opens the parent folder with the file highlighted.
            process.StartInfo.Arguments = String.Format("/e,/select,\"{0}\"", path);
            try
            {
                process.Start();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                throw;
            }
        }
    }
}
