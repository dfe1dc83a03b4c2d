/*
 * A background style type editor that opens its dialog with automatic styles disallowed.
 */
namespace Nevron.Editors
{
    public class NBackgroundStyleEditorNoAutomatic : NBackgroundStyleTypeEditor
    {
		#region Properties
        public override bool AllowAutomatic
		{
			get
			{
				return false;	
			}
		}
        #endregion
    }
}
