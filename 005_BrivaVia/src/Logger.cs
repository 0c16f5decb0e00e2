/*
 * Configures log4net in code rather than from a config file. Setup builds a pattern layout, a
 * date-rolling file appender and an in-memory appender, attaches both to the root of the default
 * hierarchy at Info level, then calls Start. Start stores the root logger in the static Log field
 * and writes a banner with the executable, version and environment details. Log stays null until
 * Setup has run, so Setup must come before any logging.
 */
using log4net;
using log4net.Appender;
using log4net.Config;
using log4net.Layout;
using log4net.Repository.Hierarchy;
using System;
using System.IO;
using System.Windows.Forms;

namespace BrivaVia
{
    using Level = log4net.Core.Level;

    internal class Logger
    {
        private const string CfgConversionPattern = "%date [%level]: %message%newline";

        /// <summary>
        /// This is a directory, not a file name; because StaticLogFileName is false, each file's
        /// name is this path plus the DatePattern, ending in the product name, the yyyy.MM.dd date
        /// and "rpt".
        /// </summary>
        private const string CfgFile = @"..\Logs\";

        public static ILog Log;

        #region --- Function Setup ---

        public static void Setup()
        {
            var layout = new PatternLayout {ConversionPattern = CfgConversionPattern};
            // log4net applies property values only when ActivateOptions is called, so it must
            // follow the property setup and come before the object is used.
            layout.ActivateOptions();

            var appender = new RollingFileAppender
            {
                File = CfgFile,
                AppendToFile = true,
                RollingStyle = RollingFileAppender.RollingMode.Date,
                DatePattern =
                    string.Format("'{0}'.yyyy.MM.dd.'rpt'", Application.ProductName),
                StaticLogFileName = false,
                Layout = layout
            };
            appender.ActivateOptions();

            var memoryAppender = new MemoryAppender();
            memoryAppender.ActivateOptions();

            var h = (Hierarchy) LogManager.GetRepository();
            h.Root.AddAppender(appender);
            h.Root.AddAppender(memoryAppender);
            h.Root.Level = Level.Info;
            // Marks the hierarchy as configured, since appenders were added by hand instead of
            // through a configurator.
            h.Configured = true;

            Start();
        }

        #endregion --- Function Setup ---

        #region --- Function Start ---

        private static void Start()
        {
            // Log init
            Log = LogManager.GetLogger("");
            Log.Info("Logger initialized");

            // Any failure while writing the banner is swallowed, so startup continues.
            try
            {
                Log.Info("=====================================================================");
                Log.InfoFormat("== {0} ==", Application.ExecutablePath);
                Log.InfoFormat("Version: {0}", Application.ProductVersion);
                Log.Info("=====================================================================");
            }
            catch
            {
            }

            try
            {
                Log.InfoFormat("System/Current dir: {0}", Environment.CurrentDirectory);
                Log.InfoFormat("System/Command line: {0}", Environment.CommandLine);
                Log.InfoFormat("System/OS Version: {0}", Environment.OSVersion);
                Log.InfoFormat("System/OS 64bit: {0}", Environment.Is64BitOperatingSystem);
                Log.InfoFormat("System/Process 64bit: {0}", Environment.Is64BitProcess);
                Log.InfoFormat("System/Personal dir: {0}",
                    Environment.GetFolderPath(Environment.SpecialFolder.Personal));
                Log.InfoFormat("System/Local App Data dir: {0}",
                    Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData));
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                    MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, false);
                throw;
            }
        }

        #endregion --- Function Start ---
    }
}
