/*
 * Initializes the shared library by setting the application name on Config and Logger,
 * initializing Config with the given path and applying an optional log location. Logging is set up
 * last, so the appenders see the name and location set here.
 */
using LibCommon.Extension_methods;

namespace LibCommon {
    public static class Main {
        public static void Init(string appName = "Common") {
            Init(appName, "", "");
        }

        public static void Init(string appName, string path, string logPath) {
            Config.AppName = appName;
            Logger.AppName = appName;
            Config.Init(path);
            // A non-empty logPath replaces the log directory prefix before Setup reads it.
            if (logPath != "") {
                Logger.CfgFile = logPath;
            } else if (StringExtensionMethods.Clean(logPath) == "parent") {
                Logger.CfgFile = @"..\Logs\";
            }
            Logger.Setup();
        }
    }
}
