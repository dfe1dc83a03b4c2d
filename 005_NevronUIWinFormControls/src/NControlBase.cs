using System;
using System.ComponentModel;

using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base class for the controls that are drawn by a renderer using a palette.
	/// </summary>
	public abstract class NControlBase : Control, INRendererProvider, INPaletteProvider, INUpdateable
	{
		#region Fields
		// Members
		[NonSerialized]
		internal NControlRenderer	m_Renderer;
		#endregion
		#region Constructor & Destructor
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NControlBase()
		{
			#region Set tyle
			// Together these styles make all painting happen in OnPaint with double buffering and
			// a full repaint on resize.
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			#endregion
			// Starts at 1x1 so a new control is never zero-sized.
			Size = new Size(1,1);
			#region Set data
			m_Renderer = null;
			#endregion
		}
		/// <summary>
		/// Overrides to Dispose of the underlying Renderer.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if (m_Renderer != null)
					m_Renderer.Dispose();
			}
			base.Dispose (disposing);
		}
		/// <summary>
		/// Paints the underlying control and its children.
		/// </summary>
		/// <param name="g"></param>
		public virtual void PaintControl(Graphics g)
		{	
		}
		#endregion
		#region INPaletteProvider & INRendererProvider Methods & Properties
		/// <summary>
		/// Overrides INPaletteProvider's ApplyPalette method.
		/// </summary>
		/// <param name="palette"></param>
		[
		EditorBrowsable (EditorBrowsableState.Never),
		]
		public virtual void ApplyPalette(NPalette palette)
		{
			// A null palette skips the copy but still pushes the current palette to child controls
			// and repaints.
			if(palette != null)
				Palette.Copy (palette);
			
			NUIManager.UpdateChildControls(this,Palette);
			Invalidate(true);
		}
		/// <summary>
		/// Overrides INRendererProvider's Renderer property.
		/// </summary>
		public virtual NUIRenderer Renderer
		{
			// Returns m_Renderer, which the constructor sets to null, and the setter ignores
			// assignments.
			get
			{
				return m_Renderer;
			}
			set
			{
			}
		}
		/// <summary>
		/// Overrides INPaletteProvider's Palette property.
		/// </summary>
		[
		Category("Nevron.PaletteProvider"),
		Description("Gets or sets the NPalette used to render the control."),
		NRunTimeBrowsable(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public NPalette Palette
		{
			get
			{
				// With no renderer there is no palette, so PaletteInheritance and ApplyPalette
				// would then dereference null.
				if(Renderer == null) return null;
				return Renderer.m_Palette;
			}
			set
			{
				// Null is rejected even when no renderer exists and the assignment would be
				// ignored anyway.
				if (value == null)
					throw new ArgumentException("You may not assign null as Palette.");
				
				NUIRenderer renderer = Renderer;
				
				if(renderer == null) return;
				
				// The new palette takes the inheritance options of the one it replaces, so
				// replacing the palette leaves PaletteInheritance unchanged.
				value.m_Inheritance = renderer.m_Palette.m_Inheritance;
				renderer.m_Palette = value;
				Invalidate(true);
			}
		}
		/// <summary>
		/// Gets or sets a value which Palette value will be applied on a higher level Palette change.
		/// </summary>
		[
		Category("Nevron.PaletteProvider"),
		Description("Gets or sets a value which Palette value will be applied on a higher level Palette change."),
		DefaultValue(PaletteInheritance.All),
		]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return Palette.m_Inheritance;
			}
			set
			{
				Palette.m_Inheritance = value;
			}
		}
		/// <summary>
		/// Gets a value indicating whether the Palette Property should be serialized.
		/// </summary>
		/// <returns></returns>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			if(Renderer == null)
				return false;
			
			return Renderer.m_Palette.ShouldSerialize();
		}
		#endregion
		#region INUpdateable Members
		/// <summary>
		/// Overrides the INUpdateable.UpdateFrom method.
		/// </summary>
		/// <param name="from"></param>
		public virtual void UpdateFrom(object from)
		{
			// Throws for null as well, since null is not an NControlBase.
			if(!(from is NControlBase)) throw new ArgumentException("The object to update from should be a NControlBase!");

			NUISystem.CopyCloneableFields(from,this);
			NControlBase control = (NControlBase) from;
					
			NUISystem.CopyControlValues(control,this);

			// The palette is copied last, after the cloneable fields and control values.
			Palette.Copy(control.Palette);
		}

		#endregion
	}

}
