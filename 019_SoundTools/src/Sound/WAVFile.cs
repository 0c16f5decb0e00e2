using System;
using System.IO;
using System.Text;

namespace Sound
{
	/// <summary>
	/// The format chunk ('fmt ') of a WAV file. Every field is 0 when the file is not a readable
	/// RIFF/WAVE file.
	/// </summary>
	public struct WAVFormat
	{
		public short NumChannels;
		public int SampleRateHz;
		public short BitsPerSample;
	}

	public static class WAVFile
	{
		/// <summary>
		/// Reads the RIFF header and walks the chunks up to 'fmt '. It is called for every scanned
		/// file, so any other file, or one that cannot be read, gives the empty format instead of
		/// an exception.
		/// </summary>
		public static WAVFormat GetAudioFormat(string fileName)
		{
			WAVFormat format = new WAVFormat();
			try
			{
				using (BinaryReader reader = new BinaryReader(File.OpenRead(fileName)))
				{
					if (ChunkId(reader) != "RIFF") return format;
					reader.ReadUInt32();
					if (ChunkId(reader) != "WAVE") return format;

					while (reader.BaseStream.Position + 8 <= reader.BaseStream.Length)
					{
						string id = ChunkId(reader);
						long size = reader.ReadUInt32();
						if (id == "fmt " && size >= 16)
						{
							reader.ReadInt16(); // audio format code (1 = PCM)
							format.NumChannels = reader.ReadInt16();
							format.SampleRateHz = reader.ReadInt32();
							reader.ReadInt32(); // byte rate
							reader.ReadInt16(); // block align
							format.BitsPerSample = reader.ReadInt16();
							return format;
						}
						// Chunks are padded to an even size.
						reader.BaseStream.Seek(size + (size & 1), SeekOrigin.Current);
					}
				}
			}
			catch (Exception)
			{
			}
			return new WAVFormat();
		}

		private static string ChunkId(BinaryReader reader)
		{
			return Encoding.ASCII.GetString(reader.ReadBytes(4));
		}
	}
}
