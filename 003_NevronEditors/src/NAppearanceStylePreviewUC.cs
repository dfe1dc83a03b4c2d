using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// Summary description for NAppearanceStylePreviewUC.
	/// </summary>
	public class NAppearanceStylePreviewUC : NStylePreviewUC
	{
		#region Constructors

		public NAppearanceStylePreviewUC()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
		}
		#endregion

		#region Private Fields

		/// <summary>
		/// Contains the preview renderer
		/// </summary>
		private NStylePreviewRenderer		m_PreviewRenderer;
		
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		#endregion

		#region Protected Overridden Methods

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

		#region Public Overridden Properties

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override Nevron.Utility.INAttribute Style
		{
			set
			{
				ConfigurePreviewRenderer(value);
				if (m_PreviewRenderer != null)
				{
					m_PreviewRenderer.Style = value;
				}

				this.Invalidate();
			}
		}

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			// 
			// NAppearanceStylePreviewUC
			// 
			this.Name = "NAppearanceStylePreviewUC";
			this.Size = new System.Drawing.Size(75, 75);

		}

		#endregion

		#region Protected Overridden Methods

		protected void ConfigurePreviewRenderer(Object obj)
		{
			// obj must not be null, because GetType is called on it.
			NStyleInfo si = NStyleInfoCollection.Instance.FindStyleInfoForType(obj.GetType(), null);
			// For unregistered types the current renderer, if any, is kept unchanged.
			if (si == null)
				return;

			// If there is no preview renderer or the preview renderer type is different
			// from the one corresponding to the style, we need to create a new one
			if (m_PreviewRenderer == null || si.PreviewRendererType != m_PreviewRenderer.GetType())
			{
				if (m_PreviewRenderer != null)
					m_PreviewRenderer.Dispose();
	
				m_PreviewRenderer = si.CreateStylePreviewRenderer();
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{	
			if (m_PreviewRenderer != null)
			{
				// The renderer fills the whole client size. Without a renderer nothing is painted,
				// not even the background.
				m_PreviewRenderer.Render(e.Graphics, new RectangleF(0, 0, this.Size.Width, (float)this.Size.Height));
			}
		}
		#endregion
	}
}
