/*
 * Control designer for label controls. It hides command-layout, image, palette, border and Anchor
 * properties before the base filtering runs, and inherits the license check of
 * NCommandControlDesigner.
 */
using System.Collections;



using System.Drawing.Design;
using System.Windows.Forms.Design;

using System.Resources;

using System.ComponentModel.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NLabelControlDesigner.
	/// </summary>
	internal class NLabelControlDesigner : NCommandControlDesigner
	{
		protected override void PreFilterProperties(IDictionary props)
		{
			props.Remove("AllowReset");
			props.Remove("AutoDropDownDelay");
			props.Remove("CommandLayout");
			props.Remove("DefaultCommandStyle");
			props.Remove("DefaultRangeID");
			props.Remove("ImageList");
			props.Remove("ImageSize");
			props.Remove("Palette");
			props.Remove("PaletteInheritance");
			props.Remove("HasBorder");
			props.Remove("Anchor");
			
			base.PreFilterProperties(props);
		}
	}
}
