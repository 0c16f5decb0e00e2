/*
 * Starts the Windows Forms tool. It first sets up LibCommon logging and paths, then loads the
 * configuration from the command-line arguments and checks it. A failed check is only logged as a
 * warning, so startup still continues. Finally it runs formMain on the UI thread. The static
 * handlers log application exit, thread exit and modal enter/leave, and each one swallows any
 * exception thrown while logging.
 */
using System;
using System.Windows.Forms;

namespace SoundTools
{
	static class Program
	{
		//* PROGRAM ENTRY POINT
		[STAThread]
		static void Main( string[] args )
		{
			//* INIT
			//* Create libs and fetch paths
			LibCommon.Main.Init( "SoundUtils", string.Empty, @"..\Logs\" );
			
			//* INIT
			//* Check stuff
			config.Init( args );
			if( !config.Check() ) LibCommon.Logger.Log.Warn( string.Format( "{0}: bad installation", Application.ProductName ) );


			//* INIT
			//* Start & main loop
			LibCommon.Logger.Log.Info( string.Format( "{0} Started", Application.ProductName ) );
			// Set before Application.Run, so code run by the form sees the Audio folder under the
			// install directory.
			WorkDirectory = System.IO.Path.Combine(LibCommon.Config.InstallDir, "Audio");

			Application.EnableVisualStyles( );
			Application.SetCompatibleTextRenderingDefault( false );
			Application.Run( new formMain( ) );
		}


		#region GarbadgeCollector

		internal static void OnApplicationExit( object sender, EventArgs e )
		{
			try { LibCommon.Logger.Log.Info( string.Format( "{0} Ended", Application.ProductName ) ); }
			catch { }
		}

		internal static void OnApplicationThreadExit( object sender, EventArgs e )
		{
			try { LibCommon.Logger.Log.Info( string.Format( "{0} Exited", Application.ProductName ) ); }
			catch { }
		}

		internal static void OnApplicationEnterThreadModal( object sender, EventArgs e )
		{
			try { LibCommon.Logger.Log.Debug( string.Format( "Modal event entered: {0}", e.ToString() ) ); }
			catch { }
		}

		internal static void OnApplicationLeaveThreadModal( object sender, EventArgs e )
		{
			try { LibCommon.Logger.Log.Debug( string.Format( "Modal event exited: {0}", e.ToString() ) ); }
			catch { }
		}
		#endregion GarbadgeCollector

		internal static string WorkDirectory = "";
	}
}

// EOF
