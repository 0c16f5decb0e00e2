using System;

namespace Utils.IO
{
    /// <summary>
    /// A disk has less free space than an operation needs; the sizes are in bytes.
    /// </summary>
    [Serializable]
    public class NotEnoughDiskSpaceException : Exception
    {
        public NotEnoughDiskSpaceException(string diskRoot, ulong availableSpace, ulong requiredSpace)
            : base(string.Format("Not enough space on disk {0}: {1} bytes free, {2} bytes needed.", diskRoot, availableSpace, requiredSpace))
        {
            DiskRoot = diskRoot;
            AvailableSpace = availableSpace;
            RequiredSpace = requiredSpace;
        }

        public string DiskRoot { get; private set; }

        public ulong AvailableSpace { get; private set; }

        public ulong RequiredSpace { get; private set; }
    }
}
