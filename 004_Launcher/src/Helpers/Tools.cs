using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using LibCommon.Extension_methods;
using static LibCommon.Logger;
using LibCommon.Helpers;

namespace Launcher.Helpers
{
    public class Tools
    {
        internal class Installer : Process
        {
            internal Installer() : base()
            {
                FileName = "Installer.exe";
                // Elevation turns on shell execute, so the output is not redirected.
                WorkingDir = Path.Combine(Config.ToolsPath, "_Deploy");
                SingleInstance = true;
                RedirectStdOut = true;
                Elevation = true;
                CheckBeforeRun = false;
            }

            /// <summary>True once the installer has run and exited with 0.</summary>
            internal bool BinMakeRules()
            {
                Args = new[] {
                    "/binMakeRules",
                    $"/parent=Launcher",
                    "/silent",
                };
                return Run(true) == 0;
            }
        }

        internal class Registry : Process
        {
            internal Registry() : base()
            {
                FileName = "regedit.exe";
                WorkingDir = Global.WinDir;
                SingleInstance = true;
                RedirectStdOut = true;
                Elevation = true;
                CheckBeforeRun = false;
            }

            internal void Export(string destination, string key)
            {
                System.Diagnostics.Process p = new Process();
                try
                {
                    p.StartInfo.FileName = "regedit.exe";
                    p.StartInfo.UseShellExecute = false;
                    // Start replaces the Process built above, so the StartInfo values set just
                    // before it are discarded.
                    p = System.Diagnostics.Process.Start("regedit.exe", $"/e {destination.AddQuote()} {key.AddQuote()}");
                    p?.WaitForExit();
                }
                catch (Exception e)
                {
                    Log.ErrorFormat($"{MethodHelpers.GetCurrentMethod()}", e);
                    p?.Dispose();
                }
            }
        }

        internal class Simple : Process
        {
                internal Simple(string filename, string workingDir, string[] args)
                        : base()
                {
                        FileName = filename;
                        // A workingDir that is not an existing directory is treated as relative to
                        // ToolsBinPath. For example, "Foo\" becomes ToolsBinPath + "Foo\".
                        WorkingDir = !workingDir.IsDirectory() ? $"{Config.ToolsBinPath}{workingDir}" : workingDir;
                        Args = args;
                        RunProcess();
                }

                internal Simple(string filename)
                : base()
                {
                        FileName = filename;
                        // The file name doubles as the subfolder: "X" runs with ToolsBinPath + "X"
                        // as its working directory.
                        WorkingDir = $"{Config.ToolsBinPath}{filename}";
                        Args = new[] { "" };
                        RunProcess();
                }
                /// <summary>
                /// Static, because every launch setting lives in static fields of Process.
                /// </summary>
                private static void RunProcess()
                {
                        DisplayOutput = false;
                        Run();
                }
        }

        internal class Cmd : Process
        {
            internal Cmd(string path)
            {
                // Takes the first folder that holds cmd.exe. If neither does, FileName keeps the
                // last candidate and the launch failure is logged by ToolProcess.
                string[] dirs = { Global.SysDir, Global.Sys32Dir};
                foreach (var dir in dirs)
                {
                    FileName = Path.Combine(dir, "cmd.exe");
                    if (!FileName.IsFile()) continue;
                    break;
                }

                WorkingDir = path;
                SingleInstance = false;
                DisplayOutput = false;
                Run();
            }
        }

        internal class Ps : Process
        {
            internal Ps(string path)
            {
                // Prefers the native System folder, then SystemX86. As with Cmd, the last
                // candidate path stays if none exists.
                foreach (var dir in new[] { Environment.SpecialFolder.System, Environment.SpecialFolder.SystemX86 })
                {
                    FileName = Path.Combine(Environment.GetFolderPath(dir), @"WindowsPowerShell\v1.0", "powershell.exe");
                    if (!FileName.IsFile()) continue;
                    break;
                }
                WorkingDir = path;
                SingleInstance = false;
                DisplayOutput = false;
                Run();
            }
        }

