/*
 * Reports whether a path is itself a file of a listed type, or is a directory holding such a file
 * at any depth. It uses the configured extension patterns, or the default executable and script
 * list when none are set.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;

using Utils;
using Utils.IO;

using Enumerable = System.Linq.Enumerable;

namespace Publisher
{
	public class MaliciousFilesChecker : IMaliciousFilesChecker
	{
		public static readonly string[] DefaultFileExtensions = {"*.exe", "*.dll", "*.cmd", "*.com", "*.bat", "*.py", "*.com", "*.ps","*.jar", "*.lib", "*.src"};

		public IEnumerable<string> FileExtensions { get; set; }

		public bool CheckForMaliciousFiles([NotNull] string path)
		{
			if (string.IsNullOrWhiteSpace(path))
			{
				throw new System.ArgumentException(path);
			}

			// Only null falls back to the defaults; an empty configured list matches nothing.
			IEnumerable<string> fileExtensions = FileExtensions ?? DefaultFileExtensions;
			if (File.Exists(path))
			{
				// A single file is matched by building "*" plus its extension and comparing that
				// exactly, case included, with each pattern; for example, tool.exe gives "*.exe"
				// and matches.
				string filename = "*" + Path.GetExtension(path);
				return fileExtensions.Any(ext => string.Equals(ext, filename));
			}

			return FileSystemUtils.EnumerateFiles(path, fileExtensions, SearchOption.AllDirectories).Any();
		}
	}
}
