using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Summary description for NStrokeStyleTypeEditorNoAutomatic.
	/// </summary>
	public class NStrokeStyleTypeEditorNoAutomatic : NStrokeStyleTypeEditor
	{
		#region Constructors

		public NStrokeStyleTypeEditorNoAutomatic()
		{
		}

		#endregion

		#region Public Overridden Properties

		/// <summary>
		/// Indicates whether the "Automatic" button will be disabled or not.
		/// </summary>
		public override bool AllowAutomatic
		{
			// Always false, so property grids using this editor never offer the automatic option.
			get { return false; }
		}

		#endregion
	}
}