        internal class TexView : Process
        {
            internal TexView() : base()
            {
                FileName = $"{Config.ToolsBinPath}ImageToPAA\\TexView.exe";
                WorkingDir = $"{Config.ToolsBinPath}ImageToPAA\\";
                DisplayOutput = false;
                Run();
            }
        }
        internal class Workdrive : Process
        {
            /// <summary>
            /// These flags are joined into one argument, which is still passed as space-separated
            /// text because Args is joined with spaces.
            /// </summary>
            private readonly string[] _quietMode = { "/y", "/Silent", "/nowarnings" };
            internal Workdrive() : base()
            {
                FileName = $"Workdrive.exe";
                WorkingDir = $@"{Config.ToolsBinPath}Workdrive\";
            }
            internal void ExtractGameData()
            {
                DisplayOutput = false;
                // Extraction is a separate call from Mount, and each call replaces Args.
                Args = new[] { "/ExtractGameData" };
                Run();
            }
            internal void PurgeAndExtractGameData()
            {
                DisplayOutput = false;
                Args = new[] { "/purgeGameData", "/ExtractGameData" };
                Run();
            }
            internal void Mount()
            {
                DisplayOutput = false;
                Args = new[] {
                    string.Join(" ", _quietMode),
                    "/mount",
                    $"{Config.WorkDriveLetter}:",
                    Config.WorkDirPath.AddQuote()
                };
                Run();
            }
            internal void Dismount()
            {
                DisplayOutput = false;
                Args = new[] {
                    string.Join(" ", _quietMode),
                    "/dismount",
                    $"{Config.WorkDriveLetter}:"
                };
                Run();
            }
        }



        internal class Workbench : Process
        {
            internal Workbench() : base()
            {
                FileName = $@"WorkbenchApp.exe";
                WorkingDir = $@"{Config.ToolsBinPath}Workbench\";
                SingleInstance = true;
                DisplayOutput = false;
                Run();
            }
        }

        internal class ObjectBuilder : Process
        {
                private const string ToolName = "ObjectBuilder";
                internal ObjectBuilder() : base()
                {
                        FileName = $@"{Config.ToolsBinPath}{ToolName}\{ToolName}.exe";
                        WorkingDir = $@"{Config.ToolsBinPath}{ToolName}\";
                        DisplayOutput = false;
                        // Called before Run, so it takes effect before the tool starts.
                        Steam.NoFollow();
                        Run();
                }
        }

        internal class TerrainBuilder : Process
        {
                private const string ToolName = "TerrainBuilder";
                internal TerrainBuilder() : base()
                {
                        // This path has no ".exe" suffix. It relies on the shell resolving the
                        // extension, since output is not redirected here.
                        FileName = $@"{Config.ToolsBinPath}{ToolName}\{ToolName}";
                        WorkingDir = $@"{Config.ToolsBinPath}{ToolName}\";
                        DisplayOutput = false;
                        Steam.NoFollow();
                        Run();
                }
        }

        /// <summary>
        /// All launch settings are static and shared by every subclass; each construction resets
        /// them, so nothing set for one tool, such as Args or Elevation, carries into the next launch.
        /// </summary>
        internal class Process : System.Diagnostics.Process
        {
            public static string FileName;
            public static string WorkingDir;
            public static string[] Args = new string[] { };
            public static bool Elevation = false;
            public static bool CreateNoWindow = false;
            public static bool RedirectStdOut = false;
            public static int MaxExecTime = 0;
            public static bool DisplayOutput = true;
            public static int Pid = 0;
            public static bool SingleInstance = false;
            public static bool CheckBeforeRun = true;

            internal Process()
            {
                Args = new string[] { };
                Elevation = CreateNoWindow = RedirectStdOut = SingleInstance = false;
                MaxExecTime = 0;
                DisplayOutput = CheckBeforeRun = true;
            }

            internal Process(string filename, string workingdir, string[] args) : this()
            {
                FileName = filename;
                WorkingDir = workingdir;
                Args = args;
            }

            internal static bool IsRunning() => GetProcesses().Any(x => x.Id == Pid);

            /// <summary>
            /// Without waitForExit it returns 0 right after a successful start; with it, the exit
            /// code. It returns -1 if the start throws.
            /// </summary>
            protected static int Run(bool waitForExit = false)
            {
                return ToolProcess(FileName, WorkingDir, Args, Elevation, CreateNoWindow, RedirectStdOut, MaxExecTime, DisplayOutput, waitForExit);
            }

