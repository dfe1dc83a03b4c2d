/*
 * Base control for style editors: the Style property, the editing hooks UpdateStyle,
 * CheckAndAssignStyle and AcommodateControl, registry saving and style info filtering are all
 * empty here, for derived editors to override. Derived editors report edits through
 * OnStyleChanged, which raises StyleChanged unless m_bUpdating is set, and the palette is applied
 * when the control loads.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Resources;

using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Base user control for the style editors.
	/// </summary>
	public class NStyleEditorUC : UserControl, INStyleInfoFilter
	{
		#region Constructors
		public NStyleEditorUC()
		{
			InitializeComponent();
			m_bUpdating = false;
		}

		#endregion

		#region Properties
		/// <summary>
		/// The base Style returns null and ignores assignments.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual INAttribute Style
		{
			get
			{
				return null;
			}
			set
			{
			}
		}
		#endregion

		#region Events
		public event EventHandler StyleChanged;
		#endregion

		#region Dispose
		protected void OnStyleChanged(object sender, EventArgs e) 
		{
			// While m_bUpdating is true, changes are swallowed, so setting it around updates made
			// in code keeps them from reaching listeners.
			if (!m_bUpdating && StyleChanged != null)
			{
				StyleChanged(sender, e);
			}
		}

		public virtual void SaveRegistryInformation() {}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion

		#region Overrides
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad (e);

			NUIManager.ApplyPalette(this);
		}

		#region Style Editing
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void UpdateStyle(INAttribute style) {}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void CheckAndAssignStyle(INAttribute style) {}

		#endregion

		#region INStyleInfoFilter Members

		/// <summary>
		/// Returns false for every style info.
		/// </summary>
		public virtual bool FilterStyleInfo(NStyleInfo styleInfo)
		{
			return false;
		}
		#endregion
		#endregion

		#region Overridables

		/// <summary>
		/// A composite editor overrides this to grow itself around a child editor.
		/// </summary>
		public virtual void AcommodateControl(NStyleEditorUC control) { }

		#endregion

		#region Data
		protected bool m_bUpdating;
		private System.ComponentModel.Container components = null;
		#endregion
	}
}
