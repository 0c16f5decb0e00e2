using System;

namespace LibCommon.Helpers
{
    /// <summary>The system folders; empty where the system has none (under Mono).</summary>
    public static class Global
    {
        public static string WinDir => Environment.GetFolderPath(Environment.SpecialFolder.Windows);

        public static string SysDir => Environment.GetFolderPath(Environment.SpecialFolder.System);

        /// <summary>The 32-bit system folder of a 64-bit system.</summary>
        public static string Sys32Dir => Environment.GetFolderPath(Environment.SpecialFolder.SystemX86);
    }
}
