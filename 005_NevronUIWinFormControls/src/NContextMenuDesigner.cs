/*
 * Designer for NContextMenu. It reports the inner menu's associated components to the designer and
 * offers a Preview verb.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NContextMenuDesigner.
	/// </summary>
	internal class NContextMenuDesigner : ComponentDesigner
	{
		internal NContextMenu m_Menu;

		public override void Initialize(IComponent component)
		{
            base.Initialize(component);

			m_Menu = component as NContextMenu;
		}
		#region Overridden Properties
		public override ICollection AssociatedComponents
		{
			get 
			{ 
				if(m_Menu == null)
					return base.AssociatedComponents;
				return m_Menu.m_Menu.m_AssociatedComponents;
			}
		}
		public override DesignerVerbCollection Verbs 
		{
			get 
			{
				DesignerVerbCollection verbs = new DesignerVerbCollection();

				DesignerVerb verb;

				// Preview
				EventHandler handler = new EventHandler(OnPreview);
				verb = new DesignerVerb("Preview", handler);
				verbs.Add(verb);

				return verbs;
			}
		}
		#endregion
		#region Verb Handlers
		/// <summary>
		/// Shows a modal PreviewForm for the menu, styled with the palette of the menu's renderer.
		/// Both OK and any other dialog result just return.
		/// </summary>
		private void OnPreview(object sender, EventArgs e)
		{
			if(m_Menu == null)
				return;
            PreviewForm p = new PreviewForm(m_Menu);
            NUIManager.ApplyPalette(p, m_Menu.m_Menu.m_Renderer.m_Palette);
            DialogResult result = p.ShowDialog();

			if(result != DialogResult.OK)
				return;
		}
		#endregion
	}
}
