using System;
using System.IO;

namespace Utils
{
    public static class StringExtensions
    {
        /// <summary>
        /// Full path without trailing separators, so two spellings of one path compare equal.
        /// </summary>
        public static string NormalizePath(this string path)
        {
            return Path.GetFullPath(path).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
        }
    }
}
