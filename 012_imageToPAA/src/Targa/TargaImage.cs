using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using imageToPAA.Utils;

namespace imageToPAA.Targa
{
	/// <summary>
	/// A .tga texture: the size from its 18-byte header, and the picture, decoded by Pfim. A file that cannot be
	/// read keeps a 0x0 header and no image; a picture of another depth than 24 or 32 bits has no image.
	/// </summary>
	class TargaImage
	{
		public TargaHeader Header { get; } = new TargaHeader();
		public Image Image { get; private set; }

		public TargaImage(string file)
		{
			try
			{
				using (FileStream stream = File.OpenRead(file))
				{
					Header.Read(stream);
					stream.Position = 0;
					Image = ToBitmap(Pfim.Targa.Create(stream, new Pfim.PfimConfig()));
				}
			}
			catch (Exception)
			{ }
		}

		private static Bitmap ToBitmap(Pfim.Targa tga)
		{
			PixelFormat format;
			switch (tga.Format)
			{
				case Pfim.ImageFormat.Rgb24:
					format = PixelFormat.Format24bppRgb;
					break;
				case Pfim.ImageFormat.Rgba32:
					format = PixelFormat.Format32bppArgb;
					break;
				default:
					return null;
			}
			Bitmap bitmap = new Bitmap(tga.Width, tga.Height, format);
			BitmapData bits = bitmap.LockBits(new Rectangle(0, 0, tga.Width, tga.Height), ImageLockMode.WriteOnly, format);
			for (int y = 0; y < tga.Height; y++)
			{
				Marshal.Copy(tga.Data, y * tga.Stride, bits.Scan0 + y * bits.Stride, Math.Min(tga.Stride, bits.Stride));
			}
			bitmap.UnlockBits(bits);
			return bitmap;
		}
	}

	/// <summary>
	/// The image size of a TGA header (little-endian words at bytes 12 and 14) and its power-of-two checks.
	/// </summary>
	class TargaHeader
	{
		public int Width { get; private set; }
		public int Height { get; private set; }

		internal void Read(Stream stream)
		{
			BinaryReader reader = new BinaryReader(stream);
			stream.Position = 12;
			Width = reader.ReadUInt16();
			Height = reader.ReadUInt16();
		}

		public bool HasValidDimensions()
		{
			return HasValidWidth() && HasValidHeight();
		}

		public bool HasValidWidth()
		{
			return Common.isPow2(Width);
		}

		public bool HasValidHeight()
		{
			return Common.isPow2(Height);
		}
	}
}