            private static int ToolProcess(string fileName, string workingDir, string[] args,
                bool elevation = false, bool createNoWindow = false, bool redirectStdOut = false,
                int maxExecTime = 0, bool displayOutput = true, bool waitForExit = false)
            {

                ProcessStartInfo processStartInfo;
                // Windows elevates ("runas") only through shell execute, which cannot redirect output.
                redirectStdOut &= !elevation;
                // These checks only log warnings; the launch is still attempted.
                if (CheckBeforeRun)
                {
                    if (!Directory.Exists(workingDir))
                        Log.Warn("Non existing working directory");
                    if (!(fileName.IsFile() || $"{workingDir}\\{fileName}".IsFile()))
                        Log.Warn($"Non existing exe: {fileName}");
                }

                try
                {
                    processStartInfo = new ProcessStartInfo
                    {
                        Verb = elevation ? "runas" : "",
                        FileName = FindProgram(fileName, workingDir, redirectStdOut),
                        WorkingDirectory = OnDisk(workingDir),
                        Arguments = string.Join(" ", args),
                        RedirectStandardOutput = redirectStdOut,
                        RedirectStandardError = redirectStdOut,
                        UseShellExecute = !redirectStdOut,
                        CreateNoWindow = redirectStdOut
                    };
                }
                catch (NotSupportedException e)
                {
                    Log.ErrorFormat("processStartInfo {0}", e.Message);
                    throw;
                }

                System.Diagnostics.Process p = new System.Diagnostics.Process
                {
                    StartInfo = processStartInfo,
                    EnableRaisingEvents = true
                };

                if (redirectStdOut)
                {
                    // Output lines are forwarded only when displayOutput is set; empty lines are
                    // skipped.
                    p.OutputDataReceived += (sender, e) =>
                    {
                        if (displayOutput && !e.Data.IsNullOrEmpty())
                        {
                            Log.Info($"{e.Data}");
                        }
                    };

                    // Error lines are logged as they are read, once BeginErrorReadLine is
                    // started below.
                    p.ErrorDataReceived += (sender, e) =>
                    {
                        if (!e.Data.IsNullOrEmpty())
                            Log.Error($"{e.Data}");
                    };
                }
                try
                {
                    p.Start();
                    Pid = p.Id;

                    if (redirectStdOut)
                    {
                        p.BeginOutputReadLine();
                        p.BeginErrorReadLine();
                    }
                }
                catch (Exception e)
                {
                    Log.Error($"{FileName} couldn't start", e);
                    return -1;
                }

                string state = IsRunning() ? "is running" : "isn't running";
                Log.Info($"Process: {FileName} ({p.Id}) {state}");

                // Everything from here on runs only when waitForExit is true.
                if (!waitForExit) return 0;
                if (maxExecTime != 0)
                    if (p.WaitForExit(maxExecTime) &&
                        !p.HasExited)
                        if (displayOutput)
                            Log.Warn($"{fileName} is longer than usual...");
                // This waits without a limit even after the warning above, and it must finish
                // before ExitCode can be read.
                p.WaitForExit();

                if (redirectStdOut)
                {
                    p.CancelOutputRead();
                    p.CancelErrorRead();
                }
                if (displayOutput)
                    Log.Debug($"Exit code for {fileName}: {p.ExitCode}");
                if (displayOutput)
                    Console.WriteLine(string.Empty);

                return p.ExitCode;
            }

            /// <summary>
            /// The program is looked for in the working folder first, with ".exe" added to a name
            /// that has none, as the Windows shell does; otherwise the name is left to the shell.
            /// </summary>
            private static string FindProgram(string fileName, string workingDir, bool redirectStdOut)
            {
                foreach (var candidate in new[] { fileName, fileName + ".exe" })
                {
                    var path = OnDisk(Path.Combine(workingDir ?? "", candidate));
                    if (path.IsFile()) return Path.GetFullPath(path);
                }
                return redirectStdOut ? $"{workingDir}\\{fileName}" : fileName;
            }

            /// <summary>
            /// The path as it is spelt on disk. Windows matches names whatever their case and takes
            /// "\"; Mono starts a program or enters a folder only by its exact name, so each part is
            /// looked up there.
            /// </summary>
            private static string OnDisk(string path)
            {
                if (path.IsNullOrEmpty() || Path.DirectorySeparatorChar == '\\') return path;
                path = path.Replace('\\', '/');
                if (!Path.IsPathRooted(path) || File.Exists(path) || Directory.Exists(path)) return path;
                var found = "/";
                foreach (var part in path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    var names = Directory.Exists(found) ? Directory.GetFileSystemEntries(found).Select(Path.GetFileName).ToArray() : new string[] { };
                    found = Path.Combine(found, names.FirstOrDefault(n => n == part)
                        ?? names.FirstOrDefault(n => string.Equals(n, part, StringComparison.OrdinalIgnoreCase)) ?? part);
                }
                return found;
            }
        }
    }
}
