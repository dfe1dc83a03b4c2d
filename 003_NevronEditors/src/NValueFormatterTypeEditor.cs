/*
 * Provides the property-grid editor for NValueFormatter values, which opens NStyleEditor, along
 * with a static Edit helper and a subclass whose AllowAutomatic returns false.
 */
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// UITypeEditor for value formatters
	/// </summary>
	public class NValueFormatterTypeEditor : NAttributeTypeEditor
	{
		public NValueFormatterTypeEditor() : base(typeof(NValueFormatter), typeof(NStyleEditor))
		{
		}
		#region Public Static Methods

		public static bool Edit(NValueFormatter valueFormatter, out NValueFormatter valueFormatterResult)
		{
			// Show the dialog
			object result = null;
			// Passes false ahead of the formatter, as the text style Edit does; the returned
			// object is cast back to NValueFormatter for the out parameter.
			bool bResult = NAttributeTypeEditor.Edit(typeof(NStyleEditor), typeof(NValueFormatter), false, valueFormatter, out result);
			valueFormatterResult = (NValueFormatter)result;
			
			return bResult;
		}
		#endregion
	}

	#region NValueFormatterTypeEditorNoAutomatic

	// This type editor does not allow automatic value formatters
	public class NValueFormatterTypeEditorNoAutomatic : NValueFormatterTypeEditor
	{
		#region Public Properties
		public override bool AllowAutomatic 
		{
			get
			{ 
				return false; 
			}
		}
		#endregion

		#region Constructors
		public NValueFormatterTypeEditorNoAutomatic()
		{
		}
		#endregion
	}
	#endregion
}
