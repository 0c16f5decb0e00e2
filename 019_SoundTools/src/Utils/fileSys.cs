using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.IO;

namespace SoundTools.Utils
{
	class fileSys
	{
		////////////////////////////////////////////////////////////////////////////////// 
		// Checks ////////////////////////////////////////////////////////////////////// 
		////////////////////////////////////////////////////////////////////////////////
		///< PRIVATE FUNCTIONS
		enum pathType
		{
			directory,
			file,
			unknown
		}


		private static pathType getPathType( string path )
		{
			// A file is checked first; a path that is neither file nor directory gives unknown.
			if( File.Exists( path ) ) return pathType.file;
			else if( Directory.Exists( path ) ) return pathType.directory;
			return pathType.unknown;
		}



		/////////////////////////////////////////////////////////////////////////
		///< PUBLIC FUCNTIONS
		public static bool isDirectory( string path )
		{
			return getPathType( path ) == pathType.directory;
		}




		public static bool isFile( string path )
		{
			return getPathType( path ) == pathType.file;
		}




		public static bool isValidFile( string path )
		{
			return false;
		}


		////////////////////////////////////////////////////////////////////////////////// 
		// Execution /////////////////////////////////////////////////////////////////// 
		////////////////////////////////////////////////////////////////////////////////
		/*
 - Open the folder in explorer ( the containing folder for a file )
    -
        path: file or folder to open */
		public static void openInExplorer( string path )
		{
			Process process;
			process = new Process( );
			process.StartInfo.FileName = "explorer.exe";
			// Explorer is given the containing folder for a file, so it opens the folder rather
			// than the file.
			if( isFile( path ) ) path = Path.GetDirectoryName( path );
			// Quoted so paths with spaces reach explorer as one argument.
			process.StartInfo.Arguments = string.Format( "\"{0}\"", path );
			// The error is shown to the user and then rethrown, so callers still get the
			// exception.
			try { process.Start( ); }
			catch( Exception x ) { MessageBox.Show( x.Message ); throw; }
		}




		/*
 - Show the file selected in explorer ( open the folder if not a file )
    -
        path: file to select */
		public static void viewInExplorer( string path )
		{
			Process process;
			process = new Process( );
			process.StartInfo.FileName = "explorer.exe";
			// Anything that is not an existing file is handed to openInExplorer; the process built
			// here is then not started.
			if( !isFile( path ) ) { openInExplorer( path ); return; }
			// /select highlights the file inside its folder; the quotes keep paths with spaces
			// intact.
			process.StartInfo.Arguments = string.Format( "/e,/select,\"{0}\"", path );
			try { process.Start( ); }
			catch( Exception x ) { MessageBox.Show( x.Message ); throw; }
		}
	}
}

// EOF
