using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Utils.IO
{
    public static class FileSystemUtils
    {
        /// <summary>
        /// Files under path that match any of the search patterns ("*.pbo"), each named once.
        /// </summary>
        public static IEnumerable<string> EnumerateFiles(string path, IEnumerable<string> searchPatterns, SearchOption searchOption)
        {
            return searchPatterns.Distinct().SelectMany(pattern => Directory.EnumerateFiles(path, pattern, searchOption)).Distinct();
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
