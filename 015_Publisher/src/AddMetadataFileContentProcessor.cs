/*
 * Writes a small metadata file of `key = value;` lines into the publish content folder, creating
 * the folder if needed. It does nothing when no content path is set, and it overwrites any earlier
 * file of the same name.
 */
using System;
using System.IO;
using System.Text;

namespace Publisher
{
    public class AddMetadataFileContentProcessor : IModContentProcessor
    {
        #region Implementation of IModContentProcessor

        public void Process(SteamLayerWrap.PublishDesc desc)
        {
            if (string.IsNullOrWhiteSpace(desc.ContentPath)) return;

            if (!Directory.Exists(desc.ContentPath))
                Directory.CreateDirectory(desc.ContentPath);

			var sb = new StringBuilder();
			AddKeyValuePair(sb, "protocol", "1");
			AddKeyValuePair(sb, "publishedid", desc.PublishedId.ToString());
			AddKeyValuePairQuoted(sb, "name", desc.Name);
			// DateTime.ToBinary packs the UTC ticks and the DateTime kind into one 64-bit integer,
			// so the timestamp is written as a plain decimal number.
			AddKeyValuePair(sb, "timestamp", DateTime.UtcNow.ToBinary().ToString());

			File.WriteAllText(Path.Combine(desc.ContentPath, MetaDataFileConst.MetadataFileName), sb.ToString());
        }

		private static void AddKeyValuePair(StringBuilder sb, string key, string value)
		{
			sb.AppendFormat("{0} = {1};", key, value)
				.AppendLine();
		}

		private static void AddKeyValuePairQuoted(StringBuilder sb, string key, string value)
		{
			// Embedded quotes are backslash-escaped so they cannot end the quoted value; for
			// example, the name My "Best" Mod is written as name = "My \"Best\" Mod";
			sb.AppendFormat("{0} = \"{1}\";", key, value.Replace("\"", "\\\""))
				.AppendLine();
		}

		#endregion
    }
}
