/*
 * Numeric helpers: IntToBool is true only for exactly 1, IsPow2 tests for a single set bit, and
 * FormatSize scales a byte count.
 */
namespace LibCommon.Extension_methods
{
    public static class NumberExtensionMethods
    {
        public static bool IntToBool(this int value)
        {
            return (value == 1 ? true : false);
        }

        public static bool IsPow2(this int value)
        {
            // Clearing the lowest set bit leaves zero only for powers of two: 8 & 7 is 0, giving
            // true, while 6 & 5 is 4, giving false.
            return (value != 0) && ((value & (value - 1)) == 0);
        }

        public static string FormatSize(this double fileSize)
        {
            string[] sizes = { "B", "KB", "MB", "GB" };
            var order = 0;
            // Divides by 1024 until the value is below 1024 or GB is reached, then rounds. For
            // example, 1536 becomes 1.5 and prints as "2 KB".
            while (fileSize >= 1024 && order + 1 < sizes.Length)
            {
                order++;
                fileSize = fileSize / 1024;
            }

            return $"{fileSize:0} {sizes[order]}";
        }

        public static string FormatSize(this int fileSize)
        {
            return FormatSize((double) fileSize);
        }
    }
}
