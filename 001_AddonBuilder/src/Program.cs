/*
 * Starts the tool either as a command-line batch build or as a window application. Main creates
 * the loggers, lets ProcessCommandLine parse the arguments and end the run on a parse error or a
 * help request, and then initializes Steam. It then chooses a path: when a source and a
 * destination were given, it attaches a console appender, prints a header and runs Builder;
 * otherwise it opens the GUI. The static Logger, UserLogger and ConsoleAdded fields are shared by
 * all these steps. UserLogger output reaches the console only after AddConsoleLogger has attached
 * its appender.
 */
namespace AddonBuilder
{
    using System;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using log4net;
    using log4net.Appender;
    using log4net.Core;
    using log4net.Layout;
    using Tasks;

    public class Program
    {
        /// <summary>
        /// Printed verbatim by ProcessCommandLine for -help; the options it lists mirror those
        /// registered in BuilderCommandLine.Parse, so a new option needs an entry in both places.
        /// </summary>
        private static readonly string help =
            "\r\nAddon Builder is a packing tool created by Selrovel Interactive. The purpose of \r\nthis tool is to convert all data into formats readable by the Real Virtuality \r\nengine and pack them into a single archive. \r\n\r\nSYNTAX\r\n------\r\nGUI mode:\r\nAddonBuilder.exe\r\n\r\nCLI mode:\r\nAddonBuilder.exe source_path destination_path [-help] [-packonly] [-clear] \r\n                 [-temp=<temporary folder path>] [-prefix=<addon prefix>]  \r\n                 [-project=<project path>] [-sign=<private key file>] \r\n                 [-include=<file name>] \r\n                 [-binarize=<path to binarize.exe>] \r\n                 [-cfgconvert=<path to cfgConvert.exe>] \r\n                 [-filebank=<path to filebank.exe>] \r\n                 [-dssignfile=<path to dssignfile.exe>]\r\n                 [-toolsDirectory=<path to Arma 3 Tools directory>]\r\n                 [-binarizeAllTextures]\r\n                 [-binarizeFullLogs]\r\n                 [-binarizeNoLogs]\r\n\r\n  source_path          Path to source folder to make PBO addon.\r\n                       (Mandatory parameter.)\r\n  destination_path     Path to folder to save the final PBO. \r\n                       (Mandatory parameter.)\r\n  -help                Shows this help.\r\n  -packonly            Only stores the folder to a PBO. Does NOT binarize \r\n                       files. (Binarization is default behaviour.)\r\n  -clear               Before binarizing, the content of subfolder for the \r\n                       current project is deleted.\r\n  -temp                Path for the folder which stores binarized files, \r\n                       default destination is temp in Windows, if no value is \r\n                       present then the last folder is used, if you use the \r\n                       same folder, the next time you binarize the same addon \r\n                       it will take less time.\r\n  -prefix              Relative path to files used in addon, if not present \r\n                       then this value is calculated automatically.\r\n  -project             Path to folder where project starts from, if you are \r\n                       packing only the part of the project.\r\n  -sign                Private BI key (*.BIPRIVATEKEY) file that will be used \r\n                       to sign the addon. Addons created with a signature can \r\n                       be added to secure servers.\r\n  -include             Directly copies matched files to PBO. Absolute path to \r\n                       file with wildcard patterns. separator is ';' and ','.\r\n  -exclude             Absolute or relative file path. Contains patterns of \r\n                       files which are excluded from final pbo. Look for \r\n                       'exclude.lst' file in Arma3Tools install dir for \r\n                       an example of exclude file content.\r\n  -binarize            Path to Binarize tool. Default Binarize tool is used \r\n                       if not specified.\r\n  -cfgconvert          Path to cfg convert tool. default is used if \r\n                       not specified.\r\n  -filebank            Path to filebank tool. Default tool from Arma 3 Tools \r\n                       is used if not specified.\r\n  -dssignfile          Path to DSSignFile tool. Default tool from Arma 3 Tools \r\n                       is used if not specified.\r\n  -toolsDirectory      Specifies the path to Arma 3 Tools directory with other \r\n                       tools (Binarize, CfgConvert, Filebank, ...). By default\r\n                       is the directory retrieved from Steam client.\r\n  -binarizeAllTextures Binarize all .TGA, .PNG textures even if they are not \r\n                       referenced by any model or included in \r\n                       any textures.lst file.\r\n  -binarizeFullLogs    Enables extended logging.\r\n  -binarizeNoLogs      Disables extended logging.\r\n\r\nEXAMPLE\r\n-------\r\n  C:\\addon D:\\addon_build -clear -sign=C:\\keys\\telvirix.biprivatekey -project=C: -include=C:\\include.txt -exclude=C:\\exclude.lst -binarize=C:\\MyBinarize.exe -binarizeAllTextures\r\n\r\n\r\nADDITIONAL HELP\r\n---------------\r\n  https://community.telvirix.com/wiki/Addon_Builder\r\n";
        /// <summary>
        /// When true, AddConsoleLogger returns at once and attaches nothing.
        /// </summary>
        private static readonly bool ForcedConsoleLogger = false;
        private static ILog Logger;
        /// <summary>
        /// Carries messages meant for the person running the tool, and it is the only logger that
        /// AddConsoleLogger attaches the colored console appender to.
        /// </summary>
        private static ILog UserLogger;
        /// <summary>
        /// Set by AddConsoleLogger so that calls from several error and batch paths attach the
        /// appender once rather than printing every line twice.
        /// </summary>
        private static bool ConsoleAdded = false;

