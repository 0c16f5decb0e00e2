/*
 * Static helpers that turn int and string flags into bools and back, read a file's byte length,
 * scale byte counts into B, KB, MB or GB text, and test for powers of two.
 */
using System;

namespace BrivaVia.Utils
{
    internal class Common
    {
        internal static bool intToBool(int value)
        {
            // Only exactly 1 counts as true, so 2 or -1 give false.
            if (value == 1)
                return true;

            return false;
        }

        internal static int boolToInt(bool value)
        {
            if (value)
                return 1;

            return 0;
        }


        internal static bool StringToBool(string value)
        {
            // The match ignores case, so "TRUE" also passes, and any other text gives false; a
            // null value throws on ToLower.
            if (value.ToLower() == "true" || value.ToLower() == "1")
                return true;

            return false;
        }

        internal static double getFileSize(string filePath)
        {

            System.IO.FileInfo fi = new System.IO.FileInfo(filePath);

            return fi.Length;

        }


        internal static string formatSize(double fileSize)
        {
            string[] sizes = { "B", "KB", "MB", "GB" };
            int order = 0;
            // Divides by 1024 until the value is below 1024 or GB is reached, so 3072 gives "3 KB"
            // and very large sizes stay in GB; {0:0} drops the decimals.
            while (fileSize >= 1024 && order + 1 < sizes.Length)
            {
                order++;
                fileSize = fileSize / 1024;
            }

            return String.Format("{0:0} {1}", fileSize, sizes[order]);
        }

        internal static string getFormattedFileSize(string filePath)
        {
            double fileSize = getFileSize(filePath);
            string[] sizes = { "B", "KB", "MB", "GB" };
            int order = 0;
            while (fileSize >= 1024 && order + 1 < sizes.Length)
            {
                order++;
                fileSize = fileSize / 1024;
            }

            return String.Format("{0:0} {1}", fileSize, sizes[order]);
        }

        internal static bool isPow2(int value)
        {
            // A power of two has a single set bit, so clearing its lowest bit leaves zero: 8 & 7
            // is 0 but 6 & 5 is 4, and zero is ruled out on its own.
            return value != 0 && (value & (value - 1)) == 0;
        }




    }

}
