/*
 * Creates registry subkeys under LocalMachine\Software\TelviRix from a fixed table and writes each
 * row's string values, with paths built from the parent of the working directory. Main opens that
 * shared key with write access, then passes each row to RegisterApp in table order.
 */
using System;
using System.IO;
using Microsoft.Win32;

namespace VELREVEL.Registry {
    class Program {
        private static RegistryKey key;
        /// <summary>
        /// For a working directory of C:\Tools\Setup this is C:\Tools, giving C:\Tools\ImageToPaa\.
        /// </summary>
        private static string InstallDir = Directory.GetParent(Directory.GetCurrentDirectory()).ToString(); // The installation directory is based on these files!

        // The list needs to continue with the AppName and the arguments as Key-Pair!
        private static Object[] AppList = new Object[] {
            /* AppName / Name / Value / Name / Value / ... */
            new string[] { "TextureConvert", "main",       String.Format("{0}\\ImageToPaa\\", InstallDir), "configpath", String.Format("{0}\\ImageToPaa\\TexConvert.cfg", InstallDir) },
            new string[] { "BinMake",        "PATH",       String.Format("{0}\\BinMake\\", InstallDir),    "binarize",   String.Format("{0}\\BinMake\\binMakeRules.txt", InstallDir), "EXE", "binMake.exe" },
        };

        /// <summary>
        /// Args[0] is the subkey name and later entries alternate name and value, so BinMake's
        /// seven entries give three values.
        /// </summary>
        private static void RegisterApp(RegistryKey key, string[] Args) {
            Console.WriteLine(String.Format("{0} [WIP]", Args[0]));
            try {
                key.CreateSubKey(Args[0]); // Create Subkey
                // Only the parameter is reassigned, so Main's key stays on TelviRix for the next
                // row.
                key = key.OpenSubKey(Args[0], true);

                for (int Index = 1; Index < Args.Length; Index += 2)
                    key.SetValue(Args[Index], Args[Index + 1], RegistryValueKind.String);

            } catch (Exception ex) {
                Console.WriteLine(String.Format("Faillure on {0}: {1}", Args[0], ex));
                // Rethrowing ends Main's loop, so later rows are not written.
                throw;
            }

            key.Close();

            Console.WriteLine(String.Format("{0} [DONE]", Args[0]));
        }

        static void Main(string[] args) {
            Console.Title = "Arma 3 Tools: Registry installation";
            Console.WriteLine("Installing additional registry keys for x64 systems");

            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", true);

            key.CreateSubKey("TelviRix");
            key = key.OpenSubKey("TelviRix", true);

            foreach (string[] Application in AppList)
                RegisterApp(key, Application);
        }
    }
}
