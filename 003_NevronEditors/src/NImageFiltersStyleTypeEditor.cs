using System.Windows.Forms;

using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// A type editor for the NImageFiltersStyle
	/// </summary>
	public class NImageFiltersStyleTypeEditor : NAttributeTypeEditor
	{
		#region Constructors

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NImageFiltersStyleTypeEditor() : 
			base(typeof(NImageFiltersStyle), typeof(NStyleEditor))
		{
		}
		
		#endregion

		#region Public Methods

		/// <summary>
		/// Edits the specified image filters style
		/// </summary>
		/// <param name="imageFiltersStyle">The image filters style</param>
		/// <param name="imageFiltersStyleResult">This parameter defiens the resulting style</param>
		/// <returns>True if the image filters style is edited, false otherwise</returns>
		public static bool Edit(NImageFiltersStyle imageFiltersStyle, out NImageFiltersStyle imageFiltersStyleResult)
		{
			object temp = null;

			bool result = NAttributeTypeEditor.Edit(
							  typeof(NStyleEditor), 
							  typeof(NImageFiltersStyle), 
							  false, 
							  imageFiltersStyle,
							  out temp);

			imageFiltersStyleResult = (NImageFiltersStyle)temp;

			return result;
		}
		/// <summary>
		/// Edits the specified image filters style
		/// </summary>
		/// <param name="imageFiltersStyle">The image filters style.</param>
		/// <param name="allowAutomatic">A value indicating whether to allow automatic styles.</param>
		/// <param name="imageFiltersStyleResult">This parameter defiens the resulting style</param>
		/// <returns>True if the image filters style is edited, false otherwise</returns>
		public static bool Edit(NImageFiltersStyle imageFiltersStyle, bool allowAutomatic, out NImageFiltersStyle imageFiltersStyleResult)
		{
			object temp = null;

			bool result = NAttributeTypeEditor.Edit(
							  typeof(NStyleEditor), 
							  typeof(NImageFiltersStyle), 
							  imageFiltersStyle,
							  allowAutomatic,
							  out temp);

			imageFiltersStyleResult = (NImageFiltersStyle)temp;

			return result;
		}
		
		#endregion
	}

	/// <summary>
	/// A type editor for the NImageFiltersStyle
	/// Allows setting of only custom style
	/// </summary>
	public class NImageFiltersStyleTypeEditorNoAutomatic : NImageFiltersStyleTypeEditor
	{
		#region Properties

		/// <summary>
		/// Gets a value indicating whether the user could edit the IsAutomatic property.
		/// </summary>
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
