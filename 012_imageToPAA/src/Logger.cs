/*
 * Configures log4net in code and exposes the root logger through the static Log field for the rest
 * of the program. Setup builds one pattern layout and gives it to a date-rolling file appender. It
 * then attaches that appender and an in-memory appender to the hierarchy root at Info level.
 * Finally it calls Start, which fetches the root logger and writes a banner with executable and
 * environment details. Log stays null until Setup has run, so Setup must come before any logging,
 * as Program.Main arranges.
 */
using log4net;
using log4net.Core;
using System;
using System.Windows.Forms;
using log4net.Repository;
using log4net.Repository.Hierarchy;
using log4net.Appender;
using log4net.Layout;

namespace imageToPAA
{
	class Logger
	{
		private const string CfgConversionPattern = "%date [%level]: %message%newline";
		private const string CfgFile = @"..\Logs\";

		public static ILog Log;

		// Setup initialize the configuration of the log4net appenders
		public static void Setup()
		{
			// Layout
			var patternLayout = new PatternLayout();
			patternLayout.ConversionPattern = CfgConversionPattern;
			// ActivateOptions applies the properties set above; each log4net component here needs
			// it after its settings change.
			patternLayout.ActivateOptions();

			// File appender 
			var fileAppender = new RollingFileAppender();
			fileAppender.File = CfgFile;
			fileAppender.AppendToFile = true;
			fileAppender.RollingStyle = RollingFileAppender.RollingMode.Date;
			fileAppender.DatePattern = "'ImageToPAA'.yyyy.MM.dd.'rpt'";
			// With a non-static file name, the date pattern is joined to the Logs folder path for
			// every write, so each day's entries land in their own dated file.
			fileAppender.StaticLogFileName = false;
			fileAppender.Layout = patternLayout;
			fileAppender.ActivateOptions();
						
			// Memory appender 
			var memory = new MemoryAppender();
			memory.ActivateOptions();

			var hierarchy = (Hierarchy)LogManager.GetRepository();
			hierarchy.Root.AddAppender(fileAppender);
			hierarchy.Root.AddAppender(memory);
			// Info threshold: Debug calls, such as Program's modal-event handlers, are dropped.
			hierarchy.Root.Level = Level.Info;
			hierarchy.Configured = true;

			Start();
		}

		static void Start()
		{
			Log = LogManager.GetLogger(""); // root logger
			Log.Info("Logger initialized");

			// append interesting things
			try
			{
				Log.Info("=====================================================================");
				Log.InfoFormat("== {0} ==", System.Windows.Forms.Application.ExecutablePath);
				Log.InfoFormat("Version: {0}", System.Windows.Forms.Application.ProductVersion);
				Log.Info("=====================================================================");
			}
			catch {
			}

			try
			{
				Log.InfoFormat("System/Current dir: {0}", System.Environment.CurrentDirectory);
				Log.InfoFormat("System/Command line: {0}", System.Environment.CommandLine);
				Log.InfoFormat("System/OS Version: {0}", System.Environment.OSVersion);
				Log.InfoFormat("System/OS 64bit: {0}", System.Environment.Is64BitOperatingSystem);
				Log.InfoFormat("System/Process 64bit: {0}", System.Environment.Is64BitProcess);
				Log.InfoFormat("System/Personal dir: {0}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal));
				Log.InfoFormat("System/Local App Data dir: {0}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData));
			}
			catch (Exception ex)
			{
				// don't log exceptions in the log procedure
				MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, false);
				// Rethrows after the user has seen the message, so a failure while reading
				// environment details reaches the caller of Setup.
				throw;
			}
		}
	}
}
