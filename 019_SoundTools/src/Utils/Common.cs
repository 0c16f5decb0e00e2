/*
 * Static helpers that convert between ints, bools and strings, report file sizes in readable
 * units, and test for powers of two. getFormattedFileSize pairs getFileSize with the same
 * unit-scaling loop that formatSize uses.
 */
using System;

namespace SoundTools.Utils
{
	class Common
	{
		/////////////////////////// 
		// Utils - Booleans, INT //
		/////////////////////////// 
		internal static bool intToBool( int value )
		{
			// Only exactly 1 maps to true; 0, 2 and -1 all give false.
			return value == 1 ? true : false;
		}

		internal static int boolToInt( bool value )
		{
			return value == true ? 1 : 0;
		}

		internal static bool StringToBool( string value )
		{
			// Case-insensitive: "TRUE" and "1" give true, while anything else, such as "yes",
			// gives false.
			return value.ToLower() == "true" || value.ToLower() == "1" ? true : false;
		}

		internal static int StringToInt( string value )
		{
			int result = 0;
			bool success = Int32.TryParse( value, out result );
			
			// On failure TryParse leaves result at 0, so 0 is both logged and returned.
			if( !success ) LibCommon.Logger.Log.ErrorFormat( "SoundTools.Utils.Common.StringToInt: Failled to convert {0} to INT and returned: {1}", value, result );

			return result;
		}


		//////////////// 
		// Utils - FS //
		//////////////// 
		/*	
< size in bytes, unformatted > */
		internal static double getFileSize( string filePath )
		{
			var info = new System.IO.FileInfo( filePath );
			return info.Length;
		}




		/*	
< fileSize in bytes, formatted with its unit ( B, KB, MB, GB ) >  */
		internal static string formatSize( double fileSize )
		{
			string[] array = new string[] { "B", "KB", "MB", "GB" };

			int order = 0;
			// Divides by 1024 while a larger unit remains and stops at GB. For example, 1600
			// becomes 1.5625 KB and prints as "2 KB", because {0:0} shows no decimals.
			while( fileSize >= 1024 && order + 1 < array.Length )
			{
				order++;
				fileSize = fileSize / 1024;
			}

			return string.Format( "{0:0} {1}", fileSize, array[ order ] );
		}




		/*	
< size ( B, KB, MB, GB ), formatted, auto >  */
		internal static string getFormattedFileSize( string filePath )
		{
			double fileSize = getFileSize( filePath );
			string[] array = new string[] { "B", "KB", "MB", "GB" };

			int order = 0;
			while( fileSize >= 1024 && order + 1 < array.Length )
			{
				order++;
				fileSize = fileSize / 1024;
			}

			return string.Format( "{0:0} {1}", fileSize, array[ order ] );
		}

		///////////////////// 
		// Utils - Buffers //
		///////////////////// 
		internal static bool isPow2( int value )
		{
			// A power of two has a single set bit, and value-1 clears that bit, so the AND is
			// zero. For example, 8 & 7 = 0, but 6 & 5 = 4.
			return ( value != 0 && ( (value & (value - 1)) == 0 ) );
		}

	}
}

// EOF
