/*
 * Entry point that initializes configuration and logging, then runs the main form. A failed
 * installation check only produces a warning, and startup continues. The static handlers log
 * application lifecycle events, and AttachDebugConsole toggles a native console window.
 */
using System;
using System.Windows.Forms;

namespace imageToPAA
{
	static class Program
	{
		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main(string[] args)
		{
			// Runs before Logger.Setup, so nothing in config.init can log through Logger.Log,
			// which is still null here.
			config.init(args);
			Logger.Setup();
			
			// checking installation
			if (!config.check())
			{
				Logger.Log.Warn(string.Format("{0}: bad installation", Application.ProductName));
			}

			Logger.Log.Info(string.Format("{0} Started", Application.ProductName));

			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			Application.Run(new formMain());
		}

		internal static void OnApplicationExit(object sender, EventArgs e)
		{
			// Swallows any failure so logging cannot disturb shutdown; the three handlers below
			// follow the same pattern.
			try
			{
				Logger.Log.Info(string.Format("{0} Ended", Application.ProductName));
			}
			catch
			{
			}
		}

		internal static void OnApplicationThreadExit(object sender, EventArgs e)
		{
			try
			{
				Logger.Log.Info(string.Format("{0} Exited", Application.ProductName));
			}
			catch
			{
			}
		}

		internal static void OnApplicationEnterThreadModal(object sender, EventArgs e)
		{
			try
			{
				// Written at Debug level, below the root's Info threshold set in Logger.Setup, so
				// it is filtered out.
				Logger.Log.Debug(string.Format("Modal event entered: {0}", e.ToString()));
			}
			catch
			{
			}
		}

		internal static void OnApplicationLeaveThreadModal(object sender, EventArgs e)
		{
			try
			{
				Logger.Log.Debug(string.Format("Modal event exited: {0}", e.ToString()));
			}
			catch
			{
			}
		}

		internal static void AttachDebugConsole()
		{
			// Each call flips the state: one call allocates a console, the next frees it, and
			// config.AttachedConsole records which is current.
			if (config.AttachedConsole == false)
			{
				Microsoft.OneCode.Utilities.NativeMethods.AllocConsole();
				Console.Title = "ImageToPAA: stdout";
				Console.WriteLine("Console initialized.");
				config.AttachedConsole = true;
			}
			else
			{
				Microsoft.OneCode.Utilities.NativeMethods.FreeConsole();
				config.AttachedConsole = false;
			}
		}
	}
}
