/*
 * Starts external command-line tools from an install folder and reports their exit codes, logging
 * their output through log4net. Every nested helper and the public StartProcess funnel into the
 * private ToolProcess overload, which builds the ProcessStartInfo, optionally captures stdout and
 * stderr into the log, waits for the process and returns its exit code, or an exception's HResult
 * when starting or waiting fails. The helpers differ in the executable, the folder under
 * Config.InstallDir and the argument list they pass, plus a few file checks made before or after
 * the run.
 */
using System;
using System.Diagnostics;
using System.IO;
using LibCommon.Extension_methods;
using log4net;
using static LibCommon.Extension_methods.StringExtensionMethods;
namespace LibCommon.Modules {
    public static class Tools {
        private static ILog _log = LogManager.GetLogger("");

        /// <summary>
        /// Resolves fileName against the current directory; returns -1 without starting anything
        /// when the file is missing, otherwise splits it into name and folder for the main
        /// overload.
        /// </summary>
        private static int ToolProcess(string fileName, string[] args, bool elevation = false,
            bool createNoWindow = false) {
            if (!File.Exists(fileName)) {
                return -1;
            }
            var file = new FileInfo(fileName);
            return ToolProcess(file.Name, file.DirectoryName, args, elevation, createNoWindow);
        }

        /// <summary>
        /// A missing folder or exe only produces warnings; the start is still attempted and its
        /// failure comes back as an HResult. maxExecTime is in milliseconds and only triggers a
        /// warning, never a kill, and 0 skips the timed wait. displayOutput silences stdout logging
        /// and the overrun and exit-code messages, but not stderr.
        /// </summary>
        private static int ToolProcess(string fileName, string workingDir, string[] args, bool elevation = false,
            bool createNoWindow = false,
            bool redirectStdOut = false, int maxExecTime = 0, bool displayOutput = true) {
            if (!Directory.Exists(workingDir)) {
                _log.Warn("Non existing working directory");
            }
            if (!File.Exists($"{workingDir}\\{fileName}")) {
                _log.WarnFormat("Non existing exe: {0}", fileName);
            }

            // The working directory is not used to find the exe, so a bare name gets the full
            // path. The runas verb only takes effect through the shell.
            var startInfo = new ProcessStartInfo {
                Verb = (elevation) ? "runas" : "",
                FileName = File.Exists(fileName) ? fileName : $"{workingDir}{Path.DirectorySeparatorChar}{fileName}",
                WorkingDirectory = workingDir,
                Arguments = string.Join(" ", args),
                RedirectStandardOutput = redirectStdOut,
                RedirectStandardError = redirectStdOut,
                UseShellExecute = !redirectStdOut,
                CreateNoWindow = redirectStdOut
            };

            var process = new Process {
                StartInfo = startInfo,
                EnableRaisingEvents = true
            };

            if (redirectStdOut) {
                // A null Data marks the end of the stream; it and empty lines are dropped, and
                // output lines are logged as Info only when displayOutput is set.
                process.OutputDataReceived += delegate (object sender, DataReceivedEventArgs e) {

                    if (displayOutput && !StringExtensionMethods.IsNullOrEmpty(e.Data)) {
                        _log.InfoFormat("{0}", e.Data);
                    }
                };
                // Error lines are always logged, at Error level, whatever displayOutput says.
                process.ErrorDataReceived += delegate (object sender, DataReceivedEventArgs e) {
                    if (!StringExtensionMethods.IsNullOrEmpty(e.Data)) {
                        _log.ErrorFormat("{0}", e.Data);
                    }
                };
            }
            // Kept so the same start details can be attached to the Fatal entry if Start throws.
            var msg = string.Format("FileName: {0}\n\tWorkingDirectory: {1}\n\tArguments: {2}\n\tVerb: {3}\n\t" +
                                    "RedirectStandardOutput: {4}\n\tUseShellExecute: {5}",
                startInfo.FileName, startInfo.WorkingDirectory, startInfo.Arguments, startInfo.Verb,
                startInfo.RedirectStandardOutput,
                startInfo.UseShellExecute);
            _log.DebugFormat(msg);

            try {
                process.Start();
                // Asynchronous reading has to begin after Start and before the waits below, so the
                // pipes are drained while the tool runs.
                if (redirectStdOut) {
                    process.BeginOutputReadLine();
                    process.BeginErrorReadLine();
                }
            } catch (Exception ex) {
                _log.Fatal(msg, ex);
                // Callers receive the exception's HResult in place of an exit code; an elevation
                // prompt the user declines, for example, ends up here.
                return ex.HResult;
            }

            // Example: with maxExecTime 3000, a tool still running after three seconds gets one
            // warning, then the unbounded wait below continues until it exits.
            if ((maxExecTime != 0) && !process.WaitForExit(maxExecTime) && !process.HasExited) {
                if (displayOutput) {
                    _log.WarnFormat("{0} is longer than usual...", fileName);
                }
            }

            //Ensure process is done
            try {
                // The parameterless wait also lets the asynchronous output handlers finish, so no
                // late lines are lost before the exit code is read.
                process.WaitForExit();
            } catch (Exception e) {
                _log.ErrorFormat("{0}", e.Message);
                return e.HResult;
            }

            if (redirectStdOut) {
                process.CancelOutputRead();
            }
            if (displayOutput) {
                _log.DebugFormat("Exit code for {0}: {1}", fileName, process.ExitCode);
            }
            return process.ExitCode;
        }

        /// <summary>
        /// Public entry to the main overload with the same parameters and defaults.
        /// </summary>
        public static int StartProcess(string fileName, string workingDir, string[] args, bool elevation = false,
                                       bool createNoWindow = false, bool redirectStdOut = false, int maxExecTime = 0, bool displayOutput = true) {
            return ToolProcess(fileName, workingDir, args, elevation, createNoWindow, redirectStdOut, maxExecTime, displayOutput);
        }

