/*
 * A button that keeps its own copy of a standard frame style and shows a preview image of it. A
 * click opens the style editor; when the edit is accepted, the button stores the result, redraws
 * the preview and raises StandardFrameStyleChanged. Assigning the property only stores a copy and
 * redraws, and raises no event.
 */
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
	/// Summary description for NStandardFrameStyleButton.
	/// </summary>
	public class NStandardFrameStyleButton : NBasePreviewButton
	{
		#region Private members

		/// <summary>
		/// Stays null until StandardFrameStyle is assigned, so a click before that passes null to
		/// the editor.
		/// </summary>
		protected NStandardFrameStyle m_StandardFrameStyle;
		#endregion

		#region Constructors/destructor
		public NStandardFrameStyleButton() : base()
		{
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NStandardFrameStyle StandardFrameStyle
		{
			get
			{
				return this.m_StandardFrameStyle;
			}
			set
			{
				if(value == null)
					this.m_StandardFrameStyle = new NStandardFrameStyle();
				else
				{
					// A clone is stored so that later changes to the caller's object do not reach
					// the button.
					this.m_StandardFrameStyle = value.Clone() as NStandardFrameStyle;
					this.m_StandardFrameStyle.UpdateReferences(null);
				}

				// Create a new preview from the style
				SetImage(m_StandardFrameStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black, 1));
			}
		}
		#endregion

		#region Events

		public event System.EventHandler StandardFrameStyleChanged;

		#endregion

		#region Public

		public bool EditStandardFrameStyle()
		{
			// Edit the style
			NStandardFrameStyle result;
			// A declined edit returns false and leaves both the stored style and the image as they
			// were.
			if(!NStandardFrameStyleTypeEditor.Edit(this.m_StandardFrameStyle, out result))
				return false;

			// set the style back to the member
			this.m_StandardFrameStyle = result;

			// The preview uses ButtonProperties.ImageSize from the base OnSizeChanged. For
			// example, a 120 by 30 button gives 120/4 = 30 and 30-8 = 22, which is a 30 by 22
			// image, and each side has a minimum of 16.
			SetImage(m_StandardFrameStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));

			return true;
		}
		#endregion

		#region Overriden events

		protected override void OnClick(EventArgs e)
		{
			// call the base
			base.OnClick (e);

			// The event is raised only after an accepted edit, never for a direct property
			// assignment.
			if(EditStandardFrameStyle())
				OnStandardFrameStyleChanged();
		}
		/// <summary>
		/// Called when the standard frame style has changed
		/// </summary>
		protected void OnStandardFrameStyleChanged()
		{
			// Fire the StandardFrameStyleChanged event
			if(StandardFrameStyleChanged != null)
			{
				EventArgs eventArgs = new EventArgs();

				StandardFrameStyleChanged(this, eventArgs);
			}
		}
		#endregion	
	}
}