        /// <summary>
        /// Needed because the GUI path and the error message box create WPF objects on this thread,
        /// and WPF requires a single-threaded apartment.
        /// </summary>
        [STAThread]
        private static void Main(string[] args)
        {
            // When concurrently calling SteamHelper.instance() and log4net.LogManager.GetLogger(), this weired situation may happen:
            // the reference GetLogger() return is null, even though the method documentation says it will always return a non-null result.
            // Is it a bug? 

            // For now, I've found only this workaround: lazy initialization of field Logger.
            // Initialize the logger in very beginning
            Logger = LogManager.GetLogger("AddonBuilder");
            // Both loggers must exist before ProcessCommandLine runs, since its error branches
            // write to them.
            UserLogger = LogManager.GetLogger("user");

            BuilderCommandLine builderArgs;
            // A true result means parsing failed or help was printed; builderArgs may then be
            // null, so the run ends here.
            if (ProcessCommandLine(args, out builderArgs))
            {
                return;
            }

            // A Steam failure ends a GUI run, because ShowSteamError has already informed the
            // user. A batch run continues, because RunCommandLineApp can take the tools path from
            // the command line or fall back to the executable's folder.
            if (!InitializeSteam(builderArgs) && !builderArgs.BatchExecution)
            {
                return;
            }

            try
            {
                if (builderArgs.BatchExecution)
                {
                    // Attached before the header so that the header and all build messages sent
                    // through UserLogger reach the console.
                    AddConsoleLogger();
                    PrintHeaderToLogger();

                    RunCommandLineApp(builderArgs);
                }
                else
                {
                    StartGUIApp();
                }
            }
            catch (Exception e)
            {
                // Any exception escaping the build or the GUI is recorded on both loggers, and
                // Main then returns normally instead of ending the process with an unhandled
                // exception.
                Logger.Fatal(e);
                UserLogger.Fatal(e);
            }
        }

        /// <summary>
        /// Returns true when Steam initialized and, for a GUI run, a tools path was found. For a
        /// batch run an empty tools path is not treated as an error here, because RunCommandLineApp
        /// has its own fallbacks.
        /// </summary>
        private static bool InitializeSteam(BuilderCommandLine builderArgs)
        {
            try
            {
                // Force Steam Helper to set Steam APP ID of Arma 3 Tools.
                // When run under wrong app id, there can be problems with retrieving Arma 3 install path.
                Utils.Steam.Helpers.ForceSteamAppId(233800);

                InitSteam();

                if (string.IsNullOrWhiteSpace(Steam.SteamHelper.Instance().Arma3ToolsPath) && !builderArgs.BatchExecution)
                {
                    // User did not force Tools path on command line and it has not been retrieved from Steam client.
                    UserLogger.Error("Arma 3 Tools are not installed.");

                    AddConsoleLogger();
                    PrintHeaderToLogger();

                    ShowSteamError("Arma 3 Tools are not installed.");
                    return false;
                }

                return true;
            }
            catch (Exception e)
            {
                // We don't stop if user specified batch processing throught command line, since we have default values for path to Arma 3 tools.
                if (!builderArgs.BatchExecution)
                {
                    UserLogger.Error("Error during Steam initialization", e);

                    AddConsoleLogger();
                    PrintHeaderToLogger();
                    ShowSteamError(e.Message);
                }

                // Also returned for batch runs, where Main ignores it because BatchExecution is
                // true.
                return false;
            }
        }

