using System;
using System.IO;

namespace AddonBuilder.Tasks
{
    internal static class TaskHelper
    {
        /// <summary>Throws unless the folder is given and exists.</summary>
        public static void CheckDir(string dir)
        {
            if (string.IsNullOrEmpty(dir)) throw new ArgumentException("Directory path is empty.");
            if (!Directory.Exists(dir)) throw new DirectoryNotFoundException(dir);
        }
    }
}
