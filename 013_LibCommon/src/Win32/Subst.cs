using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Microsoft.OneCode.Utilities {
    /// <summary>Drive letters substituted for folders (subst).</summary>
    public static class Subst {
        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern uint QueryDosDevice(string deviceName, StringBuilder targetPath, int max);

        /// <summary>
        /// The folder the drive letter stands for, or "" when it is not a substituted drive. Only
        /// Windows has drive letters: elsewhere the answer is always "".
        /// </summary>
        public static string GetDriveMapping(string letter) {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT) return "";
            var target = new StringBuilder(1024);
            if (QueryDosDevice($"{letter.TrimEnd(':', '\\')}:", target, target.Capacity) == 0) return "";
            var path = target.ToString();
            return path.StartsWith(@"\??\") ? path.Substring(4) : "";
        }
    }
}
