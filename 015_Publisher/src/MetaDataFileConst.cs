/*
 * Holds the name of the metadata file written into the content folder.
 */
namespace Publisher
{
	public static class MetaDataFileConst
	{
		public static string MetadataFileName = "meta.cpp";
	}
}
