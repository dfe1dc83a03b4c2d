/*
 * Type editor for string format styles that opens the general NStyleEditor, not a preview editor.
 * The two static Edit helpers wrap NAttributeTypeEditor.Edit and cast the returned object back to
 * NStringFormatStyle. A subclass reports AllowAutomatic as false.
 */
using System;
using System.ComponentModel; 
using System.Drawing.Design;
using System.Drawing.Text;
using System.Windows.Forms;
using Nevron.Utility;
using Nevron.GraphicsCore;
	
namespace Nevron.Editors
{
	/// <summary>
	/// String format style type editor.
	/// </summary>
	public class NStringFormatStyleTypeEditor : NAttributeTypeEditor
	{
		#region Constructors
		/// <summary>
		/// Binds NStringFormatStyle to NStyleEditor in the base type editor.
		/// </summary>
		public NStringFormatStyleTypeEditor() 
			: base(typeof(NStringFormatStyle), typeof(NStyleEditor))
		{
		}
		#endregion
		#region Botton Editor
		public static bool Edit(NStringFormatStyle stringFormatStyle, out NStringFormatStyle stringFormatStyleResult)
		{
			object objectResult = null;
			
			// Passes false positionally before the style and returns the base result as is.
			bool bResult = NAttributeTypeEditor.Edit(typeof(NStyleEditor), typeof(NStringFormatStyle), false, stringFormatStyle, out objectResult);	
			
			// A null result stays null; an object of another type throws InvalidCastException.
			stringFormatStyleResult = (NStringFormatStyle)objectResult;

			return bResult;
		}
		public static bool Edit(NStringFormatStyle stringFormatStyle, bool automaticStyle, out NStringFormatStyle stringFormatStyleResult)
		{
			object objectResult = null;
			
			// Forwards the caller's automaticStyle flag, with the style in the other argument
			// order.
			bool bResult = NAttributeTypeEditor.Edit(typeof(NStyleEditor), typeof(NStringFormatStyle), stringFormatStyle, automaticStyle, out objectResult);	

			stringFormatStyleResult = (NStringFormatStyle)objectResult;

			return bResult;
		}
		#endregion
	}
	/// <summary>
	/// String format style type editor without a default Automatic style.
	/// </summary>
	public class NStringFormatStyleEditorNoAutomatic : NStringFormatStyleTypeEditor
	{
		#region Properties
		/// <summary>
		/// Fixed to false, so this editor never offers the Automatic choice.
		/// </summary>
		public override bool AllowAutomatic
		{
			get
			{
				return false;
			}
		}
		#endregion
		
		#region Constructors
		public NStringFormatStyleEditorNoAutomatic() : base()
		{
		}
		#endregion
	}
}