        /// <summary>
        /// Kept apart from InitializeSteam, which batch runs call too: a method that names a window
        /// type cannot be compiled where no window library exists.
        /// </summary>
        private static void ShowSteamError(string message)
        {
            // The console is hidden first so that only the dialog is visible to the user.
            HideConsole.HideConsoleWindow();

            var app = new App();
            // Loads the resources declared with App before the message box is created; the App is
            // never Run here, so nothing keeps the process alive once this method returns.
            app.InitializeComponent();

            SharedResources.ModernMessageBox.Show(message, "Error during Steam initialization");
        }


        /// <summary>
        /// Returns true when the caller should stop: after logging a missing or invalid argument,
        /// or after printing help. Otherwise it returns false with a parsed builderArgs, including
        /// when no arguments were given at all.
        /// </summary>
        private static bool ProcessCommandLine(string[] args, out BuilderCommandLine builderArgs)
        {
            try
            {
                builderArgs = BuilderCommandLine.Parse(args);
            }
            catch (MissingCommandLineArgumentException e)
            {
                AddConsoleLogger();
                PrintHeaderToLogger();

                // For example, given only a source path, Parse throws with ArgumentName
                // destination_path, and the user sees "Missing argument.
                // [ArgumentName]=destination_path, Destination dir is mandatory.".
                string message = string.Format("Missing argument. [ArgumentName]={0}, {1}", e.ArgumentName, e.Message);
                Logger.Error(e);
                UserLogger.Error(message);
                UserLogger.Info("Use -help to see all parameters and example");

                // An out parameter must be assigned on every return, so null is set before
                // stopping.
                builderArgs = null;
                return true;
            }
            catch (InvalidCommandLineArgumentException e)
            {
                AddConsoleLogger();
                PrintHeaderToLogger();

                string message = string.Format("Invalid value for argument specified. [ArgumentName]={0}, {1}", e.ArgumentName, e.Message);
                Logger.Error(e);
                UserLogger.Error(message);
                UserLogger.Info("Use -help to see all parameters and example");

                builderArgs = null;
                return true;
            }

            // Help is checked only after a successful parse, so an invalid option elsewhere on the
            // line reports an error instead of showing help.
            if (builderArgs.PrintHelp)
            {
                AddConsoleLogger();
                // The header goes straight to the console rather than through UserLogger, so it
                // appears without the date and level prefix that the appender layout adds.
                PrintHeaderToConsole();

                Console.WriteLine(help);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Unlike AddConsoleLogger, this has no guard and prints the header again on each call;
        /// each run path in this class calls it at most once.
        /// </summary>
        private static void PrintHeaderToLogger()
        {
            UserLogger.Info("==========================================================================");
            UserLogger.Info("WELCOME TO ADDON BUILDER");
            UserLogger.InfoFormat("Version: {0}", Utils.ApplicationExtension.GetVersion());
            UserLogger.Info("==========================================================================");
            UserLogger.Info("");
        }

        private static void PrintHeaderToConsole()
        {
            Console.WriteLine("==========================================================================");
            Console.WriteLine("WELCOME TO ADDON BUILDER");
            Console.WriteLine("Version: {0}", Utils.ApplicationExtension.GetVersion());
            Console.WriteLine("==========================================================================");
            Console.WriteLine();
        }

        /// <summary>
        /// Attaches a colored console appender to UserLogger only, so output from Logger is not
        /// shown on the console by this appender.
        /// </summary>
        private static void AddConsoleLogger()
        {
            if (ForcedConsoleLogger)
            {
                return;
            }

            if (ConsoleAdded)
            {
                return;
            }

            // In the pattern, %-5level pads the level name to five characters: INFO appears as
            // "INFO " while ERROR fills the field, which keeps the messages aligned.
            var consoleAppender = new ManagedColoredConsoleAppender
            {
                Layout = new PatternLayout("[%date] [%-5level]: %message%newline")
            };

            // Only Error, Debug and Info get a color mapping here; other levels, such as Warn,
            // have no mapping of their own.
            consoleAppender.AddMapping(new ManagedColoredConsoleAppender.LevelColors
            {
                Level = Level.Error, ForeColor = ConsoleColor.Red,
            });
            consoleAppender.AddMapping(new ManagedColoredConsoleAppender.LevelColors
            {
                Level = Level.Debug, ForeColor = ConsoleColor.DarkGreen,
            });
            consoleAppender.AddMapping(new ManagedColoredConsoleAppender.LevelColors
            {
                Level = Level.Info, ForeColor = ConsoleColor.Gray,
            });
            // Must run after the mappings are added, because log4net applies the level mappings
            // and options in this call before the appender is used.
            consoleAppender.ActivateOptions();

            ((log4net.Repository.Hierarchy.Logger)UserLogger.Logger).AddAppender(consoleAppender);
            // Set only after the appender is attached, so a later call becomes a no-op.
            ConsoleAdded = true;
        }

        /// <summary>
        /// Scans the appenders of every log4net repository and returns the first whose name matches
        /// exactly, with case counting. Returns null when none matches.
        /// </summary>
        public static IAppender FindAppender(string appenderName)
        {
            return LogManager.GetAllRepositories()
                             .SelectMany(t => t.GetAppenders()).FirstOrDefault(appender => appender.Name == appenderName);
        }

        private static void InitSteam()
        {
            Steam.SteamHelper.Instance().Init();
        }

        /// <summary>
        ///     Runs the command line application from given arguments.
        /// </summary>
        private static void RunCommandLineApp(BuilderCommandLine builderArgs)
        {
            AddonBuilderConfigurationSection builderSection = null;

            string arma3ToolsPath = builderArgs.Arma3ToolsPath;
            string exeDirectory;
            SteamUserData steamUserData;

            // The tools path is chosen in this order: the -toolsDirectory value if it names an
            // existing directory, then the path reported by SteamHelper, then the folder holding
            // the running executable. For example, with no -toolsDirectory and no path from Steam,
            // a tool run from C:\Tools\AddonBuilder.exe uses C:\Tools.
            if (!string.IsNullOrWhiteSpace(arma3ToolsPath) && Directory.Exists(arma3ToolsPath))
            {
                // User forced directory path with tools through command line.
                UserLogger.InfoFormat("Arma 3 Tools path forced by from command line: '{0}'.", arma3ToolsPath);
            }
            else
            {
                // Get default Arma 3 Tools path retrived from steam client.
                arma3ToolsPath = Steam.SteamHelper.Instance().Arma3ToolsPath;

                if (string.IsNullOrWhiteSpace(arma3ToolsPath) || !Directory.Exists(arma3ToolsPath))
                {
                    // Arma 3 Tools are not installed in default location (done by Steam client).
                    exeDirectory = Directory.GetParent(Assembly.GetEntryAssembly().Location).FullName;
                    arma3ToolsPath = exeDirectory;
                    UserLogger.InfoFormat("Arma 3 Tools path not set. Reverting to default path: '{0}'.", arma3ToolsPath);
                }
                else
                {
                    UserLogger.InfoFormat("Arma 3 Tools path retrived from Steam client: '{0}'.", arma3ToolsPath);
                }
            }


            // Load custom configuration from the config file
            // (This code can not be moved before the config file gets written)
            builderSection = (AddonBuilderConfigurationSection) System.Configuration.ConfigurationManager.GetSection("addonBuilderSettings");

            // The user id and nick are copied only when a SteamHelper instance exists; otherwise
            // the SteamUserData object is passed on with default values.
            steamUserData = new SteamUserData();
            if (Steam.SteamHelper.Instance() != null)
            {
                steamUserData.UserId = Steam.SteamHelper.Instance().UserSteamId;
                steamUserData.UserNick = Steam.SteamHelper.Instance().UserNick;
            }

            // Combines the parsed arguments, the chosen tools path, the configuration section
            // (null when addonBuilderSettings is absent from the config file) and the Steam user
            // data.
            var configuration = new BuilderConfiguration(builderArgs, arma3ToolsPath, builderSection, steamUserData);

            var builder = new Builder(configuration);
            // The result code is only logged at debug level; Main returns void, so the code does
            // not become the process exit code.
            BuildTaskResult<int> result = builder.Run();
            Logger.DebugFormat("Build finished. [ResultCode]={0}", result.Result);
        }

        private static void StartGUIApp()
        {
            HideConsole.HideConsoleWindow();

            var application = new App();
            application.InitializeComponent();
            // Blocks on the GUI message loop until the application shuts down, after which Main
            // returns.
            application.Run();
        }

    
    }
}
