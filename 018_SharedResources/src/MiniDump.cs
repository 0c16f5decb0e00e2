/*
 * SaveMiniDump creates or overwrites the file, opened exclusively, and has MiniDumpWriteDump write
 * the current process into it. Data segments, handle data and thread info are added to the normal
 * dump. The method returns the native call's success flag.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;

namespace SharedResources
{
    /// <summary>
    /// Writes a minidump of the current process (dbghelp, Windows only) to a file.
    /// </summary>
    public static class MiniDump
    {
        private const int MiniDumpNormal = 0;
        private const int MiniDumpWithDataSegs = 0x1;
        private const int MiniDumpWithHandleData = 0x4;
        private const int MiniDumpWithThreadInfo = 0x1000;

        [DllImport("dbghelp.dll", SetLastError = true)]
        private static extern bool MiniDumpWriteDump(IntPtr hProcess, uint processId, SafeFileHandle hFile, int dumpType,
            IntPtr exceptionParam, IntPtr userStreamParam, IntPtr callbackParam);

        public static bool SaveMiniDump(string fileName)
        {
            using (var file = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            using (var process = Process.GetCurrentProcess())
            {
                // A false result leaves the created file in place; SetLastError keeps the native
                // error for Marshal.GetLastWin32Error.
                return MiniDumpWriteDump(process.Handle, (uint)process.Id, file.SafeFileHandle,
                    MiniDumpNormal | MiniDumpWithDataSegs | MiniDumpWithHandleData | MiniDumpWithThreadInfo,
                    IntPtr.Zero, IntPtr.Zero, IntPtr.Zero);
            }
        }
    }
}
