using System;
using System.Collections.Generic;

using System.Windows.Forms;
using Microsoft.Win32;

namespace imageToPAA
{
    /// <summary>
    /// configuration helper
    /// </summary>
    internal class config
    {
        // --- REGISTRY ---
        //http://support.microsoft.com/kb/256986/de
        internal const string regPath = "Software\\selrovel interactive\\Dayz Tools\\";

        /// full registry path of regPath below HKEY_CURRENT_USER
        internal static string RegPathFull = string.Format(@"HKEY_CURRENT_USER\{0}", regPath);

        /// Appid of Steamworks ToolsApp
        internal const int ToolsAppId = 233800;
        /// name of Steamworks ToolsApp
        internal const string ToolsAppName = "DayZ Tools";
        /// name of this nodes
        internal const string RegNodeName = "ImageToPAA";
        /// default return value when not registered
        internal const string Undefined = "undefined";

        internal static bool AttachedConsole = false;

        /// <summary>
        /// Suffixes are upper case with the leading underscore, so "_NOHQ" and "_NO" both appear
        /// and a plain prefix match on "_NO" would also accept "_NOHQ".
        /// </summary>
        public static string[] NamingConvSuffixes = { 
                                                        "_CO", "_CA", "_NO", "_NS", "_NOF", "_NON", "_NOHQ", "_NOVHQ", "_DT", "_CDT", "_SKY",
                                                        "_MC", "_AS", "_SM", "_SMDI", "_LCO", "_MCO"
                                                          };
        /// List of file type extensions
        public static List<string> FileTypes = new List<string>(); 
        
        internal const string AppConverter = "ImageToPAA.exe";
        public static string Toolname = String.Format("{0}.exe", "ImageToPAA");
        /// <summary>
        /// Adds to FileTypes on every call, so calling it twice leaves duplicate extensions in the
        /// list.
        /// </summary>
        public static void init(string[] args)
        {
            // setup events
            Application.ThreadExit += new EventHandler(Program.OnApplicationThreadExit);

            // Extensions are stored lower case and without the leading dot.
            FileTypes.Add("paa");
            FileTypes.Add("tga");
            FileTypes.Add("png");
            FileTypes.Add("jpg");
        }


        /// <summary>
        /// Returns false only when the "TelviRix" key under HKLM\Software is absent; a missing
        /// "Software" key would make the first OpenSubKey return null and the chained call throw
        /// instead of reaching this check.
        /// </summary>
        public static bool check()
        {
            // test registy keys for procs as well
            var vendorKey = Registry.LocalMachine.OpenSubKey("Software", false).OpenSubKey("TelviRix", false);
            
            if (vendorKey == null)
            {
                // {0} is Environment.NewLine, putting each numbered step on its own line.
                var msg = String.Format("The application may not work properly because of a missing registry key, please: {0}1) Verify the local data cache from Steam {0}2) If you're running a x64 OS, Run the following program {0}'Arma 3 Tools\\Patches\\registry_x64.exe'", Environment.NewLine);
                MessageBox.Show(msg, "Cannot start", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
                // Logged as Fatal as well, so the failure is recorded after the box is closed.
                Logger.Log.Fatal(msg);
                return false;
            }
            return true;
        }

    }
}
