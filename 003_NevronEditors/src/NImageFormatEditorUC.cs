using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// A custom editor for the NImageFormat objects.
	/// </summary>
	public class NImageFormatEditorUC : NTypeSelectorStyleEditorUC
	{
		#region Fields
		private System.ComponentModel.Container components = null;
		#endregion

		#region Constructors and destructors
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NImageFormatEditorUC()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();

			// The order of these entries decides the choices shown in the type selector.
			TypeSelectorInfos.Add(new NTypeSelectorInfo("Raster Image", new NBitmapImageFormat(), new NRasterImageFormatEditorUC()));
			TypeSelectorInfos.Add(new NTypeSelectorInfo("SVG", new NSvgImageFormat(), new NSvgImageFormatEditorUC()));

			this.StyleLabel.Text = "Image format:";

			// Call this last to check this type selector ui with the current image format.
			InitControls();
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

		#region From Designer
		private void InitializeComponent()
		{
			// 
			// NImageFormatEditorUC
			// 
			this.Name = "NImageFormatEditorUC";
			this.Size = new System.Drawing.Size(328, 288);

		}
		#endregion
	}
}
