using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

using Nevron.Utility;
namespace Nevron.UI.WinForm.Controls
{
    /// <summary>
    /// The NDockBase class is a base class for designable dock capable controls.
    /// </summary>
    [ToolboxItem(false)]
    public class NDockBase : UserControl, INControlDock, INRendererProvider, INPaletteProvider
    {
        // Ctors
        public NDockBase()
        {
            // Full user painting with double buffering; the background comes from the renderer in
            // OnPaintBackground.
            this.SetStyle(ControlStyles.UserPaint, true);
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            // CreateRendererCore returns null here, so derived classes must override it; painting
            // and palette access dereference m_Renderer.
            m_Renderer = this.CreateRendererCore();
        }

        // Properties
		public Rectangle HotArea
		{
			// Screen rectangle of the control grown by m_HotAreaInflate on every side. It is empty
			// while the control has no parent.
			get
			{
				if (Parent == null)
					return Rectangle.Empty;
				Rectangle rect = Parent.RectangleToScreen(Bounds);
				rect.Inflate(m_HotAreaInflate, m_HotAreaInflate);
				return rect;
			}
		}
		public int HotAreaInflate
		{
			get
			{
				return m_HotAreaInflate;
			}
		}
        // Methods
		/// <summary>
		/// This method is implemented for the INControlDock interface. 
		/// </summary>
		public virtual bool CanAcceptControl(INDockingControl dockingControl)
		{
			return false;
		}
		/// <summary>
		/// This method is implemented for the INControlDock interface. 
		/// </summary>
		public virtual bool PerformDock(INDockingControl control)
		{
			return true;
		}
		/// <summary>
		/// This method is implemented for the INControlDock interface. 
		/// </summary>
		public virtual bool PerformUndock(INDockingControl control)
		{
			return true;
		}
        /// <summary>
        /// A null palette skips the copy but still pushes the current palette to child controls and
        /// repaints.
        /// </summary>
        public virtual void ApplyPalette(NPalette palette)
        {
            if (palette != null)
            {
                this.m_Renderer.m_Palette.Copy(palette);
            }
            NUIManager.UpdateChildControls((Control) this, this.Palette);
            this.Invalidate(true);
        }
		// Data
		internal int m_HotAreaInflate;
		
        // Attributes
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NPalette Palette
        {
            get
            {
                return this.m_Renderer.m_Palette;
            }
            // The new palette takes over the inheritance setting of the palette it replaces.
            set
            {
                if (value == null)
                {
                    throw new ArgumentException("You may not assign null as Palette.");
                }
                value.m_Inheritance = this.m_Renderer.m_Palette.m_Inheritance;
                this.m_Renderer.m_Palette = value;
                this.Invalidate(true);
            }
        }
        [NObfuscatorVisible(false)]
        private bool ShouldSerializePalette()
        {
            return this.m_Renderer.m_Palette.ShouldSerialize();
        }
        [Category("Nevron.PaletteProvider")]
        [Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
        [DefaultValue(PaletteInheritance.All)]
        public PaletteInheritance PaletteInheritance
        {
            get
            {
                return this.Palette.m_Inheritance;
            }
            set
            {
                this.Palette.m_Inheritance = value;
            }
        }

		// Overrides
		protected internal virtual NControlRenderer CreateRendererCore()
		{
			return null;
		}
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			this.m_Renderer.DrawParentBackground(e.Graphics);
		}
		/// <summary>
		/// m_bDisposed is set even when finalizing; the renderer is only disposed on an explicit
		/// dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			m_bDisposed = true;
			if (disposing)
				if (m_Renderer != null)
					m_Renderer.Dispose();
			base.Dispose(disposing);
		}
		/// <summary>
		/// Hides the Dock property overrides the default behaviour. 
		/// Note that DockStyle.None and DockStyle.Fill are not accepted.
		/// </summary>
		[Description("Gets or sets a value how the control is docked. Note that DockStyle.None and DockStyle.Fill are not accepted.")]
		[DefaultValue(DockStyle.Top)]
		public new DockStyle Dock
		{
			get
			{
				return base.Dock;
			}
			// None and Fill are silently ignored, so the control always stays docked to an edge.
			set
			{
				if (value == DockStyle.None || value == DockStyle.Fill)
					return;
				base.Dock = value;
			}
		}
		/// <summary>
		/// Hides the BackColor, because it is deign-time read-only property.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}
		/// <summary>
		/// Is used to serialize the value of the <B>BackColor</B> property.
		/// The BackColor property is design-time read-only property.    
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			return false;
		}
		/// <summary>
		/// Hides the ForeColor, because it is deign-time read-only property.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;
			}
		}
		/// <summary>
		/// Is used to serialize the value of the <B>ForeColor</B> property.
		/// The ForeColor property is design-time read-only property.    
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}
        [Description("Gets or sets the NUIRenderer used to render the control.")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Category("Nevron.RendererProvider")]
		[NRunTimeBrowsable(false)]
        public NUIRenderer Renderer
        {
            get
            {
                return this.m_Renderer;
            }
            // Only NToolbarDockRenderer is accepted. The new renderer takes a copy of the current
            // palette and its inheritance, then gets this control as its parent.
            set
            {
                if (!(value is NToolbarDockRenderer))
                {
                    throw new ArgumentException("You may assign a only valid NToolbarDockRenderer to a NToolbarDock!");
                }
                value.m_Palette.Copy(this.m_Renderer.m_Palette);
                value.m_Palette.m_Inheritance = this.m_Renderer.m_Palette.m_Inheritance;
                this.m_Renderer = value as NToolbarDockRenderer;
                this.m_Renderer.m_Parent = this;
                this.Invalidate(true);

            }
        }


		internal bool m_bDisposed;
		[NonSerialized]
		internal NControlRenderer m_Renderer;

	}
}
