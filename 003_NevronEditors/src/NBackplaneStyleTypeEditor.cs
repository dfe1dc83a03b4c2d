namespace Nevron.Editors
{
	#region Using Directives

	using System.Windows.Forms;

	using Nevron.Utility;
	using Nevron.GraphicsCore;
	
	#endregion 
	
	/// <summary>
	/// Summary description for NBackplaneStyleTypeEditor.
	/// </summary>
	public class NBackplaneStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors/Destructor
		///<summary>
		/// Constructor
		///</summary>
		public NBackplaneStyleTypeEditor():base(typeof(NBackplaneStyle))
		{}
		#endregion

		#region Editing Functionality
		/// <summary>
		/// Edit a backplane style
		/// </summary>
		/// <param name="backplaneStyle"></param>
		/// <param name="backplaneStyleResult"></param>
		/// <returns></returns>
		public static bool Edit(NBackplaneStyle backplaneStyle, out NBackplaneStyle backplaneStyleResult)
		{
			// Both overloads open the shared preview dialog and cast whatever object it returns
			// back to a backplane style.
			object recievingObj = null;
			
			// The false argument is passed in the same position where the other overload passes
			// the style.
			bool success = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor),
														typeof(NBackplaneStyle),
														false,
														backplaneStyle,
														out recievingObj);
			backplaneStyleResult = (NBackplaneStyle)recievingObj;
			return success;
		}
		/// <summary>
		/// Edit a backplane style
		/// </summary>
		/// <param name="backplaneStyle"></param>
		/// <param name="automaticStyle"></param>
		/// <param name="backplaneStyleResult"></param>
		/// <returns></returns>
		public static bool Edit(NBackplaneStyle backplaneStyle,  bool automaticStyle, out NBackplaneStyle backplaneStyleResult)
		{
			object recievingObj = null;
			
			// Here the style comes before the automatic flag, so a different base overload is
			// chosen than in the method above.
			bool success = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor),
														typeof(NBackplaneStyle),
														backplaneStyle,
														automaticStyle,
														out recievingObj);
			backplaneStyleResult = (NBackplaneStyle)recievingObj;
			return success;
		}
		#endregion
	}
}
