/*
 * A composite style editor for background styles that builds a new NBackgroundStyle on every read
 * of Style and loads an incoming style through CheckAndAssignStyle. While that load runs, the
 * m_bUpdating flag is raised so the three style-changed handlers, which all funnel into one relay,
 * do not raise BackgroundStyleChanged.
 */
namespace Nevron.Editors
{
	#region Using Directives

	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	using Nevron.UI.WinForm.Controls;
	using Nevron.GraphicsCore;
	using Nevron.Utility;

	#endregion

	/// <summary>
	/// Summary description for NBackgroundStyleEditorUC.
	/// </summary>
	public class NBackgroundStyleEditorUC : NCompositeStyleEditorUC
	{
		#region Private Members

		private Container components = null;

		#endregion

		#region Constructors/Destructor

		/// <summary>
		/// Constructor.
		/// </summary>
		public NBackgroundStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Public Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				// Each read creates a new object, so two reads of Style return distinct instances.
				NBackgroundStyle style = new NBackgroundStyle();
				UpdateStyle(style);
				return style;
			}
			set
			{
				// The flag must be set before the assignment so that change notifications raised
				// while the controls are loaded are dropped by the check in the relay below.
				m_bUpdating = true;
				CheckAndAssignStyle(value);
				m_bUpdating = false;
			}
		}
		#endregion

		#region Component Designer generated code

		private void InitializeComponent()
		{
			// 
			// NBackgroundStyleEditorUC
			// 
			this.Name = "NBackgroundStyleEditorUC";
			this.Size = new System.Drawing.Size(296, 408);
		}
		#endregion

		#region EventHandling
		/// <summary>
		/// Background Style Changed event. 
		/// </summary>
		public event EventHandler BackgroundStyleChanged;
		private void m_BackplaneControl_StyleChanged(object sender, EventArgs e)
		{
			// Relays only when no load is in progress and a subscriber exists, and passes the
			// original sender through rather than this editor.
			if( !m_bUpdating && BackgroundStyleChanged != null )
				BackgroundStyleChanged(sender, e);
		}
		private void m_CanvasControl_StyleChanged(object sender, EventArgs e)
		{
			// Canvas and frame changes reuse the backplane relay, so all three sources raise the
			// single BackgroundStyleChanged event under the same m_bUpdating rule.
			m_BackplaneControl_StyleChanged(sender, e);
		}
		private void m_FrameControl_StyleChanged(object sender, EventArgs e)
		{
			m_BackplaneControl_StyleChanged(sender, e);
		}
		#endregion
	}
}
