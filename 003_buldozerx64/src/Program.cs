using LibCommon;
using LibCommon.Extension_methods;
using static LibCommon.Modules.Tools;
using log4net;
using System;
using System.IO;
using System.Windows.Forms;

namespace buldozer_x64
{
    class Program
    {
        private static ILog Log;

        /// <summary>
        /// Only the first 4096 bytes are read, so a header placed beyond that offset, or a file
        /// shorter than 64 bytes, makes the index reads throw instead of returning false.
        /// </summary>
        private static bool Is64Bit(string executable)
        {
            byte[] bytes = new byte[4096];
            using (Stream inputStream = new FileStream(
                executable, FileMode.Open, FileAccess.Read)) // open file for read-only access
            {
                inputStream.Read(bytes, 0, 4096); // read the 4096 byte header
            }

            // examine the windows header of the executable file
            Int32 headerLoc = BitConverter.ToInt32(bytes, 60);
            // Offset 60 of the DOS header holds the file offset of the PE signature; the 4-byte
            // "PE\0\0" signature comes first, so the COFF machine field starts 4 bytes later.
            UInt16 machineType = BitConverter.ToUInt16(bytes, headerLoc + 4);
            // Only the x64 machine type counts; any other architecture, including 32-bit x86,
            // returns false.
            return machineType == 0x8664; // AMD 64
        }

        static void Main(string[] args)
        {
            LibCommon.Main.Init("patch", string.Empty, @"..\logs\");

            string workDir = GetWorkDirPath();
            string buldozer = Path.Combine(workDir, "buldozer.exe");

			if (Directory.Exists(workDir))
            {
                Logger.Log.InfoFormat("Project Drive source found: {0}", workDir);
                if (File.Exists(buldozer))
                {
                    Logger.Log.InfoFormat("Buldozer install found");
                    Logger.Log.InfoFormat("Testing buldozer.exe ({0})", buldozer);
                    // The update is offered only for a 64-bit build; any other build ends the run
                    // here without prompting.
                    if (Is64Bit(buldozer))
                    {
                        Logger.Log.InfoFormat("Buldozer.exe is a 64bit executable");
                    }
                    else
                    {
                        Logger.Log.InfoFormat("Buldozer.exe is not a 64bit executable");
                        return;
                    }
                    
                    DialogResult dialogResult = MessageBox.Show("The current install of buldozer may not work, do you want to update it?", "Arma 3 Tools: Buldozer", MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    if (dialogResult == DialogResult.No)
                    {
                        Logger.Log.InfoFormat("Patch canceled");
                        return;
                    }

                    Logger.Log.Info("Patching buldozer...");
                    
                    // First uninstall buldozer
                    WorkDrive.Run(new string[] { "/uninstallBuldozer", "/y" });

                    // Then patch it
                    int result = WorkDrive.Run(new string[] { "/installBuldozer", "/y" });

                    // Only the install step's exit code is checked; a failed uninstall is not
                    // detected on its own.
                    if (result == 0)
                    {
                        Logger.Log.Info("Buldozer patched");
                    }
                    else
                    {
                        Logger.Log.Fatal("Could not patch Buldozer, please reinstall it");
                        // The console is paused so the user sees the failure before the window
                        // closes.
                        Console.WriteLine("Press any key to continue.");
                        Console.ReadKey();
                    }

                }
                else
				{
                    Logger.Log.InfoFormat("Buldozer install not found");
                }

            }
            else
            {
                Logger.Log.InfoFormat("Project Drive source not found");
            }
			Logger.Log.Info("end of patch");
        }

        static string GetWorkDirPath()
        {
            string pDriveUser = LibCommon.Config.IniGet("ProjectDrive", "User", "","");
			// A custom path is used only when the flag is exactly "1" after cleaning and the
			// folder exists; otherwise it falls back to the default under the user's documents
			// folder.
			if (pDriveUser.Clean() == "1")
			{
				// custom project drive
				string workDir = LibCommon.Config.IniGet("ProjectDrive", "Path", "","");
				if (Directory.Exists(workDir))
				{
					return workDir;
				}
			}

			// using default project drive
			return Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\Arma 3 Projects";
        }
    }
}
