/*
 * Static conversion and file-size helpers that Texture inherits and calls unqualified.
 */
using System;
using System.IO;

namespace imageToPAA.Utils
{
	class Common
	{
		internal static bool intToBool( int value)
		{
			// Only exactly 1 maps to true; 2 or -1 give false.
			if (value == 1)
				return true;
			return false;
		}

		internal static int boolToInt(bool value)
		{
			if (value == true)
				return 1;
			return 0;
		}

		internal static bool StringToBool(string value)
		{
			if(value.ToLower() == "true" || value.ToLower() == "1")
				return true;
			return false;
		}

		internal static double getFileSize(string filePath)
		{
			FileInfo f = new FileInfo(filePath);
			return f.Length;
		}

		internal static string formatSize(double fileSize)
		{
			string[] sizes = { "B", "KB", "MB", "GB" };
			int order = 0;
			// Divides by 1024 until under 1024 or already at GB, then rounds to whole units, e.g.
			// 1536 becomes 1.5 and prints as "2 KB".
			while (fileSize >= 1024d && order + 1 < sizes.Length)
			{
				order++;
				fileSize = fileSize / 1024d;
			}
			return String.Format("{0:0} {1}", fileSize, sizes[order]);
		}

		internal static string getFormattedFileSize(string filePath)
		{
			double fileSize = getFileSize(filePath);
			return formatSize(fileSize);
		}

		internal static bool isPow2(int value)
		{
			// value & (value - 1) clears the lowest set bit, leaving 0 only when a single bit was
			// set: 8 & 7 is 0, 6 & 5 is 4; zero is excluded explicitly.
			return (value != 0) && ((value & (value - 1)) == 0);
		}
	}
}
