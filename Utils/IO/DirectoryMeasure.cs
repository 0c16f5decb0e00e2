namespace Utils.IO
{
    /// <summary>
    /// Size in bytes and number of files of a folder tree.
    /// </summary>
    public class DirectoryMeasure
    {
        public DirectoryMeasure(ulong size, int fileCount)
        {
            Size = size;
            FileCount = fileCount;
        }

        public ulong Size { get; private set; }
        public int FileCount { get; private set; }
    }
}
