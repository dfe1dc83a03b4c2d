using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Nevron.UI.WinForm.Controls;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Editors
{
	public class NValueFormatterEditorUC : NTypeSelectorStyleEditorUC
	{
		public NValueFormatterEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// Each entry pairs a display name with a default formatter and the editor derived from
			// NGenericValueFormatterEditorUC that edits it.
			this.TypeSelectorInfos.Add(new Nevron.Editors.NTypeSelectorInfo("Numeric",
				new NNumericValueFormatter(),
				new NNumericValueFormatterEditorUC()));

			this.TypeSelectorInfos.Add(new Nevron.Editors.NTypeSelectorInfo("Date/Time", 
				new NDateTimeValueFormatter(), 
				new NDateTimeValueFormatterEditorUC()));

			this.StyleLabel.Text = "Value Formatter:";

			// Called after both entries are added and the label is set.
			this.InitControls();
		}

		#region Clean up
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion
		#region Component Designer generated code
		private void InitializeComponent()
		{
			// 
			// StyleLabel
			// 
			this.StyleLabel.Name = "StyleLabel";
			// 
			// NValueFormatterEditorUC
			// 
			this.Name = "NValueFormatterEditorUC";
			this.Size = new System.Drawing.Size(328, 160);
		}
		#endregion

		// Private Members
		private System.ComponentModel.Container components = null;
	}
}
