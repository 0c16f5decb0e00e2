/*
 * Shows a details window for the image held in formMain.CurrentImage: file name and path,
 * dimensions with a validity note, size, creation time, attributes and a preview. The constructor
 * copies the shared image (and, for TGA files, formMain.CurrentTGA) into fields and fills the
 * labels. Details_Load then sets the title and preview. For TGA files the dimensions come from the
 * Targa header; otherwise they come from the Texture. A zoom trackbar maps its position to preview
 * sizes and grows the form to match. The window closes by button or Escape, and closing drops both
 * image references.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using LibCommon.Extension_methods;
using LibCommon.Helpers;
using imageToPAA.Targa;

namespace imageToPAA
{
	public class Details : System.Windows.Forms.Form
	{
        /// <summary>
        /// Taken from formMain when the form is constructed, so formMain.CurrentImage must be set
        /// before a Details is created.
        /// </summary>
        private Texture _currentImage = null;
        /// <summary>
        /// Assigned only when the file type is tga; for other types it stays null.
        /// </summary>
        private TargaImage _currentTga = null;

        public Details()
        {
            this.InitializeComponent();

            this._currentImage = formMain.CurrentImage;
            dataFileName.Text = this._currentImage.fileName;
            dataFilePath.Text = this._currentImage.filePath;

            // TGA files report dimensions from their parsed header, while other formats use the
            // Texture's own Width and Height.
            if (this._currentImage.fileType == Texture.type.tga)
            {
                this._currentTga = formMain.CurrentTGA;
                dataDimensions.Text = String.Format("X={0} ; Y={1}", this._currentTga.Header.Width, this._currentTga.Header.Height);
                if (this._currentTga.Header.HasValidDimensions())
                {
                    dataSizeInfo.Text = "The image size appears to be valid.";
                }
                else
                {
                    dataSizeInfo.ForeColor = formMain.foregroundNOK;
                    string _txt = "";
                    if (!this._currentTga.Header.HasValidWidth())
                    {
                        _txt += String.Format("X: {0} is not a power of 2. ", this._currentTga.Header.Width);
                    }
                    if (!this._currentTga.Header.HasValidHeight())
                    {
                        _txt += String.Format("Y: {0} is not a power of 2. ", this._currentTga.Header.Height);
                    }
                    // The TexView hint is added only after at least one axis message. If
                    // HasValidDimensions fails while both per-axis checks pass, the label is set
                    // to an empty string.
                    if (_txt.Length > 0) _txt += "You may convert it manually with TexView.";

                    dataSizeInfo.Text = _txt;
                }
            } else
            {
                dataDimensions.Text = String.Format("X={0} ; Y={1}", this._currentImage.Width, this._currentImage.Height);
                if (this._currentImage.HasValidDimensions())
                {
                    dataSizeInfo.Text = "The image size appears to be valid.";
                } else
                {
                    dataSizeInfo.ForeColor = formMain.foregroundNOK;
                    string _txt = "";
                    if (!this._currentImage.HasValidWidth())
                    {
                        _txt += String.Format("X: {0} is not a power of 2.  ", this._currentImage.Width);
                    }
                    if (!this._currentImage.HasValidHeight())
                    {
                        _txt += String.Format("Y: {0} is not a power of 2.  ", this._currentImage.Height);
                    }
                    if (!_txt.IsNullOrEmpty()) _txt += "You may convert it manually with TexView.";

                    dataSizeInfo.Text = _txt;
                }
            }
            // These three values come from the Texture for every file type, TGA included.
            dataSize.Text = this._currentImage.fileSizeFormatted;
            dataCreated.Text = this._currentImage.createdAt.ToString();
            dataAttributes.Text = this._currentImage.attributes.ToString();
        }

        private void checkImageSize(int x,int y)
        {

        }


        private void Details_Load(object sender, EventArgs e)
        {
            this.Text = String.Format("Details: {0} ({1})", this._currentImage.fileName, this._currentImage.fileType);
            // TGA previews use the decoded Targa bitmap. Other formats get a thumbnail from the
            // Texture with 512 as the size argument. The designer sets the picture box to
            // CenterImage, so the picture is not stretched.
            dataPreview.Image = (this._currentImage.fileType != Texture.type.tga) ? this._currentImage.GetThumbnailImage("", 512) : this._currentTga.Image;
        }

        private static bool ThumbnailCallback()
        {
            return false;
        }

        /// <summary>
        /// Form size used when the preview is at its smallest edge of 256. Larger previews add
        /// their extra pixels to both of these values.
        /// </summary>
        private enum FormSize : int
        {
            width = 302,
            height = 550
        }

        /// <summary>
        /// Square preview edge lengths, one for each trackbar position from 0 to 5.
        /// </summary>
        private enum DataPreviewSize : int
        {
            x0 = 256,
            x1 = 320,
            x2 = 384,
            x3 = 512,
            x4 = 576,
            x5 = 768
        }


        private void dataPreview_Click(object sender, EventArgs e)
        {
            this._currentImage.OpenInTexView();
        }

        private void browse_Click(object sender, EventArgs e)
        {
            FileSystem.ViewInExplorer(this._currentImage.filePath);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void Details_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Only the references are cleared. The shared image objects themselves are not
            // disposed here.
            this._currentImage = null;
            this._currentTga = null;
        }


        private void dataPreview_MouseHover(object sender, EventArgs e)
        {
        }
        private void dataPreview_MouseLeave(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Position 0 resets the preview and form to their base sizes. Any other position grows the
        /// form by as much as the preview exceeds 256. Example: newSize 512 gives a 512x512 preview
        /// and a form of 302+256=558 by 550+256=806.
        /// </summary>
        private void dataPreview_trackBarZoom(int newSize = (int)DataPreviewSize.x0)
        {
            if (trackBarZoom.Value == 0)
            {
                this.dataPreview.Height = (int)DataPreviewSize.x0;
                this.dataPreview.Width = (int)DataPreviewSize.x0;
                this.Size = new Size((int)FormSize.width, (int)FormSize.height);
            }
            else
            {
                this.dataPreview.Height = newSize;
                this.dataPreview.Width = newSize;
                this.Size = new Size((int)FormSize.width + (newSize - (int)DataPreviewSize.x0), (int)FormSize.height + (newSize - (int)DataPreviewSize.x0));
            }
        }

        /// <summary>
        /// Positions 1 to 5 select x1 to x5. Every other value, including 0, falls to x0.
        /// </summary>
        private void trackBarZoom_ValueChanged(object sender, EventArgs e)
        {
            DataPreviewSize _dataSize;
            switch (trackBarZoom.Value)
            {
                case 1:
                    _dataSize = DataPreviewSize.x1;
                    break;
                case 2:
                    _dataSize = DataPreviewSize.x2;
                    break;
                case 3:
                    _dataSize = DataPreviewSize.x3;
                    break;
                case 4:
                    _dataSize = DataPreviewSize.x4;
                    break;
                case 5:
                    _dataSize = DataPreviewSize.x5;
                    break;
                default:
                    _dataSize = DataPreviewSize.x0;
                    break;
            }
            bool _newSize = false;
            if (_currentImage.fileType == Texture.type.tga)
            {
                _newSize = (this._currentTga.Header.Height > (int)_dataSize || this._currentTga.Header.Width > (int)_dataSize);
            } else
            {
                _newSize = (this._currentImage.Width > (int)_dataSize || this._currentImage.Height > (int)_dataSize);
            }
            
            // The preview is resized only when the image is larger than the chosen edge in at
            // least one dimension. Example: a 400x300 image at position 3 (512) leaves the preview
            // and label unchanged, while position 2 (384) resizes it, because 400 exceeds 384.
            if (_newSize)
            {
                label_Size.Text = String.Format("{0}^2 px", (int)_dataSize);
                this.dataPreview_trackBarZoom((int)_dataSize);
            }
        }

        /// <summary>
        /// The trackbar is enabled only when the smallest of the four dimensions (Texture width and
        /// height, TGA header width and height) is at least 256. Maximum becomes the position of
        /// the first size that this smallest value falls below. Example: a smallest value of 500 is
        /// below 512, so Maximum is 3. At 768 or more, Maximum keeps its designer value of 5.
        /// </summary>
        private void trackBarZoom_init()
        {
            this.trackBarZoom.Enabled =
                (Math.Min(
                    Math.Min(this._currentImage.Width, this._currentImage.Height),
                    Math.Min(this._currentTga.Header.Height, this._currentTga.Header.Width)
                    ) >= (int)DataPreviewSize.x0);

            if (Math.Min(
                    Math.Min(this._currentImage.Width, this._currentImage.Height), 
                    Math.Min(this._currentTga.Header.Height, this._currentTga.Header.Width)
                    ) < (int)DataPreviewSize.x1)
            {
                this.trackBarZoom.Maximum = 1;
            }
            else
            if (Math.Min(
                    Math.Min(this._currentImage.Width, this._currentImage.Height),
                    Math.Min(this._currentTga.Header.Height, this._currentTga.Header.Width)
                    ) < (int)DataPreviewSize.x2)
            {
                this.trackBarZoom.Maximum = 2;
            }
            else
            if (Math.Min(
                    Math.Min(this._currentImage.Width, this._currentImage.Height),
                    Math.Min(this._currentTga.Header.Height, this._currentTga.Header.Width)
                    ) < (int)DataPreviewSize.x3)
            {
                this.trackBarZoom.Maximum = 3;
            }
            else
            if (Math.Min(
                    Math.Min(this._currentImage.Width, this._currentImage.Height),
                    Math.Min(this._currentTga.Header.Height, this._currentTga.Header.Width)
                    ) < (int)DataPreviewSize.x4)
            {
                this.trackBarZoom.Maximum = 4;
            }
            else
            if (Math.Min(
                    Math.Min(this._currentImage.Width, this._currentImage.Height),
                    Math.Min(this._currentTga.Header.Height, this._currentTga.Header.Width)
                    ) < (int)DataPreviewSize.x5)
            {
                this.trackBarZoom.Maximum = 5;
            }
        }

        private void dataPreview_Paint(object sender, PaintEventArgs e)
        {
            // Runs on every repaint and replaces the designer's Lime background with grey at alpha
            // 80.
            dataPreview.BackColor = Color.FromArgb(80, 128, 128, 128);
            dataPreview.BorderStyle = BorderStyle.FixedSingle;
        }

    protected override bool ProcessDialogKey(Keys keyData)
    {
        // Escape with no modifier keys closes the form. Returning true marks the key as handled,
        // so the base class never sees it. Escape with modifiers falls through to the default
        // dialog-key handling.
        if ((Control.ModifierKeys == Keys.None && keyData == (Keys.Escape)))
        {
            this.Close();
            return true;
        }
        return base.ProcessDialogKey(keyData);
    }

    private void Details_KeyDown(object sender, KeyEventArgs e)
    {
        // Closes the form on Escape through the KeyDown event, without checking modifier keys.
        if (e.KeyCode == Keys.Escape)
        {
            this.Close();
        }
    }

    #region "Windows Forms Designer"

        /// <summary>
        /// Disposes the components container, which owns the tooltip, before the base form cleans
        /// up its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button browse;
        private System.Windows.Forms.TextBox dataFilePath;
        private System.Windows.Forms.Label dataFileName;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label dataDimensions;
        private System.Windows.Forms.ToolTip tip;
        private System.Windows.Forms.Label dataFileSize;
        private System.Windows.Forms.Label dataSizeInfo;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label dataAttributes;
        private System.Windows.Forms.Label dataCreated;
        private System.Windows.Forms.Label dataSize;
        private System.Windows.Forms.PictureBox dataPreview;
        private System.Windows.Forms.TrackBar trackBarZoom;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label_Size;
        private System.Windows.Forms.Label PreviewHelp;

        /// <summary>
        /// Creates and places all controls and wires their event handlers. The trackbar, label7 and
        /// label_Size start hidden and disabled. The preview box is 512x512, and the window has a
        /// fixed border with no minimize or maximize box.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Details));
            this.label2 = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.browse = new System.Windows.Forms.Button();
            this.dataFilePath = new System.Windows.Forms.TextBox();
            this.dataFileName = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.dataDimensions = new System.Windows.Forms.Label();
            this.tip = new System.Windows.Forms.ToolTip(this.components);
            this.dataFileSize = new System.Windows.Forms.Label();
            this.dataSizeInfo = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.dataAttributes = new System.Windows.Forms.Label();
            this.dataCreated = new System.Windows.Forms.Label();
            this.dataSize = new System.Windows.Forms.Label();
            this.dataPreview = new System.Windows.Forms.PictureBox();
            this.trackBarZoom = new System.Windows.Forms.TrackBar();
            this.label7 = new System.Windows.Forms.Label();
            this.label_Size = new System.Windows.Forms.Label();
            this.PreviewHelp = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dataPreview)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarZoom)).BeginInit();
            this.SuspendLayout();
            //
            //label2
            //
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(12, 18);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(29, 13);
            this.label2.TabIndex = 0;
            this.label2.Text = "File: ";
            //
            //btnClose
            //
            this.btnClose.Location = new System.Drawing.Point(452, 111);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "&Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            //
            //browse
            //
            this.browse.BackgroundImage = imageToPAA.Properties.Resources.folder;
            this.browse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.browse.Location = new System.Drawing.Point(502, 31);
            this.browse.Name = "browse";
            this.browse.Size = new System.Drawing.Size(25, 25);
            this.browse.TabIndex = 6;
            this.browse.UseVisualStyleBackColor = true;
            this.browse.Click += new System.EventHandler(this.browse_Click);
            //
            //dataFilePath
            //
            this.dataFilePath.Location = new System.Drawing.Point(85, 34);
            this.dataFilePath.Name = "dataFilePath";
            this.dataFilePath.ReadOnly = true;
            this.dataFilePath.Size = new System.Drawing.Size(411, 20);
            this.dataFilePath.TabIndex = 7;
            //
            //dataFileName
            //
            this.dataFileName.AutoSize = true;
            this.dataFileName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.dataFileName.Location = new System.Drawing.Point(82, 18);
            this.dataFileName.Name = "dataFileName";
            this.dataFileName.Size = new System.Drawing.Size(73, 13);
            this.dataFileName.TabIndex = 8;
            this.dataFileName.Text = "ImageName";
            //
            //label3
            //
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(12, 37);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(32, 13);
            this.label3.TabIndex = 9;
            this.label3.Text = "Path:";
            //
            //label1
            //
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 64);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(64, 13);
            this.label1.TabIndex = 11;
            this.label1.Text = "Dimensions:";
            //
            //dataDimensions
            //
            this.dataDimensions.AutoSize = true;
            this.dataDimensions.Location = new System.Drawing.Point(82, 64);
            this.dataDimensions.Name = "dataDimensions";
            this.dataDimensions.Size = new System.Drawing.Size(28, 13);
            this.dataDimensions.TabIndex = 14;
            this.dataDimensions.Text = "data";
            //
            //dataFileSize
            //
            this.dataFileSize.AutoSize = true;
            this.dataFileSize.Location = new System.Drawing.Point(12, 116);
            this.dataFileSize.Name = "dataFileSize";
            this.dataFileSize.Size = new System.Drawing.Size(33, 13);
            this.dataFileSize.TabIndex = 16;
            this.dataFileSize.Text = "Size: ";
            //
            //dataSizeInfo
            //
            this.dataSizeInfo.AutoEllipsis = true;
            this.dataSizeInfo.Location = new System.Drawing.Point(263, 64);
            this.dataSizeInfo.Name = "dataSizeInfo";
            this.dataSizeInfo.Size = new System.Drawing.Size(264, 26);
            this.dataSizeInfo.TabIndex = 17;
            this.dataSizeInfo.Text = "dataSizeInfo";
            //
            //label5
            //
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(12, 90);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(50, 13);
            this.label5.TabIndex = 19;
            this.label5.Text = "Created: ";
            //
            //label6
            //
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(263, 90);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(57, 13);
            this.label6.TabIndex = 21;
            this.label6.Text = "Attributes: ";
            //
            //dataAttributes
            //
            this.dataAttributes.AutoSize = true;
            this.dataAttributes.Location = new System.Drawing.Point(333, 90);
            this.dataAttributes.Name = "dataAttributes";
            this.dataAttributes.Size = new System.Drawing.Size(28, 13);
            this.dataAttributes.TabIndex = 24;
            this.dataAttributes.Text = "data";
            //
            //dataCreated
            //
            this.dataCreated.AutoSize = true;
            this.dataCreated.Location = new System.Drawing.Point(82, 90);
            this.dataCreated.Name = "dataCreated";
            this.dataCreated.Size = new System.Drawing.Size(28, 13);
            this.dataCreated.TabIndex = 23;
            this.dataCreated.Text = "data";
            //
            //dataSize
            //
            this.dataSize.AutoSize = true;
            this.dataSize.Location = new System.Drawing.Point(82, 116);
            this.dataSize.Name = "dataSize";
            this.dataSize.Size = new System.Drawing.Size(28, 13);
            this.dataSize.TabIndex = 22;
            this.dataSize.Text = "data";
            //
            //dataPreview
            //
            this.dataPreview.BackColor = System.Drawing.Color.Lime;
            this.dataPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.dataPreview.Location = new System.Drawing.Point(15, 140);
            this.dataPreview.Name = "dataPreview";
            this.dataPreview.Size = new System.Drawing.Size(512, 512);
            this.dataPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.dataPreview.TabIndex = 25;
            this.dataPreview.TabStop = false;
            this.dataPreview.Click += new System.EventHandler(this.dataPreview_Click);
            this.dataPreview.Paint += new System.Windows.Forms.PaintEventHandler(this.dataPreview_Paint);
            this.dataPreview.MouseLeave += new System.EventHandler(this.dataPreview_MouseLeave);
            this.dataPreview.MouseHover += new System.EventHandler(this.dataPreview_MouseHover);
            //
            //trackBarZoom
            //
            this.trackBarZoom.AutoSize = false;
            this.trackBarZoom.Enabled = false;
            this.trackBarZoom.LargeChange = 1;
            this.trackBarZoom.Location = new System.Drawing.Point(15, 218);
            this.trackBarZoom.Maximum = 5;
            this.trackBarZoom.Name = "trackBarZoom";
            this.trackBarZoom.Size = new System.Drawing.Size(252, 20);
            this.trackBarZoom.TabIndex = 26;
            this.trackBarZoom.Visible = false;
            this.trackBarZoom.ValueChanged += new System.EventHandler(this.trackBarZoom_ValueChanged);
            //
            //label7
            //
            this.label7.AutoSize = true;
            this.label7.Enabled = false;
            this.label7.Location = new System.Drawing.Point(12, 194);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(91, 13);
            this.label7.TabIndex = 28;
            this.label7.Text = "Surface to display";
            this.label7.Visible = false;
            //
            //label_Size
            //
            this.label_Size.AutoSize = true;
            this.label_Size.Enabled = false;
            this.label_Size.Location = new System.Drawing.Point(296, 218);
            this.label_Size.Name = "label_Size";
            this.label_Size.Size = new System.Drawing.Size(55, 13);
            this.label_Size.TabIndex = 29;
            this.label_Size.Text = "label_Size";
            this.label_Size.Visible = false;
            //
            //PreviewHelp
            //
            this.PreviewHelp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.PreviewHelp.Location = new System.Drawing.Point(15, 659);
            this.PreviewHelp.Name = "PreviewHelp";
            this.PreviewHelp.Size = new System.Drawing.Size(512, 23);
            this.PreviewHelp.TabIndex = 30;
            this.PreviewHelp.Text = "*Click on the preview to open it in TexView 2";
            this.PreviewHelp.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            //
            //Details
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(535, 678);
            this.Controls.Add(this.PreviewHelp);
            this.Controls.Add(this.label_Size);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.trackBarZoom);
            this.Controls.Add(this.dataPreview);
            this.Controls.Add(this.dataAttributes);
            this.Controls.Add(this.dataCreated);
            this.Controls.Add(this.dataSize);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.dataSizeInfo);
            this.Controls.Add(this.dataFileSize);
            this.Controls.Add(this.dataDimensions);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.dataFileName);
            this.Controls.Add(this.dataFilePath);
            this.Controls.Add(this.browse);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.label2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Details";
            this.ShowInTaskbar = false;
            this.Text = "Form title";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Details_FormClosed);
            this.Load += new System.EventHandler(this.Details_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Details_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.dataPreview)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarZoom)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    #endregion
}
}
