using System.IO;

namespace Utils
{
    /// <summary>
    /// Checks for values typed into the windows. Each returns null when the value is valid, else the
    /// message to show, starting with the given prefix.
    /// </summary>
    public static class ValidationFunctions
    {
        public static string ValidateAbsolutePath(string path, string prefix = "")
        {
            if (string.IsNullOrWhiteSpace(path)) return prefix + "the path is empty.";
            if (path.IndexOfAny(Path.GetInvalidPathChars()) >= 0) return prefix + "the path contains invalid characters.";
            if (!Path.IsPathRooted(path)) return prefix + "the path is not absolute.";
            return null;
        }

        public static string ValidateAbsoluteDirectory(string path, bool mustExist, string prefix = "")
        {
            var result = ValidateAbsolutePath(path, prefix);
            if (result == null && mustExist && !Directory.Exists(path)) result = prefix + "the directory does not exist.";
            return result;
        }

        public static string ValidateAbsoluteFile(string path, bool mustExist, string prefix = "")
        {
            var result = ValidateAbsolutePath(path, prefix);
            if (result == null && mustExist && !File.Exists(path)) result = prefix + "the file does not exist.";
            return result;
        }

        /// <summary>The drive (root) of the path must exist.</summary>
        public static string ValidateDrive(string path, string prefix = "")
        {
            var root = Path.GetPathRoot(path);
            return !string.IsNullOrEmpty(root) && Directory.Exists(root) ? null : prefix + "the drive does not exist.";
        }
    }
}
