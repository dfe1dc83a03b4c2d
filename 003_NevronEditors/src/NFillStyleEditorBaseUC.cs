using System;
using System.Windows.Forms;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Base of the fill style editors: keeps the material and the image filters of the edited fill, which the
	/// Material and Image filters buttons edit.
	/// </summary>
	public class NFillStyleEditorBaseUC : NStyleEditorUC
	{
		#region Constructors
		public NFillStyleEditorBaseUC()
		{
			m_MaterialStyle = new NMaterialStyle();
			m_ImageFiltersStyle = new NImageFiltersStyle();
		}
		#endregion

		#region Protected Methods
		/// <summary>
		/// Gives the fill copies of the edited material and image filters.
		/// </summary>
		protected virtual void ComposeFillStyle(NFillStyle fillStyle)
		{
			fillStyle.MaterialStyle = (NMaterialStyle)m_MaterialStyle.Clone();
			fillStyle.ImageFiltersStyle = (NImageFiltersStyle)m_ImageFiltersStyle.Clone();
		}
		/// <summary>
		/// Takes copies of the fill's material and image filters for editing.
		/// </summary>
		protected virtual void DecomposeFillStyle(NFillStyle fillStyle)
		{
			m_MaterialStyle = (NMaterialStyle)fillStyle.MaterialStyle.Clone();
			m_ImageFiltersStyle = (NImageFiltersStyle)fillStyle.ImageFiltersStyle.Clone();
		}
		/// <summary>
		/// Edits the material in a dialog; true when it was changed.
		/// </summary>
		protected bool EditMaterialStyle(object sender, EventArgs e)
		{
			object result;
			if (!EditObject(m_MaterialStyle, out result))
			{
				return false;
			}
			m_MaterialStyle = (NMaterialStyle)result;
			OnStyleChanged(sender, e);
			return true;
		}
		/// <summary>
		/// Edits the image filters in their editor; true when they were changed. The editor hands back null
		/// when every filter was removed.
		/// </summary>
		protected bool EditImageFilters(object sender, EventArgs e)
		{
			NImageFiltersStyle result;
			if (!NImageFiltersStyleTypeEditor.Edit(m_ImageFiltersStyle, out result))
			{
				return false;
			}
			m_ImageFiltersStyle = result != null ? result : new NImageFiltersStyle();
			OnStyleChanged(sender, e);
			return true;
		}
		/// <summary>
		/// Shows a copy of the object in an object dialog; true with the edited copy on OK.
		/// </summary>
		protected static bool EditObject(ICloneable obj, out object result)
		{
			using (NObjectForm form = new NObjectForm(true))
			{
				form.m_ObjectIn = obj.Clone();
				if (form.ShowDialog() != DialogResult.OK || form.m_ObjectOut == null)
				{
					result = obj;
					return false;
				}
				result = form.m_ObjectOut;
				return true;
			}
		}
		#endregion

		#region Fields
		protected NMaterialStyle m_MaterialStyle;
		protected NImageFiltersStyle m_ImageFiltersStyle;
		#endregion
	}
}
