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
	/// Summary description for NImageFrameStyleButton.
	/// </summary>
	public class NImageFrameStyleButton : NBasePreviewButton
	{
		#region Private members

		protected NImageFrameStyle m_ImageFrameStyle;
		#endregion

		#region Constructors/destructor
		public NImageFrameStyleButton() : base()
		{
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NImageFrameStyle ImageFrameStyle
		{
			get
			{
				return this.m_ImageFrameStyle;
			}
			set
			{
				// A null value is replaced by a default image frame style so the fill preview
				// below has a source.
				if(value == null)
					this.m_ImageFrameStyle = new NImageFrameStyle();
				else
				{
					// The button holds a detached clone; the caller's style is not changed by
					// later edits.
					this.m_ImageFrameStyle = value.Clone() as NImageFrameStyle;
					this.m_ImageFrameStyle.UpdateReferences(null);
				}

				// Create a new preview from the style
				SetImage(m_ImageFrameStyle.FillStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black, 1));
			}
		}
		#endregion

		#region Events

		public event System.EventHandler ImageFrameStyleChanged;

		#endregion

		#region Public

		public bool EditImageFrameStyle()
		{
			// Edit the style
			NImageFrameStyle result;
			// If the dialog is cancelled the stored style and image stay as they were.
			if(!NImageFrameStyleTypeEditor.Edit(this.m_ImageFrameStyle, out result))
				return false;

			// set the style back to the member
			this.m_ImageFrameStyle = result;

			SetImage(m_ImageFrameStyle.FillStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));
			
			return true;
		}
		#endregion

		#region Overriden events

		protected override void OnClick(EventArgs e)
		{
			// call the base
			base.OnClick (e);

			// ImageFrameStyleChanged is raised only when the edit succeeded.
			if(EditImageFrameStyle())
				OnImageFrameStyleChanged();
		}
		/// <summary>
		/// Called when the image frame style has changed
		/// </summary>
		protected void OnImageFrameStyleChanged()
		{
			// Fire the ImageFrameStyleChanged event
			if(ImageFrameStyleChanged != null)
			{
				EventArgs eventArgs = new EventArgs();

				ImageFrameStyleChanged(this, eventArgs);
			}
		}
		#endregion	
	}
}
