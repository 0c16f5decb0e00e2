/*
 * Launches Windows Explorer on paths, lists folders without throwing, and in the nested FileSys
 * class moves and copies files and directory trees, hashes files or whole folders, checks reparse
 * points, reads drive free space, strips trailing backslashes and reads exe versions. Most
 * failures are logged through the shared log or shown in a dialog, not thrown. Copy and move
 * results are re-read from the disk. GetCheckSum sends work to GetMD5 or GetSHA, which both end in
 * FormatHash, and GetExeVersion2 builds on the two string version readers.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Windows.Forms;
using LibCommon.Extension_methods;

namespace LibCommon.Helpers
{
    public static class FileSystem
    {
        public static void ViewInExplorer(string path)
        {
            var process = new Process {StartInfo = {FileName = "explorer.exe"}};

            // A path that is not an existing file, such as a folder, is passed to OpenInExplorer,
            // which opens it instead of selecting it.
            if (!File.Exists(path))
            {
                OpenInExplorer(path);
                return;
            }

            // /select opens the parent folder with the file highlighted; quoting keeps paths with
            // spaces intact.
            process.StartInfo.Arguments = $"/e,/select,\"{path}\"";

            try
            {
                process.Start();
            }
            catch (Exception e)
            {
                // Launch failures are shown to the user in a dialog and not rethrown.
                System.Windows.Forms.MessageBox.Show(e.Message);
            }
        }

        public static void OpenInExplorer(string path)
        {
            var process = new Process {StartInfo = {FileName = "explorer.exe"}};

            if (File.Exists(path))
            {
                // A file path is reduced to its folder so that Explorer opens the containing
                // directory; any other path is passed as given.
                path = System.IO.Path.GetDirectoryName(path);
            }

            process.StartInfo.Arguments = $"\"{path}\"";

            try
            {
                process.Start();
            }
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.Message);
            }
        }

        #region Directory

        public static string[] GetFiles(string path, string searchPattern, SearchOption searchOption)
        {
            var files = new string[] {};

            try
            {
                // Any exception, such as a missing folder or denied access, is logged and the
                // empty array is returned. Callers therefore see the same result for an empty
                // folder and a failed scan.
                files = Directory.GetFiles(path, searchPattern, searchOption);
            }
            catch (Exception ex)
            {
                Logger.Log.ErrorFormat("Cannot scan the folder: {0}\n{1}", path, ex.Message);
            }

            return files;
        }

        #endregion

        private static log4net.ILog _log = log4net.LogManager.GetLogger("");

        public static class FileSys
        {
            /// <summary>
            /// Stream buffer for GetSHA: 1,048,576 bytes.
            /// </summary>
            private const int BufferSize = 1048576; // 1MB
                                                    // PRIVATE

            private enum PathType
            {
                Directory,
                File,
                Unknown
            }

            /// <summary>
            /// FileSys keeps its own path classification that takes a plain string. A file is
            /// checked before a directory, and anything else is Unknown.
            /// </summary>
            private static PathType GetPathType(string path)
            {
                if (File.Exists(path))
                    return PathType.File;

                if (Directory.Exists(path))
                    return PathType.Directory;

                return PathType.Unknown;
            }

            public static bool IsDirectory(string path)
            {
                return GetPathType(path) == PathType.Directory;
            }

            public static bool IsFile(string path)
            {
                return GetPathType(path) == PathType.File;
            }

            /// <summary>
            ///     Move a file
            /// </summary>
            /// <param name="source">Source file path</param>
            /// <param name="destination">Destination file path</param>
            /// <param name="replace">If true, will replace destiantion file</param>
            /// <param name="backup">If true, and if replace is true, will make a backup file</param>
            /// <returns>Returns true if successfull</returns>
            public static bool FileMove(string source, string destination, bool replace = false, bool backup = false)
            {
                // With replace false and an existing destination, File.Move below throws
                // IOException.
                if (destination.IsFile())
                {
                    if (replace)
                    {
                        if (backup)
                        {
                            // File.Copy without overwrite throws if the .bak file already exists,
                            // which stops the method before the delete.
                            File.Copy(destination, destination + ".bak");
                        }

                        File.Delete(destination);
                    }
                }

                File.Move(source, destination);

                // Success is re-checked on disk, not assumed from the move.
                return destination.IsFile();
            }

            #region Copy

            public static void DirectoryCopy(string sourceDirName, string destDirName, bool copySubDirs = false)
            {
                var dir = new DirectoryInfo(sourceDirName);

                if (!dir.Exists)
                {
                    // A missing source is only logged; the GetDirectories call that follows then
                    // throws DirectoryNotFoundException.
                    _log.Fatal($"Source directory does not exist or could not be found: {sourceDirName}");
                }

                // Subfolders are listed before the destination is created, so a destination inside
                // the source does not appear in this level's list.
                var dirs = dir.GetDirectories();

                if (!Directory.Exists(destDirName))
                {
                    Directory.CreateDirectory(destDirName);
                }

                var files = dir.GetFiles();
                foreach (var file in files)
                {
                    var destPath = Path.Combine(destDirName, file.Name);
                    // Existing destination files are overwritten.
                    file.CopyTo(destPath, true);
                }

                if (copySubDirs)
                {
                    foreach (var subdir in dirs)
                    {
                        var destPath = Path.Combine(destDirName, subdir.Name);
                        // Recursion always passes true, so the whole tree is copied once the
                        // top-level call asks for subfolders.
                        DirectoryCopy(subdir.FullName, destPath, true);
                    }
                }
            }

            public static bool FileCopy(string source, string destination, bool overrideDestination = true)
            {
                // An existing destination is refused before the source is checked, so both
                // failures log different messages and return false.
                if (File.Exists(destination) && !overrideDestination)
                {
                    _log.ErrorFormat("Failed to create the file \"{0}\" because it already exists.", destination);
                    return false;
                }

                if (!File.Exists(source))
                {
                    _log.ErrorFormat("Non existing source file: \"{0}\"", source);
                    return false;
                }

                var errored = false;
                // Only IOException is caught; other exceptions, such as
                // UnauthorizedAccessException, reach the caller.
                try
                {
                    File.Copy(source, destination, overrideDestination);
                }
                catch (IOException ex)
                {
                    errored = true;
                    _log.ErrorFormat("Copy aborted (IOException): {0} \n{1}", destination, ex);
                }

                // If the copy failed but an older destination file is still there, a warning is
                // logged, and the return below still reports true because it only tests existence.
                if (errored && File.Exists(destination))
                    _log.WarnFormat("Copy failed, old version of {0} has been kept", destination);

                return File.Exists(destination);
            }

            internal static bool ExtractZip(string source, string destination)
            {
                if (!File.Exists(source))
                {
                    _log.ErrorFormat("The source file doesn't exist {0}", source);
                    return false;
                }

                return false;
            }

            #endregion Copy

            #region Get Files

            public static string[] GetFileList(string source, string[] extension, bool subdirs)
            {
                if (!IsDirectory(source))
                {
                    _log.WarnFormat("Cannot get file list, source is not a directory ({1}): {0}", source,
                        GetPathType(source));
                }

                var files = Directory.GetFiles(source);

                foreach (var file in files)
                {
                }

                return new string[] { };
            }

            #endregion

            #region Other

            public static bool CheckFileExtension(string path, string extension)
            {
                if (!File.Exists(path))
                {
                    _log.WarnFormat("Failed to check the extension, the file doesn't exist: {0}", path);
                    return false;
                }

                var fileInfo = new FileInfo(path);
                // FileInfo.Extension includes the dot and the comparison is case-sensitive, so
                // ".txt" does not match "A.TXT".
                return fileInfo.Extension == extension;
            }

            public enum HashSumType
            {
                sha256,
                md5
            }

            public static string FormatHash(byte[] hashBytes)
            {
                // Bytes {0xAB, 0x01} become "AB-01", then "ab01".
                return BitConverter.ToString(hashBytes).Replace("-", string.Empty).ToLower();
            }

            public static string GetCheckSum(string fileName, HashSumType returnType = HashSumType.md5)
            {
                // Any value other than md5, which currently means only sha256, goes to GetSHA.
                switch (returnType)
                {
                    case HashSumType.md5:
                        return GetMD5(fileName, true);
                    default:
                        return GetSHA(fileName, true);
                }
            }

            public static string GetSHA(string fileName, bool formatted = true)
            {
                byte[] hashBytes;
                using (var bs = new BufferedStream(File.OpenRead(fileName), BufferSize))
                {
                    var sha256 = new SHA256Managed();
                    hashBytes = sha256.ComputeHash(bs);
                }

                return !formatted ? hashBytes.ToString() : FormatHash(hashBytes);
            }

            public static string GetMD5(string fileName, bool formatted = true)
            {
                var hashBytes = new byte[] { };

                // for each file in folder sorted by path
                //   - Transform_update the MD5 with the UTF-8 bytes of the filename (lowercase)
                //   - Transform_update the MD5 with the bytes of the file

                if (IsFile(fileName))
                {
                    // For a single file, the result is the plain MD5 of its contents.
                    using (var stream = File.Open(fileName, FileMode.Open, FileAccess.Read))
                    {
                        var md5 = MD5.Create();
                        hashBytes = md5.ComputeHash(stream);
                    }
                }
                else
                {
                    // For a folder, all nested files are sorted by full path with the default
                    // string comparer, so the hash does not depend on enumeration order.
                    var files = Directory.GetFiles(fileName, "*.*", SearchOption.AllDirectories).OrderBy(p => p)
                        .ToList();

                    using (var md5 = MD5.Create())
                    {
                        for (var i = 0; i < files.Count; i++)
                        {
                            //Transform_update the MD5 with the UTF-8 bytes of the filename (lowercase)
                            hashBytes = System.Text.Encoding.UTF8.GetBytes(files[i].Substring(fileName.Length + 1).ToLower());
                            md5.TransformBlock(hashBytes, 0, hashBytes.Length, hashBytes, 0);

                            //Transform_update the MD5 with the bytes of the file
                            var inputBytes = File.ReadAllBytes(files[i]);
                            // Each file adds its name, then its content. Only the last file's
                            // content goes through TransformFinalBlock, which completes the hash.
                            if (i == files.Count - 1)
                                md5.TransformFinalBlock(inputBytes, 0, inputBytes.Length);
                            else
                                md5.TransformBlock(inputBytes, 0, inputBytes.Length, inputBytes, 0);
                        }

                        // In an empty folder nothing completes the hash, so hashBytes stays empty
                        // and the formatted result is "".
                        if (files.Count > 0)
                            hashBytes = md5.Hash;
                    }
                }

                return !formatted ? hashBytes.ToString() : FormatHash(hashBytes);
            }

            public static bool IsSymbolic(string target)
            {
                // Anything that is not an existing file, including a missing path, goes to the
                // directory check, which returns false when nothing exists there.
                return target.IsFile() ? IsSymbolicFile(target) : IsSymbolicDirectory(target);
            }

            public static bool IsSymbolicFile(string target)
            {
                if (!File.Exists(target))
                    return false;

                var fileInfo = new FileInfo(target);
                // The ReparsePoint flag is set for symbolic links and also for junctions and other
                // reparse points.
                return fileInfo.Attributes.HasFlag(FileAttributes.ReparsePoint);
            }

            public static bool IsSymbolicDirectory(string target)
            {
                if (!Directory.Exists(target))
                    return false;

                var directoryInfo = new DirectoryInfo(target);
                return directoryInfo.Attributes.HasFlag(FileAttributes.ReparsePoint);
            }

            /// <summary>
            ///     Get available space on a given drive
            /// </summary>
            public static long GetDiskFreeSpace(string directory)
            {
                long freeSpace = 0;
                // Drive names such as "C:\" must equal the path root exactly. A relative path, an
                // unmatched root or a drive that is not ready leaves the result at 0.
                foreach (var disk in DriveInfo.GetDrives().Where(disk => disk.IsReady && disk.Name == Path.GetPathRoot(directory)))
                    freeSpace = disk.TotalFreeSpace;
                return freeSpace;
            }

            public static string RemoveTrailingSlash(string path, int tries = 3)
            {
                var n = 1;
                // A non-positive tries value falls back to 3. Each pass removes at most one
                // trailing backslash, so a path ending in four backslashes keeps one by default.
                // Forward slashes are left alone.
                while (n <= (tries > 0 ? tries : 3))
                {
                    path = path.GetLast(1) == "\\" ? path.Substring(0, path.Length - 1) : path;
                    n++;
                }

                return path;
            }

            #endregion

            public enum VersionType
            {
                FileVersion,
                ProductVersion
            }

            /// <summary>
            ///     Get exe Version based on <see cref="VersionType.ProductVersion"/>
            /// </summary>
            /// <param name="exePath">Path to the executable</param>
            public static string GetExeVersion(string exePath)
            {
                if (!File.Exists(exePath)) return "X.Y.Z.0";
                if (Path.GetExtension(exePath).Clean() != ".exe") return "0.0.0.0";

                return System.Diagnostics.FileVersionInfo.GetVersionInfo(exePath).ProductVersion;
            }

            /// <summary>
            ///     Get exe Version based on <see cref="VersionType.FileVersion"/>
            /// </summary>
            /// <param name="exePath">Path to the executable</param>
            public static string GetExeFileVersion(string exePath)
            {
                if (!File.Exists(exePath)) return "X.Y.Z.0";
                if (Path.GetExtension(exePath).Clean() != ".exe") return "0.0.0.0";

                return System.Diagnostics.FileVersionInfo.GetVersionInfo(exePath).FileVersion;
            }

            public static int[] GetExeVersion2(string exePath, VersionType versionType = VersionType.ProductVersion)
            {
                var version = versionType == VersionType.ProductVersion ? GetExeVersion(exePath) : GetExeFileVersion(exePath);

                var versArray = new[] {0, 0, 0, 0};

                // A null or empty version string, such as an exe without version info, returns all
                // zeros.
                if (version.IsNullOrEmpty()) return versArray;
                var numbers = version.Split('.');
                // Each dot-separated part fills the matching slot, and a part that fails to parse
                // leaves 0: "1.2.beta.4" gives {1, 2, 0, 4}, and "X.Y.Z.0" gives {0, 0, 0, 0}.
                for (var i = 0; i < numbers.Length; i++) int.TryParse(numbers[i], out versArray[i]);

                return versArray;
            }
        }
    }
}
