using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace LibCommon.Helpers
{
    /// <summary>
    /// A PBO archive's header. The first header entry (no name, packing "Vers") is followed by
    /// name/value strings such as "prefix" and "version", closed by an empty name.
    /// </summary>
    public class PBO
    {
        private const uint Vers = 0x56657273;
        private readonly Dictionary<string, string> _properties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The header's "version" value; null when the file is missing or has none.</summary>
        public string Version => _properties.TryGetValue("version", out var v) ? v : null;

        public PBO(string path, bool readHeader)
        {
            if (!readHeader) return;
            if (!File.Exists(path))
            {
                Logger.Log?.Warn($"Cannot find the PBO: {path}");
                return;
            }

            try
            {
                using (var reader = new BinaryReader(File.OpenRead(path)))
                {
                    if (ReadString(reader) != "" || reader.ReadUInt32() != Vers) return;
                    reader.ReadBytes(16);
                    for (var name = ReadString(reader); name != ""; name = ReadString(reader))
                        _properties[name] = ReadString(reader);
                }
            }
            catch (EndOfStreamException)
            {
                Logger.Log?.Warn($"Truncated PBO header: {path}");
            }
        }

        private static string ReadString(BinaryReader reader)
        {
            var bytes = new List<byte>();
            for (var b = reader.ReadByte(); b != 0; b = reader.ReadByte())
                bytes.Add(b);
            return Encoding.UTF8.GetString(bytes.ToArray());
        }
    }
}
