/*
 * Configures log4net in code for the whole process and writes a startup banner describing the
 * running program and machine. Setup reads the public static settings RootLevel, AppName and
 * CfgFile, builds the layouts and appenders, attaches them to the root of the default repository
 * and stores a logger in Log, so those settings must be assigned before Setup runs. Start only
 * writes through Log and therefore needs a prior Setup, which calls it itself unless start was
 * passed as false.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using log4net;
using log4net.Appender;
using log4net.Core;
using log4net.Layout;
using log4net.Repository.Hierarchy;
using LibCommon.Helpers;

namespace LibCommon {
    public class Logger {
        private const string CfgConversionPattern = "%date [%level]: %message%newline";
        /// <summary>
        /// Assigned by Setup and null until then, so logging through it before Setup throws.
        /// </summary>
        public static ILog Log;
        public static string AppName = "";

        /// <summary>
        /// Evaluated on each read, so only the RootLevel value at the moment Setup builds its
        /// layouts counts. At Debug the pattern adds the thread and the calling class and method;
        /// any other level gets the short date, level and message form. Both layouts in Setup use
        /// this property, so the file output changes along with the console.
        /// </summary>
        private static string CfgConversionPatternConsole =>
            ((RootLevel == Level.Debug) ? "%date %thread [%level] [%C.%M]: %message%newline" : CfgConversionPattern);

        private static bool _outputStart = true;
        /// <summary>
        /// Folder for the rolling file; the appender appends the date-based name from DatePattern
        /// to it.
        /// </summary>
        public static string CfgFile = @"..\Logs\";
        public static Level RootLevel = Level.Info;

        /// <summary>
        /// The flag is kept, so a later parameterless Setup call also honours it.
        /// </summary>
        public static void Setup(bool start) {
            _outputStart = start;
            Setup();
        }

        /// <summary>
        ///     Load logger configuration
        /// </summary>
        public static void Setup() {
            var patternLayout = new PatternLayout {
                ConversionPattern = CfgConversionPatternConsole
            };
            patternLayout.ActivateOptions();

            var consolePatternLayout = new PatternLayout {
                ConversionPattern = CfgConversionPatternConsole
            };
            consolePatternLayout.ActivateOptions();

            // With StaticLogFileName off, the file name is CfgFile followed by DatePattern, whose
            // quoted parts are literal: AppName "Tool" gives names of the form Tool.yyyy.MM.dd.rpt
            // with the current day filled in, and a new file starts when the day changes.
            // MinimalLock holds the file only during each write.
            var roller = new RollingFileAppender {
                File = CfgFile,
                AppendToFile = true,
                RollingStyle = RollingFileAppender.RollingMode.Date,
                DatePattern = $"'{AppName}'.yyyy.MM.dd.'rpt'",
                StaticLogFileName = false,
                Layout = patternLayout,
                LockingModel = new FileAppender.MinimalLock {}
            };
            roller.ActivateOptions();

            var console = new ManagedColoredConsoleAppender {
                Layout = consolePatternLayout
            };

            console.AddMapping(new ManagedColoredConsoleAppender.LevelColors {
                Level = Level.Debug,
                ForeColor = ConsoleColor.Cyan
            });
            console.AddMapping(new ManagedColoredConsoleAppender.LevelColors {
                Level = Level.Info,
                ForeColor = ConsoleColor.White
            });
            console.AddMapping(new ManagedColoredConsoleAppender.LevelColors {
                Level = Level.Warn,
                ForeColor = ConsoleColor.Yellow
            });
            console.AddMapping(new ManagedColoredConsoleAppender.LevelColors {
                Level = Level.Error,
                ForeColor = ConsoleColor.Red
            });
            console.AddMapping(new ManagedColoredConsoleAppender.LevelColors {
                Level = Level.Fatal,
                ForeColor = ConsoleColor.White,
                BackColor = ConsoleColor.Red
            });
            console.ActivateOptions();

            var consoleAppender = new ConsoleAppender {
                Layout = patternLayout
            };
            consoleAppender.ActivateOptions();


            // Keeps logged events in process memory in addition to the console and file output.
            var memAppender = new MemoryAppender();
            memAppender.ActivateOptions();

            var hierarchy = (Hierarchy) LogManager.GetRepository();
            // Appenders are added, not replaced, so each further Setup call attaches another
            // console, file and memory appender and every message is then written once per call.
            hierarchy.Root.AddAppender(console);
            hierarchy.Root.AddAppender(roller);
            hierarchy.Root.AddAppender(memAppender);

            hierarchy.Root.Level = RootLevel;
            hierarchy.Configured = true;

            // A logger with no level of its own, so it takes the root level and root appenders
            // configured above.
            Log = LogManager.GetLogger("");

            if (_outputStart) {
                Start();
            }
        }

        public static void Start() {
            Log.Info("Logger initialized");
            // The Application properties read assembly attributes; any failure here is swallowed
            // so the rest of the banner is still written.
            try {
                Log.Info("=====================================================================");
                Log.InfoFormat("{0}", Application.ProductName);
                Log.InfoFormat("== {0} {1}==", Application.ExecutablePath, "");
                Log.Info("Build: " + "Public");
                Log.InfoFormat("Version: {0}", Application.ProductVersion);
                Log.InfoFormat("ProductName: {0}", Application.ProductName);
                Log.Info("=====================================================================");
            } catch {}

            Log.InfoFormat("Privileges: IsProcessElevated={0} IsRunAsAdmin={1}",
                Windows.IsProcessElevated(), Windows.IsRunAsAdmin());

            Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();

            // Builds one tab-indented line per loaded assembly with its full name, runtime version
            // and entry point; the entry point is blank for assemblies without one, such as
            // libraries.
            string loadedAssemblies = assemblies.Aggregate("",
                (current, assembly) =>
                    current +
                    $"\n\t{assembly.FullName} {assembly.ImageRuntimeVersion} {assembly.EntryPoint}");
            Log.InfoFormat("Loaded assemblies:{0}", loadedAssemblies);

            string systemInfo = "";
            systemInfo += $"\n\tSystem/Current dir: {Environment.CurrentDirectory}";
            systemInfo += $"\n\tSystem/Command line: {Environment.CommandLine}";
            systemInfo += $"\n\tSystem/OS Version: {Environment.OSVersion}";
            systemInfo += $"\n\tSystem/OS 64bit: {Environment.Is64BitOperatingSystem}";
            systemInfo += $"\n\tSystem/Process 64bit: {Environment.Is64BitProcess}";
            systemInfo += $"\n\tSystem/Personal dir: {Environment.GetFolderPath(Environment.SpecialFolder.Personal)}";
            systemInfo +=
                $"\n\tSystem/Local App Data dir: {Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)}";
            Log.InfoFormat("System info:{0}\n", systemInfo);
            Log.Info("=====================================================================");
        }
    }
}
