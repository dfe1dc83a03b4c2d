using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	///  NFillStyleTypeEditor accomplishes visual editing of NFillStyle properties
	/// </summary>
	public class NFillStyleTypeEditor : NAppearanceStyleTypeEditor
	{
        #region Constructors / Destructors

		/// <summary>
		/// The default constructor
		/// </summary>
		public NFillStyleTypeEditor() : base(typeof(NFillStyle))
		{
		}

		#endregion

        #region Public Methods

		/// <summary>
		/// Shows a NFillStyle editor
		/// </summary>
		public static new bool Edit(NFillStyle fillStyle, out NFillStyle fillStyleResult) 
		{
			object result;
			bool bResult = NAttributeTypeEditor.Edit( typeof(NStylePreviewEditor),  typeof(NFillStyle), false,
				fillStyle, out result);
			fillStyleResult = (NFillStyle)result;
			return bResult;
		}


		/// <summary>
		/// Shows a NFillStyle editor
		/// </summary>
		public static new bool Edit(NFillStyle fillStyle, bool automaticStyle, out NFillStyle fillStyleResult) 
		{
			object result;
			bool bResult = NAttributeTypeEditor.Edit( typeof(NStylePreviewEditor),  typeof(NFillStyle), fillStyle, automaticStyle, 
				out result);
			fillStyleResult = (NFillStyle)result;
			return bResult;
		}

        #endregion
    }

	/// <summary>
	/// Represents an editor for NFillStyle objects that does not have Automatic option
	/// </summary>
	public class NFillStyleTypeEditorNoAutomatic : NFillStyleTypeEditor
	{
        /// <summary>
        /// Gets a value indicating that the Automatic option is not allowed
        /// </summary>
        public override bool AllowAutomatic
		{
			get
			{
				return false;
			}
		}
    }
}
