/*
 * Edits a raster image format through two combo boxes and a quality spinner. The Style setter maps
 * a format's ImageFormat and pixel depth to combo indices, and the getter builds a new format
 * object from those indices, so combo item order and the switch cases must stay in step. JPEG
 * quality is read back only when JPEG is chosen. The format combo's change handler enables the
 * quality control and reports the change through OnStyleChanged.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;

using Nevron.GraphicsCore;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// A custom editor for the NRasterImageFormat objects.
	/// </summary>
	public class NRasterImageFormatEditorUC : NStyleEditorUC
	{
		#region UI Controls
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label1;
		private Nevron.UI.WinForm.Controls.NNumericUpDown m_QualityNumericUpDown;
		private System.Windows.Forms.Label label5;
		private Nevron.UI.WinForm.Controls.NComboBox m_ImageFormatComboBox;
		private Nevron.UI.WinForm.Controls.NComboBox m_BitsPerPixelComboBox;
		private System.ComponentModel.Container components = null;
		#endregion

		#region Constructors and destructors
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NRasterImageFormatEditorUC()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();

			// Set up the ui.
			m_ImageFormatComboBox.Items.Add("Bitmap");
			// Item positions are the indices the Style getter and setter switch on: 0 Bitmap, 1
			// PNG, 2 JPEG, 3 GIF, 4 TIFF.
			m_ImageFormatComboBox.Items.Add("PNG");
			m_ImageFormatComboBox.Items.Add("JPEG");
			m_ImageFormatComboBox.Items.Add("GIF");
			m_ImageFormatComboBox.Items.Add("TIFF");

			// Indices 0, 1 and 2 map to 16bpp RGB565, 24bpp RGB and 32bpp ARGB in the getter.
			m_BitsPerPixelComboBox.Items.Add("16");
			m_BitsPerPixelComboBox.Items.Add("24");
			m_BitsPerPixelComboBox.Items.Add("32");

			// Default value
			Style = new NPngImageFormat();
		}
		/// <summary>
		/// Overrides the base implementation.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the NImageFormat, represented by this style editor
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				// Decode the format
				NRasterImageFormat format;

				// Each read creates a new format object, so callers never share it with this
				// control.
				switch(m_ImageFormatComboBox.SelectedIndex)
				{ 
					case 0:
						format = new NBitmapImageFormat();
						break;
					case 1:
						format = new NPngImageFormat();
						break;
					case 2:
						format = new NJpegImageFormat();
						break;
					case 3:
						format = new NGifImageFormat();
						break;
					case 4:
						format = new NTiffImageFormat();
						break;
					// No selection (-1) falls back to PNG.
					default:
						format = new NPngImageFormat();
						break;		
				}

				// Set the format color depth.
				switch(m_BitsPerPixelComboBox.SelectedIndex)
				{ 
					// With no depth selected, the format keeps the pixel format its constructor
					// set.
					case 0:
						format.PixelFormat = PixelFormat.Format16bppRgb565;
						break;
					case 1:
						format.PixelFormat = PixelFormat.Format24bppRgb;
						break;
					case 2:
						format.PixelFormat = PixelFormat.Format32bppArgb;
						break;		
				}

				// And check whether the format is jpeg. In this case setup jpeg quality.
				NJpegImageFormat jpegFormat = format as NJpegImageFormat;
				if(jpegFormat != null)
				{
					// The spinner's decimal value is cast to int, which drops any fraction.
					jpegFormat.Quality = (int)m_QualityNumericUpDown.Value;
				}
		
				return format;
			}
			set
			{
				// Null is rejected, while a non-raster format is shown as Bitmap.
				if(value == null)
					throw new System.ArgumentNullException();

				NRasterImageFormat format = value as NRasterImageFormat;
				if(format == null)
				{
					format = new NBitmapImageFormat();
				}

				// The format is matched against the well-known GDI+ image formats; anything else
				// falls through to PNG.
				ImageFormat imageFormat = format.GetImageFormat();
				if(imageFormat == ImageFormat.Bmp)
				{
					m_ImageFormatComboBox.SelectedIndex = 0;
				}
				else
					if(imageFormat == ImageFormat.Png)
				{
					m_ImageFormatComboBox.SelectedIndex = 1;
				}
				else
					if(imageFormat == ImageFormat.Jpeg)
				{
					m_ImageFormatComboBox.SelectedIndex = 2;
				}
				else
					if(imageFormat == ImageFormat.Gif)
				{
					m_ImageFormatComboBox.SelectedIndex = 3;
				}
				else
					if(imageFormat == ImageFormat.Tiff)
				{
					m_ImageFormatComboBox.SelectedIndex = 4;
				}
				else
				{
					m_ImageFormatComboBox.SelectedIndex = 1;
				}

				// Depths other than 16, 24 or 32 are shown as 32.
				int bpp = NRasterImageFormat.GetPixelFormatBpp(format.PixelFormat);
				switch(bpp)
				{
					case 16:
						m_BitsPerPixelComboBox.SelectedIndex = 0;
						break;
					case 24:
						m_BitsPerPixelComboBox.SelectedIndex = 1;
						break;
					case 32:
						m_BitsPerPixelComboBox.SelectedIndex = 2;
						break;
					default:
						m_BitsPerPixelComboBox.SelectedIndex = 2;
						break;
				}

				NJpegImageFormat jpegFormat = format as NJpegImageFormat;
				// Non-JPEG formats leave the spinner at its previous value.
				if(jpegFormat != null)
				{
					m_QualityNumericUpDown.Value = jpegFormat.Quality;
				}
			}
		}
		
		#endregion

		#region From Designer
		private void InitializeComponent()
		{
			this.label4 = new System.Windows.Forms.Label();
			this.m_BitsPerPixelComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.m_QualityNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.label5 = new System.Windows.Forms.Label();
			this.m_ImageFormatComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			((System.ComponentModel.ISupportInitialize)(this.m_QualityNumericUpDown)).BeginInit();
			this.SuspendLayout();
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(0, 8);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(77, 17);
			this.label4.TabIndex = 0;
			this.label4.Text = "Raster format:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// m_BitsPerPixelComboBox
			// 
			this.m_BitsPerPixelComboBox.Location = new System.Drawing.Point(88, 32);
			this.m_BitsPerPixelComboBox.Name = "BitsPerPixelComboBox";
			this.m_BitsPerPixelComboBox.Size = new System.Drawing.Size(128, 21);
			this.m_BitsPerPixelComboBox.TabIndex = 3;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(0, 32);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(77, 17);
			this.label1.TabIndex = 2;
			this.label1.Text = "Bits per pixel:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// m_QualityNumericUpDown
			// 
			this.m_QualityNumericUpDown.Location = new System.Drawing.Point(88, 56);
			this.m_QualityNumericUpDown.Name = "QualityNumericUpDown";
			this.m_QualityNumericUpDown.Size = new System.Drawing.Size(56, 20);
			this.m_QualityNumericUpDown.TabIndex = 5;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(0, 56);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(84, 17);
			this.label5.TabIndex = 4;
			this.label5.Text = "Quality (JPEG):";
			this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// m_ImageFormatComboBox
			// 
			this.m_ImageFormatComboBox.Location = new System.Drawing.Point(88, 8);
			this.m_ImageFormatComboBox.Name = "ImageFormatComboBox";
			this.m_ImageFormatComboBox.Size = new System.Drawing.Size(128, 21);
			this.m_ImageFormatComboBox.TabIndex = 1;
			this.m_ImageFormatComboBox.SelectedIndexChanged += new System.EventHandler(this.OnSelectedIndexChanged);
			// 
			// NRasterImageFormatEditorUC
			// 
			this.Controls.Add(this.label4);
			this.Controls.Add(this.m_BitsPerPixelComboBox);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.m_QualityNumericUpDown);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.m_ImageFormatComboBox);
			this.Name = "NRasterImageFormatEditorUC";
			this.Size = new System.Drawing.Size(224, 80);
			this.Load += new System.EventHandler(this.OnLoad);
			((System.ComponentModel.ISupportInitialize)(this.m_QualityNumericUpDown)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region Event handlers

		/// <summary>
		/// Quality is enabled only for index 2, JPEG, before the base class is told the style
		/// changed.
		/// </summary>
		private void OnSelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Enable/disable jpeg quality setting.
			m_QualityNumericUpDown.Enabled = m_ImageFormatComboBox.SelectedIndex == 2;
			
			OnStyleChanged(sender, e);
		}
		private void OnLoad(object sender, EventArgs e)
		{
			NUIManager.ApplyPalette(this);
		}
		
		#endregion
	}
}
