using Microsoft.Win32;

namespace LibCommon.Helpers {
    public static partial class Windows {
        private const string RunKey = @"Software\Microsoft\Windows\CurrentVersion\Run";

        /// <summary>True when the user's Run key holds a value named key.</summary>
        public static bool IsStartUpItem(string key) {
            using (var run = Registry.CurrentUser.OpenSubKey(RunKey)) {
                return run?.GetValue(key) != null;
            }
        }

        /// <summary>Writes "path" args into the user's Run key under the name key.</summary>
        public static void AddStartUpItem(string key, string path, string args) {
            using (var run = Registry.CurrentUser.CreateSubKey(RunKey)) {
                run.SetValue(key, $"\"{path}\" {args}".TrimEnd());
            }
        }

        public static void RemoveStartUpItem(string key) {
            using (var run = Registry.CurrentUser.OpenSubKey(RunKey, true)) {
                run?.DeleteValue(key, false);
            }
        }
    }
}
