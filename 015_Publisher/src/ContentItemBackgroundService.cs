/*
 * Measures a content directory by passing the path to FileSystemUtils.MeasureDirectory and
 * returning its result.
 */
using SteamLayerWrap;
using Utils.IO;

namespace Publisher
{
	public class ContentItemBackgroundService : IContentItemBackgroundService
	{
		#region Implementation of IContentItemBackgroundService

		public DirectoryMeasure GetContentDirectoryMeasure(string dir)
		{
			return FileSystemUtils.MeasureDirectory(dir);
		}

		#endregion
	}
}
