using System;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron.UI.WinForm.Controls;
using Nevron.Utility;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	public class NNumericValueFormatterEditorUC : NGenericValueFormatterEditorUC
	{
		public NNumericValueFormatterEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			this.InitializeComponent();

		}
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

		#region Designer generated code
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}
		#endregion

		#region Public Properties
	
		/// <summary>
		/// Each read returns a new formatter with a cloned culture, so the returned object doesn't
		/// share the selected culture instance.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				// Create a new numeric formatter
				NNumericValueFormatter valueFormatter = new NNumericValueFormatter();

				// Set its culture
				valueFormatter.CultureInfo = (System.Globalization.CultureInfo)this.IntGetCulture().Clone();

				// Set its format specifier
				valueFormatter.FormatSpecifier = this.IntGetFormatSpecifier();
				return valueFormatter;
			}
			// Null is rejected; any NValueFormatter is accepted, not only numeric ones.
			set
			{
				if(value == null)
					throw new ArgumentNullException();

				// Cast the attribute to a value formatter
				NValueFormatter valueFormatter = value as NValueFormatter;

				// Set the culture
				this.IntSetCulture(valueFormatter.CultureInfo);

				// Set the format specifier
				this.IntSetFormatSpecifier(valueFormatter.FormatSpecifier);
			}
		}
		#endregion

		// Private Members
		private System.ComponentModel.IContainer components = null;
	}
}
