using System;
using System.IO;
using System.Diagnostics;

namespace BrivaVia.Utils
{
    /// <summary>
    /// Support class for file system operations.
    /// </summary>
    internal class fileSys
    {
        enum pathType { directory, file, unknown };

        /* 
         * Get type of path.
        */
        static pathType getPathType(string path)
        {
            // Determine if a target is a file or a directory.
            if (System.IO.File.Exists(path))
            {
                // The file check runs first. A path that is neither a file nor a folder falls
                // through to unknown.
                return pathType.file;
            }
            else if (System.IO.Directory.Exists(path))
            {
                return pathType.directory;
            }
            else
            {
                return pathType.unknown;
            }
        }

        /*
         * Determine if path is a folder.
        */
        public static bool isDirectory(string path)
        {
            if (getPathType(path) != pathType.directory)
                return false;
            return true;
        }

        /*
            * Determine if path is a file.
        */
        public static bool isFile(string path)
        {
            if (getPathType(path) != pathType.file)
                return false;
            return true;
        }

        /*
         * Determine if file is valid.
         */
        public static bool isValidFile(string path)
        {
            return false;
        }

        
        /*
         * Determine if both paths lie in the same directory.
         */
        public static bool areInSameDirectory(string path1, string path2)
        {
            // The parent folders are compared as plain strings, so paths that differ only in
            // letter case count as different folders.
            if (!(Path.GetDirectoryName(path1) == Path.GetDirectoryName(path2)))
            {
                return false;
            }
                
            return true;
        }

        /*
         * Open an object in Windows Explorer.
         */
        public static void openInExplorer(string path)
        {
            Process process = new Process();
            process.StartInfo.FileName = "explorer.exe";
            // Explorer is pointed at the containing folder when given a file.
            if (isFile(path)) // remove filename
            {
              var path2 =  Path.GetDirectoryName(path);
                path = path2;
            }
            // The quotes keep a path with spaces as one argument.
            process.StartInfo.Arguments = String.Format("\"{0}\"", path);

            try
            {
                process.Start();
            }
            catch (Exception e)
            {
                // The error is shown to the user and then rethrown, so callers still see the
                // failure.
                System.Windows.Forms.MessageBox.Show(e.Message);
                throw;
            }

        }

        /*
         * View an object in Windows Explorer.
         */
        public static void viewInExplorer(string path)
        {
            Process process = new Process();
            process.StartInfo.FileName = "explorer.exe";


            // Selection only applies to files. Folders and paths that do not exist fall back to
            // opening the folder.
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
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.Message);
                throw;
            }

        }

        /* 
         * Returns an MD5 hash of the specified file.
         */
        internal static string getMD5(string fileName)
        {
            byte[] hash = new byte[1];

            // A missing file is logged, not thrown. The result is then built from the one-byte
            // initial array instead of a hash.
            if (System.IO.File.Exists(fileName))
            {

                using (var md5 = System.Security.Cryptography.MD5.Create())
                using (var fileStream = System.IO.File.Open(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                {
                    hash = md5.ComputeHash(fileStream);
                }
                
            }
            else
            {
                Logger.Log.ErrorFormat("Missing file: {0}", fileName);
            }


            return formatHash(hash);
        }

        internal static string formatHash(byte[] hashBytes)
        {
            // This gives uppercase hex with no separators, two characters per byte. A 16-byte MD5
            // hash becomes 32 characters.
            return BitConverter.ToString(hashBytes).Replace("-", string.Empty).ToUpper();
        }

        /*
         * Move a file from or to a directory. Will replace the target file if it exists.
         */
        internal static bool Move(string source, string destination, bool replace = true, bool showEx = false)
        {
            // The old destination is set aside before the move is tried and put back if the
            // move then fails.
            string backup = null;
            if (replace)
            {
                if (System.IO.File.Exists(destination))
                {
                    backup = destination + "." + Guid.NewGuid().ToString("N");
                    System.IO.File.Move(destination, backup);
                }
            }
            try
            {
                System.IO.File.Move(source, destination);
            }
            catch (Exception ex)
            {
                if (backup != null && !System.IO.File.Exists(destination))
                    System.IO.File.Move(backup, destination);
                if (showEx)
                {
                    // The source and destination are put on separate lines under the error text.
                    System.Windows.Forms.MessageBox.Show(string.Format("{0}{1}Source: {2}{1}Destination: {3}", ex.Message, Environment.NewLine, source, destination), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                }
                return false;


            }
            if (backup != null)
                System.IO.File.Delete(backup);
            return true;
        }

        public fileSys()
        {
        }

    }
}
