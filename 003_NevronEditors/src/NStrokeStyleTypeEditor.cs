using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Summary description for NStrokeStyleTypeEditor.
	/// </summary>
	public class NStrokeStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors

		public NStrokeStyleTypeEditor() : base(typeof(NStrokeStyle))
		{
		}

		#endregion

		#region Public Static Methods
		/// <summary>
		/// This is programatic invokation, a very neat method for invoking
		/// an editor with option to modify or not the initial sting.
		/// </summary>
		/// <param name="strokeStyle">The stroke style to edit.</param>
		/// <param name="strokeStyleResult">The edit result.</param> 
		/// <returns>true if the value is modified</returns>
		public static bool Edit(NStrokeStyle strokeStyle, out NStrokeStyle strokeStyleResult)
		{
			object val = null;
			bool res = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NStrokeStyle), false, strokeStyle, out val);
			// The cast gives null if the editor returns no value.
			strokeStyleResult = (NStrokeStyle)val;
			return res;
		}

		/// <summary>
		/// This is programatic invokation, a very neat method for invoking
		/// an editor with option to modify or not the initial sting.
		/// </summary>
		/// <param name="strokeStyle">The stroke style to edit.</param>
		/// <param name="automaticStyle">Defines if automatic style is supported</param>
		/// <param name="strokeStyleResult">The edit result.</param>
		/// <returns>Whether the value is modified</returns>
		public static bool Edit(NStrokeStyle strokeStyle, bool automaticStyle, out NStrokeStyle strokeStyleResult)
		{
			object val = null;

			bool res = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NStrokeStyle), 
				strokeStyle, automaticStyle, out val);
			strokeStyleResult = (NStrokeStyle)val;
			return res;
		}

		#endregion
	}
}
