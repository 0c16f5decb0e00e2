using System;
using System.IO;
using System.Windows.Forms;
using Sound;
using SoundTools.Utils;

namespace SoundTools
{
	/// <summary>
	/// Dialog showing the sound last right-clicked in formMain (formMain.currentSound): its file
	/// and the format read from its WAV header.
	/// </summary>
	public class Details : System.Windows.Forms.Form
	{
		private TableLayoutPanel table;
		private Label dataFileName;
		private Label dataFilePath;
		private Label dataSize;
		private Label dataChannels;
		private Label dataSampleRate;
		private Label dataBitsPerSample;

		public Details()
		{
			this.InitializeComponent();

			string path = formMain.currentSound;
			WAVFormat format = WAVFile.GetAudioFormat(path);

			this.Text = String.Format("Details: {0}", Path.GetFileName(path));
			dataFileName.Text = Path.GetFileNameWithoutExtension(path);
			dataFilePath.Text = path;
			dataSize.Text = File.Exists(path) ? Common.getFormattedFileSize(path) : "-";
			dataChannels.Text = format.NumChannels.ToString();
			dataSampleRate.Text = String.Format("{0} Hz", format.SampleRateHz);
			dataBitsPerSample.Text = String.Format("{0} bits", format.BitsPerSample);
		}

		private void InitializeComponent()
		{
			this.table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
			this.dataFileName = AddRow("Name");
			this.dataFilePath = AddRow("Path");
			this.dataSize = AddRow("Size");
			this.dataChannels = AddRow("Channels");
			this.dataSampleRate = AddRow("Sample rate");
			this.dataBitsPerSample = AddRow("Sample size");

			this.AutoSize = true;
			this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.Controls.Add(this.table);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = this.MinimizeBox = false;
			this.Name = "Details";
			this.StartPosition = FormStartPosition.CenterParent;
		}

		private Label AddRow(string caption)
		{
			Label data = new Label { AutoSize = true };
			this.table.Controls.Add(new Label { AutoSize = true, Text = caption + ":" });
			this.table.Controls.Add(data);
			return data;
		}
	}
}
