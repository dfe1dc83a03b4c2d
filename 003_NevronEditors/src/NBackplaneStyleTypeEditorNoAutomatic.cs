namespace Nevron.Editors
{
	#region Using Directives

	using System.Windows.Forms;

	using Nevron.Utility;
	using Nevron.GraphicsCore;

	#endregion
	
	/// <summary>
	/// Summary description for NBackplaneStyleTypeEditorNoAutomatic.
	/// </summary>
	public class NBackplaneStyleTypeEditorNoAutomatic : NBackplaneStyleTypeEditor
	{
		///<summary>
		/// Returns whether the current user control allows automatic appearance styles
		///</summary>
		public override bool AllowAutomatic
		{
			get
			{
				// Always false, so this editor never offers the automatic appearance option.
				return false;
			}
		}
	}
}
