/*
 * Reads and writes INI entries through the Win32 private-profile calls in NativeMethods. All state
 * is static. One pair of overloads uses the stored FileName and respects ReadOnly. The other pair
 * takes a file per call, falls back to Config.DefaultIniFile, and logs a warning when that file is
 * missing.
 */
using System.Runtime.CompilerServices;
using LibCommon.Extension_methods;
using Microsoft.OneCode.Utilities;

namespace LibCommon.Win32
{
    public class IniFile
    {
        private static string _fileName;
        private static bool _isInstance;
        private static string _appName;

        public static string FileName
        {
            get { return _fileName; }
            set
            {
                // A value for which IsFile() is false is ignored, so the previous name stays in
                // place.
                if (value.IsFile()) _fileName = value;
            }
        }

        public static bool ReadOnly { get; private set; }

        public static string AppName { get; private set; }

        private IniFile(string filename, bool ro)
        {
            FileName = filename;
            ReadOnly = ro;
            // The stored-file overloads act only once this flag is true.
            _isInstance = FileName.IsFile();
        }

        ~IniFile()
        {
        }

        //
        // assume there is one and only one ini file for the app
        //
        public static string GetString(string appName, string keyName, string defaultRet = "undefined")
        {
            // Without the flag this returns an empty string, not defaultRet. A call with exactly
            // three strings binds here, because the other overload would need an omitted default.
            if (! _isInstance) return "";
            return NativeMethods.GetPrivateProfileStringW(appName, keyName, FileName, defaultRet);
        }

        public static bool SetString(string appName, string keyName, string value)
        {
            if (! _isInstance) return false;
            if (ReadOnly)
            {
                Logger.Log.WarnFormat("RO flag, cannot edit: {0}", FileName);
                return false;
            }
            return NativeMethods.WritePrivateProfileStringW(appName, keyName, value, FileName);
        }

        // more than one ini may be used, so the config file can be given per call
        // and different config settings can be applied for different scenarios.
        // without a file the default ini file serves as fallback
        public static string GetString(string appName, string keyName, string file = "", string defaultRet = "undefined")
        {
            // An empty or null file selects the default INI. If that file is absent, defaultRet
            // comes back after the warning.
            if (file.IsNullOrEmpty()) file = Config.DefaultIniFile;
            if (file.IsFile()) return NativeMethods.GetPrivateProfileStringW(appName, keyName, file, defaultRet);
            Logger.Log.WarnFormat("Cannot find '{0}', default value returned: {1}>>{2} = {3}", file, appName, keyName,
                                  defaultRet);
            return defaultRet;
        }

        public static bool SetString(string appName, string keyName, string value, string file = "")
        {
            if (file.IsNullOrEmpty()) file = Config.DefaultIniFile;
            // Unlike the stored-file overload, this path never checks ReadOnly.
            if (file.IsFile()) return NativeMethods.WritePrivateProfileStringW(appName, keyName, value, file);
            Logger.Log.WarnFormat("Cannot find '{0}', operation aborted, ", file);
            return false;
        }
    }
}
