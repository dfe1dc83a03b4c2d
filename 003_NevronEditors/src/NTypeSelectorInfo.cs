using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// One choice of a type selector editor: its name, a style of the type and the editor page for it.
	/// </summary>
	public class NTypeSelectorInfo
	{
		#region Constructors
		public NTypeSelectorInfo(string name, INAttribute prototype, NStyleEditorUC editor)
		{
			Name = name;
			Prototype = prototype;
			Editor = editor;
		}
		#endregion

		#region Fields
		public readonly string Name;
		public readonly INAttribute Prototype;
		public readonly NStyleEditorUC Editor;
		#endregion
	}
}
