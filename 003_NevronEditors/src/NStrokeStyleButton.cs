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
	/// Summary description for NStrokeStyleButton.
	/// </summary>
	public class NStrokeStyleButton : NBasePreviewButton
	{
		#region Private members

		protected NStrokeStyle m_StrokeStyle;
		#endregion

		#region Constructors/destructor
		public NStrokeStyleButton() : base()
		{
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NStrokeStyle StrokeStyle
		{
			get
			{
				return this.m_StrokeStyle;
			}
			set
			{
				// A null value becomes a default stroke style so a preview can always be drawn.
				if(value == null)
					this.m_StrokeStyle = new NStrokeStyle();
				else
				{
					// A detached clone keeps the caller's stroke free of changes made through this
					// button.
					this.m_StrokeStyle = value.Clone() as NStrokeStyle;
					this.m_StrokeStyle.UpdateReferences(null);
				}

				// Create a new preview from the style
				SetImage(m_StrokeStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black, 1));
			}
		}
		#endregion
		#region Public
		public bool EditStrokeStyle()
		{
			// Edit the style
			NStrokeStyle result;
			// A cancelled edit leaves the stroke and preview untouched.
			if(!NStrokeStyleTypeEditor.Edit(this.m_StrokeStyle, out result))
				return false;

			// set the style back to the member
			this.m_StrokeStyle = result;
			SetImage(m_StrokeStyle.CreatePreview(this.ButtonProperties.ImageSize, Color.Black,1));

			return true;
		}
		#endregion
		
		#region Events

		public event System.EventHandler StrokeStyleChanged;

		#endregion

		#region Overriden events

		protected override void OnClick(EventArgs e)
		{
			// call the base
			base.OnClick (e);

			// StrokeStyleChanged is raised only when the edit was accepted.
			if(EditStrokeStyle())
				OnStrokeStyleChanged();
		}
		/// <summary>
		/// Called when the stroke style has changed
		/// </summary>
		protected void OnStrokeStyleChanged()
		{
			// Fire the StrokeStyleChanged event
			if(StrokeStyleChanged != null)
			{
				EventArgs eventArgs = new EventArgs();

				StrokeStyleChanged(this, eventArgs);
			}
		}
		#endregion	
	}
}
