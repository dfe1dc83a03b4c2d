using System;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron.UI.WinForm.Controls;
using Nevron.Utility;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	public class NDateTimeValueFormatterEditorUC : NGenericValueFormatterEditorUC
	{
		public NDateTimeValueFormatterEditorUC()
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
		/// Each read returns a new formatter with a cloned culture, so later edits to it don't
		/// affect this editor's selection.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				// Create a new date time formatter
				NDateTimeValueFormatter dateTimeValueformatter = new NDateTimeValueFormatter();

				// Set its culture
				dateTimeValueformatter.CultureInfo = (System.Globalization.CultureInfo)this.IntGetCulture().Clone();

				// Set its format specifier
				dateTimeValueformatter.FormatSpecifier = this.IntGetFormatSpecifier();
				return dateTimeValueformatter;
			}
			// Null is rejected; any NValueFormatter is accepted, not only date/time ones.
			set
			{
				if(value == null)
					throw new ArgumentNullException();

				// Cast the attribute to a value formatter
				NValueFormatter dateTimeValueformatter = value as NValueFormatter;

				// Set the culture
				this.IntSetCulture(dateTimeValueformatter.CultureInfo);

				// Set the format specifier
				this.IntSetFormatSpecifier(dateTimeValueformatter.FormatSpecifier);
			}
		}
		#endregion

		// Private Members
		private System.ComponentModel.IContainer components = null;
	}
}