        public class BuldozerConfigurator {
            /// <summary>
            /// Runs the configurator with its UI; appId 228820 adds /developer, any other value
            /// passes an empty argument string.
            /// </summary>
            public static int Run(string appId = "107410") {
                return ToolProcess(@"BuldozerConfigurator.exe", Config.InstallDir,
                    new string[] { (appId == "228820") ? "/developer" : "" });
            }

            /// <summary>
            /// Applies defaults without UI to target, capturing output and warning after 3000 ms.
            /// For any appId other than 228820 the first element is empty, so the joined argument
            /// string starts with a space.
            /// </summary>
            public static int ApplyDefault(string appId = "107410", string target = "") {
                return ToolProcess(@"BuldozerConfigurator.exe", Config.InstallDir,
                    new[] { (appId == "228820") ? "/APEX" : "", "/NoUI", target.AddQuote() }, false, true, true,3000);                
            }
            /// <summary>
            /// apply to current config.exe - only ui 
            /// </summary>
            public static int ApplyDefaultNoP(string exePath) {
                // Same run as ApplyDefault for the given exe path, without the /APEX switch.
                return ToolProcess(@"BuldozerConfigurator.exe", Config.InstallDir,
                    new[] { "/NoUI" , exePath.AddQuote() }, false, true, true, 3000);
            }
        }

        public class CfgConvert {
            public static int BinToText(string source, string destination = "", bool rmSource = false,
                bool processDirectory = false, bool displayOutput = true) {
                // Sources whose path contains texheaders are skipped and reported as success (0)
                // without running the tool.
                if (source.Contains("texheaders")) {
                    return 0;
                }
                // Example: source C:\m\config.bin yields destination C:\m\config.cpp. Any other
                // file name is converted in place, and rmSource is forced off so that file is not
                // deleted after its own conversion.
                if (destination == "") {
                    var fileInfo = source.ToFileInfo();
                    if (fileInfo.Name == "config.bin") {
                        destination = $@"{fileInfo.DirectoryName}\{Path.GetFileNameWithoutExtension(source)}.cpp";
                    } else {
                        destination = source;
                        rmSource = false;
                    }
                }
                var args = new[] {"-txt", "-dst", destination.AddQuote(), source.AddQuote()};
                // In-place conversion blanks -dst and its value; the empty strings only leave
                // extra spaces in the joined arguments.
                if (source == destination) {
                    args[1] = args[2] = "";
                }
                int ret = ToolProcess(@"CfgConvert.exe", $@"{Config.InstallDir}\CfgConvert", args, false, true, true, 4000, displayOutput);
                // == binds tighter than &, so this tests rmSource together with a zero exit code;
                // the source is deleted only after a successful run.
                if (rmSource & ret == 0) {
                    File.Delete(source);
                }
                return ret;
            }
        }

        public class BankRev {
            public static int Extract(string destination, string packedFile, bool cleanup = false, bool fixPrefix = false,
                string propertyFileDest = "", bool displayOutput = true) {
                // Cleanup removes destination\name.txt, name being the packed file without
                // extension, before extracting: packedFile x\b.pbo with destination out removes
                // out\b.txt. A non-.pbo input with such a file present is refused with -1, and a
                // failed delete is ignored.
                if (cleanup) {
                    if (
                        File.Exists(destination + Path.DirectorySeparatorChar +
                                    Path.GetFileNameWithoutExtension(packedFile) + ".txt")) {
                        if (packedFile.ToFileInfo().Extension != ".pbo") {
                            Logger.Log.ErrorFormat("{0} - Format not recognized", packedFile);
                            return -1;
                        }
                        try {
                            File.Delete(destination + "\\" + Path.GetFileNameWithoutExtension(packedFile) +
                                        ".txt");
                        } catch (Exception) {}
                    }
                }
                var args = new[] {"-f", destination.AddQuote(), "-prefix", packedFile.AddQuote()};
                int ret = ToolProcess(@"BankRev.exe", $@"{Config.InstallDir}\BankRev", args, false, true,
                    true, 4000, displayOutput);
                // Called whether or not the extraction succeeded; the tool's exit code is returned
                // unchanged.
                PostExtract(destination, packedFile, cleanup, propertyFileDest);    
                return ret;
            }

            public static void PostExtract(string destination, string packedFile, bool cleanup, string propertyFileDest) {
            }
        }

        public class WorkDrive {
            /// <summary>
            /// Built once at type initialization from Config.InstallDir, so later changes to
            /// InstallDir are not seen here.
            /// </summary>
            private static string _directory = Config.InstallDir + "\\workdrive";
            private static string _executable = "workdrive.exe";

            public static int Run(string[] args) {
                // Uses the defaults, shell execute without output capture; the call still blocks
                // until the tool exits.
                return ToolProcess(_executable, _directory, args);
            }

            public static int ExtractPBO(string path) {
                var args = new[] {"/extract", path.AddQuote()};
                return ToolProcess(_executable, _directory, args);
            }
        }

        public class Launcher {
            public static int Run(string[] args = null) {
                // A null list becomes one empty argument, so the tool starts with no arguments.
                if (args == null) {
                    args = new[] {""};
                }
                // elevation is true, so it starts through the shell with the runas verb.
                return ToolProcess(@"arma3tools.exe", Config.InstallDir, args, true);
            }

            public static int ShowLicense(string requester = "Arma_3_Tools") {
                // Arguments become /tool=<requester> /mode=license, also started elevated.
                return ToolProcess(@"arma3tools.exe", Config.InstallDir, new[] {"/tool=" + requester, "/mode=license"}, true);
            }
        }
    }
}
