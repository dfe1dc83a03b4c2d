namespace Nevron.Editors
{
	#region Using Directives

	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	using Nevron.Utility;
	using Nevron.UI.WinForm.Controls;
	using Nevron.GraphicsCore;
	
	#endregion 
	
	/// <summary>
	/// Summary description for NShadowStyleButton.
	/// </summary>
	public class NShadowStyleButton : NBasePreviewButton
	{
		#region Private members

		protected NShadowStyle m_ShadowStyle;
		#endregion

		#region Constructors/destructor
		public NShadowStyleButton() : base()
		{
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NShadowStyle ShadowStyle
		{
			get
			{
				return this.m_ShadowStyle;
			}
			set
			{
				// A null value becomes a default shadow style so the preview always has a style to
				// draw.
				if(value == null)
					this.m_ShadowStyle = new NShadowStyle();
				else
				{
					// A clone detached by UpdateReferences keeps the caller's shadow untouched by
					// edits here.
					this.m_ShadowStyle = value.Clone() as NShadowStyle;
					this.m_ShadowStyle.UpdateReferences(null);
				}

				// Create a new preview from the style
				SetImage(m_ShadowStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black, 1));
			}
		}
		#endregion

		#region Events

		public event System.EventHandler ShadowStyleChanged;

		#endregion

		#region Public

		public bool EditShadowStyle()
		{
			// Edit the style
			NShadowStyle result;
			// A cancelled dialog leaves the stored shadow and preview as they were.
			if(!NShadowStyleTypeEditor.Edit(this.m_ShadowStyle, out result))
				return false;

			// set the style back to the member
			this.m_ShadowStyle = result;

			SetImage(m_ShadowStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));

			return true;
		}
		#endregion
		#region Overriden events

		protected override void OnClick(EventArgs e)
		{
			// call the base
			base.OnClick (e);

			// ShadowStyleChanged fires only after the dialog returns success.
			if(EditShadowStyle())
				OnShadowStyleChanged();
		}
		/// <summary>
		/// Called when the shadow style has changed
		/// </summary>
		protected void OnShadowStyleChanged()
		{
			// Fire the ShadowStyleChanged event
			if(ShadowStyleChanged != null)
			{
				EventArgs eventArgs = new EventArgs();

				ShadowStyleChanged(this, eventArgs);
			}
		}
		#endregion		
	}
}
