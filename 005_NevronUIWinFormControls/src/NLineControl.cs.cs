using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This component is used to emulate a sunken line.
	/// </summary>
	[Designer(typeof(NLineControlDesigner))]
    [LicenseProvider(typeof(NUILicenseProvider))]
	[ToolboxBitmap(typeof(NLineControl), "Resources.ToolboxBitmaps.NLineControl.bmp")]
	public class NLineControl : Control, INPaletteProvider
	{
		#region Fields
		/// <summary>
		/// Holds the orientation of the control.
		/// </summary>
		internal Orientation m_Orientation;
		/// <summary>
		/// Holds the NStyle that will be used to Draw the control.
		/// </summary>
		internal NPalette m_Palette;
		#endregion
        
		#region Constructors & Destructor

		public NLineControl()
		{
			// Validate license
            LicenseManager.IsValid(this.GetType());
		
			// Not selectable
			SetStyle(ControlStyles.Selectable, false);

			// We do our own painting
			SetStyle(ControlStyles.UserPaint, true);

			// Support for redraw with the use of the Invalidate method
			SetStyle(ControlStyles.UserPaint | ControlStyles.DoubleBuffer | ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);

			// Normal selection
			TabStop = false;
			
			// Orientation must be set before any size is applied, since DefaultSize and
			// SetBoundsCore read it.
			m_Orientation = Orientation.Horizontal;

			m_Palette = new NUIPalette();
		}

		#endregion

		#region Event Overrides
		protected override Size DefaultSize
		{
			get
			{
				// Despite its name this is the line thickness in pixels.
				int orientation = 2;
			
				// Check orientation
				if (m_Orientation == Orientation.Horizontal)
					return new Size(100, orientation);
				else
					return new Size(orientation, 100);
			}
		}
		protected virtual void SetSize()
		{
			// Obtain the line thickness
			int orientation = 2;

			switch (m_Orientation)
			{
				case Orientation.Horizontal:
					Size = new Size(Width, orientation);
					break;
				case Orientation.Vertical:
					Size = new Size(orientation, Height);
					break;
			}
		}

		/// <summary>
		/// Every bounds change, including designer and docking layout, forces the thickness across
		/// the line to 2 pixels.
		/// </summary>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// Obtain the line thickness
			int orientation = 2;

			// Take action based on orientation
			switch (m_Orientation)
			{
				case Orientation.Horizontal:
					height = orientation;
					break;
				case Orientation.Vertical:
					width = orientation;
					break;
			}
			base.SetBoundsCore (x, y, width, height, specified);
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
            
			// Pen creation
			Pen penBorder = new Pen(m_Palette.m_ColorTable.m_BorderLight.Color);
			Rectangle rectDraw = this.ClientRectangle;

			// Check what kind of border style we need
            switch (m_Palette.m_Style3D)
			{
				// A dark line and a light line beside it give the sunken look; other 3D styles
				// draw nothing.
				case Style3D.Flat:
				case Style3D.Light3D:
					// Check orientation
					switch (m_Orientation)
					{
						case Orientation.Horizontal:
							penBorder.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
							g.DrawLine (penBorder, rectDraw.Left, rectDraw.Top, rectDraw.Right, rectDraw.Top);
							penBorder.Color = m_Palette.m_ColorTable.m_Control.LightLight;
							g.DrawLine (penBorder, rectDraw.Left, rectDraw.Top + 1, rectDraw.Right, rectDraw.Top + 1);
						break;

						case Orientation.Vertical:
							penBorder.Color = m_Palette.m_ColorTable.m_Control.DarkDark;
							g.DrawLine (penBorder, rectDraw.Left, rectDraw.Top, rectDraw.Left, rectDraw.Bottom);
							penBorder.Color = m_Palette.m_ColorTable.m_Control.LightLight;
							g.DrawLine (penBorder, rectDraw.Left + 1, rectDraw.Top, rectDraw.Left + 1, rectDraw.Bottom);
						break;
					}
					break;                
			}

			// Cleanup
			penBorder.Dispose();
		}

		protected override void Dispose(bool disposing)
		{
			// Let the base hadle it
			base.Dispose (disposing);
		}

		#endregion

		#region INPaletteProvider Members
		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		]
		public NPalette Palette
		{
			get
			{
				return m_Palette;
			}
			// Assignments are ignored; the palette can only change through ApplyPalette.
			set
			{
			}
		}

		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return m_Palette.m_Inheritance;
			}
			set
			{
			}
		}
        
		[ 
		EditorBrowsable(EditorBrowsableState.Never)
		]
		public void ApplyPalette(NPalette palette)
		{
			// Check for null
			if (palette != null)
				m_Palette.Copy(palette);

			// Redraw
			Invalidate(true);
		}
		#endregion
        
		#region Properties
		/// <summary>
		/// Gets or sets the orientation of the NLineControl.
		/// </summary>
		[
		Category("Nevron.LineControl"),
		Description("Gets or sets the orientation of the NLineControl."),
		DefaultValue(Orientation.Horizontal)
		]
		public Orientation Orientation
		{
			get
			{
				return m_Orientation;
			}
			set
			{
				// Check new value
				if (value == m_Orientation)
					return;

				// Set
				m_Orientation = value;
				
				// Set appropriate size
				SetSize ();
			}
		}
		#endregion
	}
}
