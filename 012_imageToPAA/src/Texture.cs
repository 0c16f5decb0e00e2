/*
 * Texture collects metadata for one image file: path parts, a type chosen from the extension,
 * creation time, attributes and size from inherited helpers, and pixel dimensions. TGA dimensions
 * come from a Targa header, JPG and PNG dimensions from a System.Drawing bitmap that is disposed
 * before the constructor returns, and other types get -1. Dimensions are judged valid only when
 * isPow2 accepts both. Thumbnails and external viewers open the file from disk again.
 */
using System;

namespace imageToPAA
{
	class Texture : Utils.Common
	{
		internal enum type
		{
			unknown,
			png,
			jpg,
			tga,
			psd
		}

		private bool _disposed = false;

		/// <summary>
		/// Readonly, so only the constructor assigns it, and its finally block disposes it, so no
		/// decoded image outlives construction.
		/// </summary>
		private readonly System.Drawing.Image currentImage = null;

		public string filePath { get; set; }
		public string fileName { get; set; }
		public string fileExt { get; set; }
		public int Width { get; set; }
		public int Height { get; set; }
		public type fileType { get; set; }
		public DateTime createdAt { get; set; }
		public System.IO.FileAttributes attributes { get; set; }
		public double fileSize { get; set; }
		public string fileSizeFormatted { get; set; }

		public bool isLoaded = false;

		#region Create and destroy

		public Texture(string file)
		{
			filePath = System.IO.Path.GetFullPath(file);
			fileName = System.IO.Path.GetFileNameWithoutExtension(file);
			fileExt = System.IO.Path.GetExtension(file);
		
			// Must follow the assignment of fileExt, which GetFileType switches on.
			fileType = GetFileType();

			System.IO.FileInfo fileInfo = new System.IO.FileInfo(filePath);
			createdAt = fileInfo.CreationTime;
			attributes = fileInfo.Attributes;
			fileSize = getFileSize(filePath);
			fileSizeFormatted = getFormattedFileSize(filePath);

			try
			{
				// PSD and unknown files are also handed to Bitmap; if that throws, the empty outer
				// catch leaves Width and Height at their default of 0 rather than -1.
				if (fileType != type.tga)
					currentImage = new System.Drawing.Bitmap(filePath);
				if ( fileType == type.tga )
				{
					// TGA cannot be decoded by System.Drawing, so its size is read from the file header.
					Targa.TargaHeader header = new Targa.TargaHeader();
					using (System.IO.FileStream stream = System.IO.File.OpenRead(filePath))
						header.Read(stream);
					Width = header.Width;
					Height = header.Height;
				}
				else if (fileType == type.jpg || fileType == type.png)
				{
					try
					{
						Width = currentImage.Width;
						Height = currentImage.Height;
					}
					catch (Exception)
					{
						// A JPG or PNG whose size cannot be read reports -1 by -1.
						Width = -1;
						Height = -1;
					}
				}
				else
				{
					Width = -1;
					Height = -1;
				}
			}
			catch (Exception)
			{ }
			finally
			{
				if (currentImage != null)
					currentImage.Dispose();
			}

			fileInfo = null;
			isLoaded = false;
		}

		~Texture()
		{
			Dispose(false);
			isLoaded = false;
		}

		protected virtual void Dispose(bool disposing)
		{
			// The flag makes repeated calls do nothing; no resources are released here.
			if (_disposed) { return; }

			_disposed = true;
		}
		#endregion

		public System.Drawing.Bitmap GetThumbnailImage(string filename = "", int width = 512)
		{
			// An empty name means the texture's own file.
			if (filename == "")
			{
				filename = filePath;
			}

			using(System.IO.FileStream stream = new System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read))
			using (System.Drawing.Bitmap image = (System.Drawing.Bitmap)System.Drawing.Image.FromStream(stream, true, false))
			{
				// The requested width is capped at the source width, so a thumbnail is never wider
				// than the image.
				if (image.Width < width)
					width = image.Width;
				// Height keeps the aspect ratio with integer division: a 2048x1024 image at width
				// 512 gives 512*1024/2048 = 256.
				return (System.Drawing.Bitmap)image.GetThumbnailImage(width, width * image.Height / image.Width, null, IntPtr.Zero);
			}
		}

		public bool HasValidDimensions()
		{
			return HasValidHeight() && HasValidWidth();
		}

		public bool HasValidHeight()
		{
			return isPow2(Height);
		}

		public bool HasValidWidth()
		{
			return isPow2(Width);
		}

		internal type GetFileType()
		{
			// The match is case-sensitive, so ".JPG" or ".Png" yields unknown.
			switch (fileExt)
			{
				case ".jpg":
					return type.jpg;
				case ".png":
					return type.png;
				case ".tga":
					return type.tga;
				case ".psd":
					return type.psd;
				default:
					return type.unknown;
			}
		}

		public void OpenInTexView()
		{
			System.Diagnostics.Process texViewProcess = new System.Diagnostics.Process();
			texViewProcess.StartInfo.FileName = "TexView.exe";
			// TexView2 is looked for under the parent of the application's startup folder.
			texViewProcess.StartInfo.WorkingDirectory = string.Format(@"{0}\TexView2", System.IO.Directory.GetParent(System.Windows.Forms.Application.StartupPath));
			texViewProcess.StartInfo.Arguments = string.Format("\"{0}\"", filePath);
			try
			{
				texViewProcess.Start();
			}
			catch (Exception ex)
			{
				// The working directory is printed before the exception message because the format
				// indices are swapped.
				System.Windows.Forms.MessageBox.Show(string.Format("Cannot open TexView \n{1}\n{0}:", ex.Message, texViewProcess.StartInfo.WorkingDirectory), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1);
			}
		}

		public void OpenInImageViewer()
		{
			System.Diagnostics.Process iv = new System.Diagnostics.Process();
			iv.StartInfo.FileName = @"rundll32.exe";
			// rundll32 calls the fullscreen entry point of Windows Photo Viewer with the quoted
			// file path.
			iv.StartInfo.Arguments = string.Format("\"c:\\Program Files\\Windows Photo Viewer\\PhotoViewer.dll\", ImageView_Fullscreen \"{0}\"", filePath);
			try
			{
				iv.Start();
			}
			catch (Exception ex)
			{
				System.Windows.Forms.MessageBox.Show(string.Format("{0}", ex.Message), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1);
			}
		}
	}
}
