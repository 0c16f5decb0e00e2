/*
 * Holds shared settings for the sound tools: registry paths, two helper executable names, the
 * accepted file extensions and the chosen tool, which defaults to the converter. Init registers
 * the thread-exit handler and fills the extension list. Check tests for a machine-wide registry
 * key before work continues, and IsAdministrator reports the process's rights.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;
using System.Windows.Forms;
using Microsoft.Win32;
using static LibCommon.Logger;

namespace SoundTools
{
    class config
    {
        internal const string regPath       = @"Software\Selrovel Interactive\";
        /// <summary>
        /// Same key as regPath written with the hive prefix, the form Registry.GetValue expects,
        /// e.g. "HKEY_CURRENT_USER\Software\Selrovel Interactive\".
        /// </summary>
        internal static string regPathFull  = string.Format("HKEY_CURRENT_USER\\{0}", regPath);
        internal const string regNodeName   = "Sound Tools";
        internal const string undefined     = "undefined";
        internal const string appConverter  = "WAVToWSS.exe";
        internal const string appDecoder    = "WSSDecoder.exe";

        internal static bool AttachedConsole = false;

        /// <summary>
        /// Stays empty until Init adds "wss" and "wav"; every call appends them again, with no
        /// duplicate check.
        /// </summary>
        public static List<string> fileTypes = new List<string>();
        
        public static string toolname = appConverter;

        public static void Init(string[] args)
        {
            Application.ThreadExit += new EventHandler(Program.OnApplicationThreadExit);
            fileTypes.Add("wss");
            fileTypes.Add("wav");
            new Utils.param().init();
        }

        public static bool Check()
        {
            // Both keys are opened read-only, and a null at either step falls through to the error
            // path.
            RegistryKey root        = Registry.LocalMachine.OpenSubKey("Software", false);
            if (root != null)
            {
                RegistryKey vendorKey  = root.OpenSubKey("TelviRix", false);
                if (vendorKey != null)
                    return true;
            }

            // On failure the user sees a modal dialog, the same text is logged as fatal, and false
            // is returned.
            string errReg = String.Format("The application may not work properly because of a missing registry key, please: {0}1) Verify the local data cache from Steam {0}2) If you're running a x64 OS, Run the following program {0}'Arma 3 Tools\\Patches\\registry_x64.exe'", Environment.NewLine);
            MessageBox.Show(errReg, "Cannot start", MessageBoxButtons.OK, MessageBoxIcon.Error);
            Log.Fatal(errReg);
            return false;
        }

        internal static bool IsAdministrator()
        {
            WindowsIdentity identity = WindowsIdentity.GetCurrent();
            WindowsPrincipal principal = new WindowsPrincipal(identity);
            // With UAC, a non-elevated process gets false even for an admin account, since its
            // token lacks the active Administrators role.
            return principal.IsInRole(WindowsBuiltInRole.Administrator);
        }
    }
}
