/*
 * Checks a license by comparing a key derived from the machine, the user and the stored tool
 * version with the value kept under "license" in the registry settings. IsSigned either returns
 * that comparison or opens the launcher's license screen through Show. Show waits for the launcher
 * to exit and then re-checks without showing the screen again. Destroy clears the stored value.
 */
using System.Linq;
using System.Text;
using LibCommon.Extension_methods;
using log4net;
using Microsoft.VisualBasic.Devices;

namespace LibCommon.Modules {
    public class License {
        private static ILog _log = LogManager.GetLogger("");
        private static string _applicationName = "Arma_3_Tools";
        private static string _location = System.Environment.GetCommandLineArgs()[0];

        /// <summary>
        /// Only a name other than the default replaces _applicationName, and the replacement
        /// persists for later Show calls.
        /// </summary>
        public static bool IsSigned(bool doNothing = false, string toolName = "Arma_3_Tools") {
            if (!StringExtensionMethods.IsNullOrEmpty(toolName) && toolName != "Arma_3_Tools") {
                _applicationName = toolName;
            }

            var key = Key();
            var stored = Config.RegGet("Arma 3 Tools", "license", "undefined");
            var valid = key == stored;
            if (doNothing) {
                return valid;
            }
            // Without doNothing the launcher is shown whatever the comparison gave.
            return Show();
        }

        public static bool Destroy() {
            return Config.RegSet("arma 3 tools", "license", "");
        }

        public static bool Show() {
            Tools.Launcher.ShowLicense(_applicationName);
            return IsSigned(true);
        }

        private static string Key() {
            var toolVersion = Config.RegGet("arma 3 tools", "version", "1.00");
            var serverComputer = new ServerComputer();
            var hash = serverComputer.Info.OSFullName.ToLower() + serverComputer.Name.ToUpper() +
                       System.Environment.UserName.ToLower() + toolVersion;

            // Each UTF-16 byte becomes its decimal text, all concatenated: the character A gives
            // bytes 65 and 0, so it adds "650" to the key.
            return Encoding.Unicode.GetBytes(hash)
                .Aggregate("", (current, b) => current + b);
        }
    }
}
