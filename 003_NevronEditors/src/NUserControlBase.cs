/*
 * Base user control for editor pages. It stores a collection and a container object handed in by
 * its caller, offers virtual hooks to copy values to and from an edited object with an empty
 * default caption, and applies the UI palette when the control loads.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.Editors
{
	/// <summary>
	/// Summary description for NUserControlBase.
	/// </summary>
	[ToolboxItem(false), EditorBrowsable(EditorBrowsableState.Never)]
	public class NUserControlBase : System.Windows.Forms.UserControl
	{
		protected System.Collections.ArrayList m_Collection = null;
		
		protected object m_Container = null;

		//////////////////////////////////////////////////////////////
		// Constructors
		//
		public NUserControlBase()
		{
		}

		//////////////////////////////////////////////////////////////
		// Methods
		//
		public void SetCollection(ArrayList col)
		{
			m_Collection = col;
		}
		 
		public void SetContainer(object cont)
		{
			m_Container = cont;
		}
		 
		public virtual void UpdateObject(ref object obj)
		{
		}

		public virtual void UpdateFromObject(object obj)
		{
		}

		public virtual string GetCaption()
		{
			return "";
		}

		private void InitializeComponent()
		{
			// 
			// NUserControlBase
			// 
			this.Name = "NUserControlBase";
			Load += new System.EventHandler(NUserControlBase_Load);
		}

		private void NUserControlBase_Load(object sender, System.EventArgs e)
		{
			// Restyles this control with the UI manager's current palette when the Load event
			// fires.
			Nevron.UI.WinForm.Controls.NUIManager.ApplyPalette(this);
		}
	}
}
