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
	/// Summary description for NFillStyleButton.
	/// </summary>
	public class NFillStyleButton : NBasePreviewButton
	{
		#region Private members

		protected NFillStyle m_FillStyle;
		#endregion

		#region Constructors/destructor
		public NFillStyleButton() : base()
		{
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NFillStyle FillStyle
		{
			get
			{
				return this.m_FillStyle;
			}
			set
			{
				// A null value falls back to a new color fill so a preview can always be drawn.
				if(value == null)
					this.m_FillStyle = new NColorFillStyle();
				else
				{
					// The button works on a clone, detached through UpdateReferences, so the
					// caller's fill is left untouched.
					this.m_FillStyle = value.Clone() as NFillStyle;
					this.m_FillStyle.UpdateReferences(null);
				}
				
					// Create a new preview from the style
				SetImage(m_FillStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));
			}
		}
		#endregion

		#region Events

		public event System.EventHandler FillStyleChanged;

		#endregion

		#region Public

		public bool EditFillStyle()
		{
			// Edit the style
			NFillStyle result;
			// On cancel the existing fill and preview stay unchanged.
			if(!NFillStyleTypeEditor.Edit(this.m_FillStyle, out result))
				return false;

			// set the style back to the member
			this.m_FillStyle = result;
			
			SetImage(m_FillStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));
			
			return true;
		}
		#endregion

		#region Overriden events

		protected override void OnClick(EventArgs e)
		{
			// call the base
			base.OnClick (e);

			// FillStyleChanged is raised only after a successful edit, not on every click.
			if(EditFillStyle())
				OnFillStyleChanged();
		}
		/// <summary>
		/// Called when the fill style has changed
		/// </summary>
		protected void OnFillStyleChanged()
		{
			// Fire the FillStyleChanged event
			if(FillStyleChanged != null)
			{
				EventArgs eventArgs = new EventArgs();

					FillStyleChanged(this, eventArgs);
			}
		}
		#endregion
	}
}
