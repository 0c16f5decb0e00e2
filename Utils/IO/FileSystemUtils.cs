using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace Utils.IO
{
    public static class FileSystemUtils
    {
        /// <summary>
        /// Files under path that match any of the search patterns ("*.pbo"), each named once. As on
        /// Windows, the case of the names does not matter.
        /// </summary>
        public static IEnumerable<string> EnumerateFiles(string path, IEnumerable<string> searchPatterns, SearchOption searchOption)
        {
            var patterns = searchPatterns.Select(p => new Regex("^" + Regex.Escape(p).Replace(@"\*", ".*").Replace(@"\?", ".") + "$", RegexOptions.IgnoreCase)).ToList();
            return Directory.EnumerateFiles(path, "*", searchOption).Where(file => patterns.Any(p => p.IsMatch(Path.GetFileName(file))));
        }

        /// <summary>
        /// Counts the files of a folder and all its subfolders and adds up their sizes.
        /// </summary>
        public static DirectoryMeasure MeasureDirectory(string dir)
        {
            var files = new DirectoryInfo(dir).GetFiles("*", SearchOption.AllDirectories);
            return new DirectoryMeasure((ulong)files.Sum(f => f.Length), files.Length);
        }
    }
}
