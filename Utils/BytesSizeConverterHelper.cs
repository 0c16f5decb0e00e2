namespace Utils
{
    public static class BytesSizeConverterHelper
    {
        /// <summary>
        /// Whole megabytes (1024 * 1024 bytes), rounded down.
        /// </summary>
        public static uint BytesToMegabytesUInt32(this ulong bytes)
        {
            return (uint)(bytes / (1024 * 1024));
        }
    }
}
