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
	/// This class serves as the base for a preview button that can be used to edit styles
	/// </summary>
	public class NBasePreviewButton : NButton
	{
		#region Constructors/destructor
		public NBasePreviewButton() : base()
		{
		}
		#endregion
		
		#region Protected
		/// <summary>
		/// Invalidate forces a repaint so the new preview shows at once.
		/// </summary>
		protected void SetImage(Bitmap bitmap)
		{
			this.Image = bitmap;
			this.Invalidate();
		}
		#endregion

		#region Overriden events
		/// <summary>
		/// The preview image takes a quarter of the button width and the height less 8 pixels, with
		/// at least 16 pixels either way; a 200 by 30 button gives 50 by 22, a 40 by 20 button
		/// gives 16 by 16.
		/// </summary>
		protected override void OnSizeChanged(EventArgs e)
		{
			// Calculate the image size
			Size imageSize = new Size(this.Width / 4, this.Height - 8);
			if (imageSize.Height < 16)
				imageSize.Height = 16;

			if (imageSize.Width < 16)
				imageSize.Width = 16;

			// Set the button properties
			ButtonProperties.ImageSize = imageSize;
			// The image sits on the left and the text stays centered, leaving room for the
			// preview.
			this.ImageAlign = ContentAlignment.MiddleLeft;
			this.TextAlign = ContentAlignment.MiddleCenter;
		}
		#endregion
	}

	/// <summary>
	/// A button that shows a backplane fill preview and opens the backplane style dialog when
	/// clicked.
	/// </summary>
	public class NBackplaneStyleButton : NBasePreviewButton
	{
		#region Private members

		protected NBackplaneStyle m_BackplaneStyle;
		#endregion

		#region Constructors/destructor
		public NBackplaneStyleButton() : base()
		{
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NBackplaneStyle BackplaneStyle
		{
			get
			{
				return this.m_BackplaneStyle;
			}
			set
			{
				if(value == null)
					this.m_BackplaneStyle = new NBackplaneStyle();
				else
				{
					// The button keeps its own clone so edits in the dialog do not alter the
					// caller's object until it is read back.
					this.m_BackplaneStyle = value.Clone() as NBackplaneStyle;
					this.m_BackplaneStyle.UpdateReferences(null);
				}

				// Create a new preview from the style
				SetImage(m_BackplaneStyle.FillStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));
			}
		}
		#endregion

		#region Public

		/// <summary>
		/// Returns false and keeps the current style when the dialog is cancelled.
		/// </summary>
		public bool EditBackplaneStyle()
		{
			// Edit the style
			NBackplaneStyle result;
			if(!NBackplaneStyleTypeEditor.Edit(this.m_BackplaneStyle, out result))
				return false;

			// set the style back to the member
			this.m_BackplaneStyle = result;

			SetImage(m_BackplaneStyle.FillStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));

			return true;
		}
		#endregion

		#region Events

		public event System.EventHandler BackplaneStyleChanged;

		#endregion

		#region Overriden events

		protected override void OnClick(EventArgs e)
		{
			// call the base
			base.OnClick (e);

			// The change event fires only when the dialog reports success.
			if(EditBackplaneStyle())
				OnBackplaneStyleChanged();
		}
		/// <summary>
		/// Called when the backplane style has changed
		/// </summary>
		protected void OnBackplaneStyleChanged()
		{
			// Fire the BackplaneStyleChanged event
			if(BackplaneStyleChanged != null)
			{
				EventArgs eventArgs = new EventArgs();

				BackplaneStyleChanged(this, eventArgs);
			}
		}
		#endregion	
	}
}
