/*
 * Keeps process-wide paths to the install directory and its bundled tool folders, and wraps
 * INI-file and per-user registry access. Init must run before the tool paths or DefaultIniFile are
 * usable. It takes InstallDir from its argument or, if that is blank, from the registry through
 * GetInstallDir, then builds the three tool folders from it. IniGet and IniSet use the INI file
 * inside InstallDir when no file is given, and work only on a file that already exists. RegGet and
 * RegSet put every node under RegistryNode in HKEY_CURRENT_USER.
 */
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using LibCommon.Extension_methods;

namespace LibCommon
{
    public static class Config
    {
        /// <summary>
        /// DefaultIniFile, IniGet and IniSet join this name onto InstallDir when no file is passed.
        /// </summary>
        private const string IniFile = "settings.ini";

        public static string AppName;

        public static string InstallDir;

        public static string App7Z;

        public static string WGet;

        public static string AppSteamCmd;

        public static string DefaultIniFile
        {
            get { return Path.Combine(InstallDir, IniFile); }
        }

        private static bool _isInitialized = false;

        public static string RegistryNode = @"Software\Bohemia Interactive\";

        /// <summary>
        /// The body runs once: later calls return at once, even with another path, so the first
        /// caller sets InstallDir and the tool paths.
        /// </summary>
        internal static void Init(string path = "")
        {
            if (_isInitialized) return;

            // IsNullOrEmpty trims first, so a whitespace-only path also falls back to the
            // registry.
            if(path.IsNullOrEmpty()) GetInstallDir();
            else
                InstallDir = path;

            // Built by plain concatenation, so InstallDir "C:\Tools" gives "C:\Tools\Libs\7za\"; a
            // trailing backslash on InstallDir would double the separator.
            App7Z = InstallDir + @"\Libs\7za\";
            AppSteamCmd = InstallDir + @"\Libs\SteamCmd\";
            WGet = InstallDir + @"\Libs\WGet\";

            _isInitialized = true;
        }

        internal static void GetInstallDir()
        {
            InstallDir = RegGet("arma 3 tools", "path");
        }

        public static string IniGet(string appName,  string keyName, string file ="",  string defaultRet = "undefined")
        {
            if (file == "")
                file = InstallDir + @"\" + IniFile;

            // A missing file is not created: a warning is logged and defaultRet comes back.
            if (file.IsFile())
            {
                return Microsoft.OneCode.Utilities.NativeMethods.GetPrivateProfileStringW(appName, keyName, file,
                    defaultRet);
            } else
               Logger.Log.WarnFormat("Cannot find '{0}', default value returned: {1}>>{2} = {3}",file,  appName, keyName, defaultRet);

            return defaultRet;
        }

        public static bool IniSet(string appName, string keyName, string value, string file = "")
        {
            if (file == "")
                file = InstallDir + @"\" + IniFile;

            // Writes only to an INI file that already exists; otherwise it logs and returns false
            // without creating one.
            if (file.IsFile())
            {
                return Microsoft.OneCode.Utilities.NativeMethods.WritePrivateProfileStringW(appName, keyName, value,
                    file);
            }
            Logger.Log.WarnFormat("Cannot find '{0}', operation aborted, ", file);

            return false;
        }

        public static bool RegSet(string node, string key, string value)
        {
            // RegistryNode ends in a backslash, so node is appended directly to form the full key
            // path.
            return Win32.WindowsRegistry.SetString($@"HKEY_CURRENT_USER\{RegistryNode}{node}", key, value);
        }

        public static string RegGet(string node, string key, string defaultRet = "undefined")
        {
            return Win32.WindowsRegistry.GetString($@"HKEY_CURRENT_USER\{RegistryNode}{node}", key, defaultRet);
        }
    }
}
