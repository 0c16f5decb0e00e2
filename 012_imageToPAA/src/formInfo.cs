/*
 * Read-only help dialog that explains texture naming and source-format rules, with example names
 * in read-only text boxes. The close button closes the dialog.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace imageToPAA {
	public class formInfo : Form
    {
        public formInfo()
        {
            this.InitializeComponent();
        }


        private void quit_help_Click(object sender, EventArgs e)
        {
            this.Close();
        }


        /// <summary>
        /// Each SelectionChanged handler sets the selection length back to zero, so the read-only
        /// explanatory text cannot stay highlighted.
        /// </summary>
        private void RichTextBox1_SelectionChanged(object sender, EventArgs e)
        {
            this.RichTextBox1.SelectionLength = 0;
        }

        private void RichTextBox2_SelectionChanged(object sender, EventArgs e)
        {
            this.RichTextBox2.SelectionLength = 0;
        }

        private void RichTextBox3_SelectionChanged(object sender, EventArgs e)
        {
            this.RichTextBox3.SelectionLength = 0;
        }


    #region "Windows Forms Designer"

        /// <summary>
        /// Disposes the components container when it exists, then the base form.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if ( disposing && components != null ) {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        internal System.Windows.Forms.Button quit_help;
        internal System.Windows.Forms.RichTextBox RichTextBox3;
        internal System.Windows.Forms.TextBox TextBox2;
        internal System.Windows.Forms.TextBox TextBox1;
        internal System.Windows.Forms.RichTextBox RichTextBox2;
        internal System.Windows.Forms.RichTextBox RichTextBox1;
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Designer layout. RichTextBox3's long text is loaded from the form's resources, while the
        /// shorter texts are set inline.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formInfo));
            this.quit_help = new System.Windows.Forms.Button();
            this.RichTextBox3 = new System.Windows.Forms.RichTextBox();
            this.TextBox2 = new System.Windows.Forms.TextBox();
            this.TextBox1 = new System.Windows.Forms.TextBox();
            this.RichTextBox2 = new System.Windows.Forms.RichTextBox();
            this.RichTextBox1 = new System.Windows.Forms.RichTextBox();
            this.SuspendLayout();
            //
            //quit_help
            //
            this.quit_help.Location = new System.Drawing.Point(12, 416);
            this.quit_help.Name = "quit_help";
            this.quit_help.Size = new System.Drawing.Size(696, 23);
            this.quit_help.TabIndex = 11;
            this.quit_help.Text = "Close";
            this.quit_help.UseVisualStyleBackColor = true;
            this.quit_help.Click += new System.EventHandler(this.quit_help_Click);
            //
            //RichTextBox3
            //
            this.RichTextBox3.BackColor = System.Drawing.SystemColors.Control;
            this.RichTextBox3.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.RichTextBox3.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.RichTextBox3.Location = new System.Drawing.Point(12, 142);
            this.RichTextBox3.Name = "RichTextBox3";
            this.RichTextBox3.ReadOnly = true;
            this.RichTextBox3.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None;
            this.RichTextBox3.Size = new System.Drawing.Size(696, 268);
            this.RichTextBox3.TabIndex = 10;
            this.RichTextBox3.Text = resources.GetString("RichTextBox3.Text");
            this.RichTextBox3.SelectionChanged += new System.EventHandler(this.RichTextBox3_SelectionChanged);
            //
            //TextBox2
            //
            this.TextBox2.Font = new System.Drawing.Font("Consolas", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.TextBox2.Location = new System.Drawing.Point(12, 116);
            this.TextBox2.Name = "TextBox2";
            this.TextBox2.ReadOnly = true;
            this.TextBox2.Size = new System.Drawing.Size(696, 20);
            this.TextBox2.TabIndex = 9;
            this.TextBox2.Text = "objectName_textureName_textureType.tga";
            //
            //TextBox1
            //
            this.TextBox1.Font = new System.Drawing.Font("Consolas", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.TextBox1.Location = new System.Drawing.Point(12, 57);
            this.TextBox1.Name = "TextBox1";
            this.TextBox1.ReadOnly = true;
            this.TextBox1.Size = new System.Drawing.Size(696, 20);
            this.TextBox1.TabIndex = 8;
            this.TextBox1.Text = "M151A1_fuelTank01_CO.tga";
            //
            //RichTextBox2
            //
            this.RichTextBox2.BackColor = System.Drawing.SystemColors.Control;
            this.RichTextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.RichTextBox2.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.RichTextBox2.Location = new System.Drawing.Point(12, 83);
            this.RichTextBox2.Name = "RichTextBox2";
            this.RichTextBox2.ReadOnly = true;
            this.RichTextBox2.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None;
            this.RichTextBox2.Size = new System.Drawing.Size(696, 34);
            this.RichTextBox2.TabIndex = 7;
            this.RichTextBox2.Text = "The source texture file format is PNG (preferred) or TGA (no compression, only 24b" +
    " or 32b).\nExample:";
            this.RichTextBox2.SelectionChanged += new System.EventHandler(this.RichTextBox2_SelectionChanged);
            //
            //RichTextBox1
            //
            this.RichTextBox1.BackColor = System.Drawing.SystemColors.Control;
            this.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.RichTextBox1.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.RichTextBox1.Location = new System.Drawing.Point(12, 12);
            this.RichTextBox1.Name = "RichTextBox1";
            this.RichTextBox1.ReadOnly = true;
            this.RichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None;
            this.RichTextBox1.Size = new System.Drawing.Size(696, 51);
            this.RichTextBox1.TabIndex = 6;
            this.RichTextBox1.Text = "The texture name should be simple ascii, containing only letters, digits and unde" +
    "rscore (no letters with diacritics). Only one dot is allowed leading the extens" +
    "ion.\nExample of texture name:";
            this.RichTextBox1.SelectionChanged += new System.EventHandler(this.RichTextBox1_SelectionChanged);
            //
            //formInfo
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(718, 451);
            this.Controls.Add(this.quit_help);
            this.Controls.Add(this.RichTextBox3);
            this.Controls.Add(this.TextBox2);
            this.Controls.Add(this.TextBox1);
            this.Controls.Add(this.RichTextBox2);
            this.Controls.Add(this.RichTextBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "formInfo";
            this.Text = "Texture naming conventions";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    #endregion
    }
}
