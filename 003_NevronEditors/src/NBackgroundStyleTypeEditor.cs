using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using Nevron.GraphicsCore;

namespace Nevron.Editors
{
    /// <summary>
    /// This class extends UITypeEditor and provides a modal style editor window for any
    /// style data class (NBackgroundStyle derived class). To use this class:
    /// 1. Use the EditorAttribute attribute to specify that a property is edited
    /// using a style editor.
    /// 2. In the EditorAttribute attribute specify that UITypeEditor should be derived 
    /// by this class.
    /// 3. Let NBackgroundStyleEditorControl handle the modified event
    /// and assign the returned style to the object property in the handler.
    /// </summary>
    public class NBackgroundStyleTypeEditor : NAppearanceStyleTypeEditor
    {
        #region Constructors
		public NBackgroundStyleTypeEditor()
            : base(typeof(NBackgroundStyle))
		{
		}
        #endregion

		#region Public Methods

        /// <summary>
        /// Always edits in non-automatic mode; on cancel the result is the original style.
        /// </summary>
        public static bool Edit(NBackgroundStyle backgroundStyle, out NBackgroundStyle backgroundStyleResult)
        {
            object objResult;
            bool bEdited = Edit(typeof(NStylePreviewEditor), typeof(NBackgroundStyle), false, backgroundStyle, out objResult);
            backgroundStyleResult = (NBackgroundStyle)objResult;

            return bEdited;
        }

        /// <summary>
        /// In automatic mode a cancelled or failed edit returns null, not the original style.
        /// </summary>
        public static bool Edit(NBackgroundStyle backgroundStyle, bool automaticStyle, out NBackgroundStyle backgroundStyleResult)
        {
            object objResult;
            bool bEdited = Edit(typeof(NStylePreviewEditor), typeof(NBackgroundStyle), backgroundStyle, automaticStyle, out objResult);
            backgroundStyleResult = (NBackgroundStyle)objResult;

            return bEdited;
        }

        #endregion

    }
}
