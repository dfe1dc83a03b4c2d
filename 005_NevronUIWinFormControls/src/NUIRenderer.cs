/*
 * Paints the visuals of WinForms controls through an abstract base renderer and a large set of
 * static drawing helpers. Each instance owns a palette and the pen, brush, symbol font, string
 * format and gradient blends built from it, and the instance fill methods paint rectangles with
 * the palette's gradient pairs. The static routines draw glyphs, 3D and elliptic borders,
 * grippers, size grips, images whose pixels are edited in place, GDI text and visual-style theme
 * parts. Most static routines recolour the shared SharedPen or SharedBrush before each use, so
 * callers share that state. The constructor must build the palette before the GDI objects, because
 * those read their colours from it, and palette changes are routed to the virtual Update.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;
using System.Drawing.Imaging;

using Nevron.Utility;
namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// NUIRenderer encapsulates the rendering logic for all Nevron native controls. 
	/// </summary>
	public abstract class NUIRenderer : IDisposable
	{
		#region Constructors
		/// <summary>
		/// Calls the virtual hooks from the base constructor, so a derived override runs before the
		/// derived constructor body. CreateGDIObjects reads m_Palette.m_ColorTable, which is why
		/// CreatePaletteCore must run first. The blend and string format are built before the
		/// license check, so the object is fully set up even if the check shows its screen.
		/// </summary>
		public NUIRenderer()
		{
			CreatePaletteCore();
			if(m_Palette != null)
				m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);

			CreateGDIObjects();
			
			InitStringFormat();
			InitBlend();

			TestLicense();
		}
		/// <summary>
		/// Builds the process-wide resources once, before the type is first used; none of them is
		/// released by Dispose.
		/// </summary>
		static NUIRenderer()
		{
			// initialize image attribute
			ImageAttributes = new ImageAttributes( );

			// init string format
			DefaultStringFormat = new StringFormat();
			DefaultStringFormat.Alignment = StringAlignment.Center;
			DefaultStringFormat.LineAlignment = StringAlignment.Center;
			// NoClip lets glyphs spill past the layout rectangle, NoWrap keeps the text on one
			// line, and MeasureTrailingSpaces makes trailing blanks count when the text is
			// measured.
			DefaultStringFormat.FormatFlags = StringFormatFlags.NoClip|StringFormatFlags.NoWrap|StringFormatFlags.MeasureTrailingSpaces;
			DefaultStringFormat.Trimming = StringTrimming.None;
			// Show draws the character after an ampersand underlined instead of printing the
			// ampersand.
			DefaultStringFormat.HotkeyPrefix = HotkeyPrefix.Show;

			// create the Half Tone memory bitmap
			InitializeHalfToneBrush();

			// create the shared resources
			SharedBrush = new SolidBrush(Color.Empty);
			// The Color.Empty start colour never matters: the static routines below set SharedPen
			// or SharedBrush Color themselves before they draw.
			SharedPen = new Pen(Color.Empty);

			// disabled color matrix
			float[][] arrColorMatrix = new float[][]
			{
                new float[] { 0.3f , 0.3f , 0.3f , 1f, 1f },
                new float[] { 0.1f , 0.1f , 0.1f , 1f, 1f },
                new float[] { 0.1f , 0.1f , 0.1f , 1f, 1f },
                new float[] { 0.3f , 0.3f , 0.3f , 1f , 1f },
                new float[] { 0.08f, 0.08f, 0.08f, 0, 1f },
                new float[] { 1 , 1 , 1 , 1 , 1 }
			};

			// The array has six rows, and the ColorMatrix takes it as given.
			DisabledColorMatrix = new ColorMatrix(arrColorMatrix);
			// Matrix33 is the alpha-to-alpha coefficient, so it is written after construction; the
			// output alpha becomes 0.6 times the input alpha, whatever the array held there.
			DisabledColorMatrix.Matrix33 = 0.6f;
		}
		~NUIRenderer()
		{
			// The finalizer passes false, so only the disposed flag is set and none of the managed
			// GDI+ objects, which may already have been finalized, is touched.
			Dispose (false);
		}
		/// <summary>
		/// Repeated calls do nothing once m_bDisposed is set. Only the per-instance palette, pen,
		/// brush, symbol font and string format are disposed; the blends and the static shared
		/// objects are left alone.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (m_bDisposed)
				return;
			
			if (disposing)
			{
				if (m_Palette != null)
					m_Palette.Dispose();
				if(m_Pen != null)
					m_Pen.Dispose();
				if(m_Brush != null)
					m_Brush.Dispose();
				if(m_fontSymbol != null)
					m_fontSymbol.Dispose();
				if(m_StringFormat != null)
					m_StringFormat.Dispose();
			}

			m_bDisposed = true;
		}
		public void Dispose()
		{
			Dispose(true);
			// Explicit disposal has already run the cleanup, so the finalizer is no longer needed.
			GC.SuppressFinalize(this);
		}
		#endregion

		#region Overrides
		protected virtual void OnPaletteChanged(NPalette Palette, PaletteChangeEventArgs e)
		{
			// Update is empty in the base, so a palette change has no effect unless a derived
			// renderer overrides it, for example to recolour m_Pen and m_Brush.
			Update();
		}
		/// <summary>
		/// A derived renderer overrides this to install its own palette type; it runs from the base
		/// constructor before any GDI object exists.
		/// </summary>
		protected virtual void CreatePaletteCore()
		{
			m_Palette = new NUIPalette();
		}
		protected virtual void CreateGDIObjects()
		{			
			// The pen starts in the control-text colour and the brush in the border colour. Both
			// are later recoloured by the drawing methods and by callers, such as
			// DrawInteractiveBorder and DrawArrow.
			m_Pen = new Pen(m_Palette.m_ColorTable.m_ControlText.Color);
			m_Brush = new SolidBrush(m_Palette.m_ColorTable.m_Border.Color);			
			// The symbol font is created at 8 points and exposed through SymbolFont; it is
			// disposed together with the renderer.
			m_fontSymbol = new Font("Marlett", 8.0f);
		}
		#endregion

		#region Rendering
		public virtual void FillDefault(Graphics g, Rectangle r, LinearGradientMode mode)
		{
			// LinearGradientBrush throws for a rectangle of zero width or height, so an empty area
			// returns before the brush is made.
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush(r, m_Palette.m_ColorTable.m_ControlLight.Color, m_Palette.m_ColorTable.m_ControlDark.Color, mode );
			// Only the two FillDefault overloads apply m_Blend: with positions 0, 0.7, 1 and
			// factors 0, 0.4, 1, the middle of the fill is still only 40% of the way toward the
			// dark colour. Hover, check and push fills blend linearly.
			brush.Blend = m_Blend;
			g.FillRectangle(brush, r);
			// A fresh brush is built and disposed on every call because its geometry depends on r.
			brush.Dispose();
		}
		public virtual void FillHover(Graphics g, Rectangle r, LinearGradientMode mode)
		{
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush(r, m_Palette.m_ColorTable.m_HighlightLight.Color, m_Palette.m_ColorTable.m_HighlightDark.Color, mode );
			g.FillRectangle(brush, r);
			brush.Dispose();
		}
		public virtual void FillCheck(Graphics g, Rectangle r, LinearGradientMode mode)
		{
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush
				(r, 
				m_Palette.m_ColorTable.m_CheckedLight.Color, 
				m_Palette.m_ColorTable.m_CheckedDark.Color, mode );
			g.FillRectangle(brush, r);
			brush.Dispose();
		}
		public virtual void FillPush(Graphics g, Rectangle r, LinearGradientMode mode)
		{
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush(r, m_Palette.m_ColorTable.m_PressedLight.Color, m_Palette.m_ColorTable.m_PressedDark.Color, mode );
			g.FillRectangle(brush, r);
			brush.Dispose();
		}
		
		/// <summary>
		/// This overload takes the gradient angle in degrees, measured clockwise from the x axis,
		/// instead of a fixed LinearGradientMode.
		/// </summary>
		public virtual void FillDefault(Graphics g, Rectangle r, float angle)
		{
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush(r, m_Palette.m_ColorTable.m_ControlLight.Color, m_Palette.m_ColorTable.m_ControlDark.Color, angle );
			brush.Blend = m_Blend;
			g.FillRectangle(brush, r);
			brush.Dispose();
		}
		public virtual void FillHover(Graphics g, Rectangle r, float angle)
		{
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush(r, m_Palette.m_ColorTable.m_HighlightLight.Color, m_Palette.m_ColorTable.m_HighlightDark.Color, angle );
			g.FillRectangle(brush, r);
			brush.Dispose();
		}
		public virtual void FillCheck(Graphics g, Rectangle r, float angle)
		{
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush
				(r, 
				m_Palette.m_ColorTable.m_CheckedLight.Color, 
				m_Palette.m_ColorTable.m_CheckedDark.Color, angle );
			g.FillRectangle(brush, r);
			brush.Dispose();

		}
		public virtual void FillPush(Graphics g, Rectangle r, float angle)
		{
			if(r.Width == 0 || r.Height == 0)
				return;
			LinearGradientBrush brush = new LinearGradientBrush(r, m_Palette.m_ColorTable.m_PressedLight.Color, m_Palette.m_ColorTable.m_PressedDark.Color, angle );
			g.FillRectangle(brush, r);
			brush.Dispose();
		}
		/// <summary>
		/// A hot control gets the full style. Otherwise the inner rings that the full style would
		/// have used are painted over in the back colour, and the reduced style from
		/// GetBorder3DFlat is drawn on the outer ring. Example for Sunken: ring -1 is cleared to
		/// back, then SunkenOuter is drawn on ring 0. m_Pen keeps the colour back afterwards.
		/// </summary>
		protected internal virtual void DrawInteractiveBorder(Graphics g, BorderStyle3D style, Rectangle r, Color back, Color baseColor, Color border, bool hot)
		{
			if(hot)
			{
				DrawBorder3D(g, r, style, baseColor, border);
				return;
			}
				
			BorderStyle3D skinBorderStyle = GetBorder3DFlat(style);
			
			switch(style)
			{
				case BorderStyle3D.Raised:
				case BorderStyle3D.Sunken:
				case BorderStyle3D.Etched:
				case BorderStyle3D.Bump:
					m_Pen.Color = back;
					// DrawRectangle covers Width+1 by Height+1 pixels, so inflating by -1 lands
					// exactly on the ring just inside the outer edge.
					r.Inflate(-1, -1);
					g.DrawRectangle(m_Pen, r);
					r.Inflate(1, 1);
					break;
				case BorderStyle3D.RaisedFrame:
					m_Pen.Color = back;
					// RaisedFrame uses four rings, 0 to -3; rings -3 and -2 are cleared here, and
					// the net inflate of -3+1+2 restores r for the Bump drawn on rings 0 and -1.
					r.Inflate(-3, -3);
					g.DrawRectangle(m_Pen, r);
					r.Inflate(1, 1);
					g.DrawRectangle(m_Pen, r);
					r.Inflate(2, 2);
				break;
			}
			
			switch(skinBorderStyle)
			{
				// Styles that reduce to Flat draw only a back-coloured outline on the outer ring;
				// None and other unmapped styles fall through to DrawBorder3D, which draws nothing
				// for them.
				case BorderStyle3D.Flat:
					m_Pen.Color = back;
					g.DrawRectangle(m_Pen, r);
					return;
			}
           				
			DrawBorder3D(g, r, skinBorderStyle, baseColor, border);
		}
		public virtual void DrawFocusRect(Graphics g, Rectangle r, Color c)
		{
			// m_Pen is shared by every drawing method of this instance, so the dash style is put
			// back to Solid afterwards; the colour stays c.
			m_Pen.DashStyle = DashStyle.Dot;
			m_Pen.Color = c;
			g.DrawRectangle(m_Pen, r);
			m_Pen.DashStyle = DashStyle.Solid;
		}
		#endregion

		#region About / License
		internal void TestLicense()
		{
			// Both flags are static, so the permission is requested once per process. The second
			// flag stops a nested request while the screen is up, for instance when showing it
			// constructs another renderer.
			if ( s_bLicenseRequested || s_bShowingNagScreen )
				return;

			NProduct license = NLicenseManager.Instance.UserInterface;
			license.RequestTypeInstantiationPermission( typeof(NUIRenderer) , Nevron.Utility.PlatformType.DotNet , EditionType.Enterprise );
			s_bLicenseRequested = true;
			// A licensed product, or one running in dependent licensed mode, returns here; only
			// the evaluation case goes on to show the screen.
			if ( !license.EvaluationMode || license.DependentLicensedMode )
				return;
			NUIRenderer.s_bShowingNagScreen = true;

			// ask Nevron UI to show a Nag screen
			NUIManager.ShowNagScreen( "You are using an evaluation version of Nevron UI for .NET" );

			// The flag is cleared only after ShowNagScreen returns, so renderers created while it
			// runs skip the check.
			s_bShowingNagScreen = false;
		}
		#endregion

		#region Static rendering routines
		/// <summary>
		/// Draws two diagonals one pixel per column, each step as a two-pixel horizontal segment
		/// for weight. For bounds (0,0,8,8) the first runs (0,0) to (7,7) and the second (0,7) to
		/// (7,0). y moves with x whatever the height, so non-square bounds give 45-degree lines
		/// that stop at the right edge.
		/// </summary>
		public static void DrawX(Graphics g, Rectangle bounds, Color c)
		{
			Pen p = new Pen(c);
			int x = bounds.Left;
			int y = bounds.Top;

			for(;x < bounds.Right;x ++, y ++)
				g.DrawLine(p, x, y, x + 1, y);

			x = bounds.Left;
			y = bounds.Bottom - 1;

			for(;x < bounds.Right;x ++, y --)
				g.DrawLine(p, x, y, x + 1, y);

			p.Dispose();
		}
		public static void DrawMaximize(Graphics g, Rectangle bounds, Color c)
		{
			SharedPen.Color = c;
			// DrawRectangle paints Width+1 by Height+1 pixels, so shrinking by one keeps the
			// outline inside bounds.
			bounds.Width -= 1;
			bounds.Height -= 1;

			g.DrawRectangle(SharedPen, bounds);
			// A second line under the top edge thickens it into a two-pixel title bar.
			g.DrawLine(SharedPen, bounds.Left + 1, bounds.Top + 1, bounds.Right - 1, bounds.Top + 1);
		}
		public static void DrawRestore(Graphics g, Rectangle bounds, Color c)
		{
			SharedPen.Color = c;
			bounds.Width -= 1;
			bounds.Height -= 1;
			// The front window sits at the bottom-left, 3 pixels lower and 3 narrower than bounds.
			// For bounds (0,0,10,10): after shrinking, 9x9, the front window is (0,3,6,6), and the
			// back window is sketched by its thick top from x=2 to 8 at y=0 and 1, a right edge at
			// x=8 and a stub at y=6.
			Rectangle intersect = new Rectangle(bounds.Left, bounds.Top + 3, bounds.Width - 3, bounds.Height - 3);

			g.DrawRectangle(SharedPen, intersect);
			g.DrawLine(SharedPen, intersect.Left, intersect.Top + 1, intersect.Right, intersect.Top + 1);											
			g.DrawLine(SharedPen, intersect.Left + 2, intersect.Top, intersect.Left + 2, bounds.Top);
			g.DrawLine(SharedPen, intersect.Left + 2, bounds.Top, bounds.Right - 1, bounds.Top);
			g.DrawLine(SharedPen, intersect.Left + 2, bounds.Top + 1, bounds.Right - 1, bounds.Top + 1);

			g.DrawLine(SharedPen, bounds.Right - 1, bounds.Top + 2, bounds.Right - 1, bounds.Bottom - 3);
			g.DrawLine(SharedPen, bounds.Right - 3, bounds.Bottom - 3, bounds.Right - 1, bounds.Bottom - 3);
		}
		public static void DrawPin(Graphics g, Rectangle bounds, Color c, Direction dir)
		{
			SharedPen.Color = c;

			int left = bounds.Left;
			int top = bounds.Top;
			int width = bounds.Width;
			int height = bounds.Height;

			// An even width or height is made odd by moving in one pixel, so the pin has a true
			// centre column and row. Example: width 10 becomes 9 starting at left+1, with right =
			// left+8.
			if((width%2) == 0)
			{
				left++;
				width--;
			}

			if((height%2) == 0)
			{
				top++;
				height--;
			}

			int right = left + width - 1;
			int bottom = top + height - 1;

			// Only Bottom and Left are drawn; any other direction leaves the area untouched.
			switch(dir)
			{
				case Direction.Bottom:
					// The head takes the top half plus one row; for height 9 it spans 5 rows, and
					// the needle then runs from the crossbar at top+5 down to bottom at the centre
					// column.
					int bHeight = height/2 +1;

					Rectangle rBottom = new Rectangle(left + 1, top, width - 3, bHeight);

					g.DrawRectangle(SharedPen, rBottom);
					// This second vertical line thickens the head's right side to two pixels.
					g.DrawLine(SharedPen, rBottom.Right -1, rBottom.Top, rBottom.Right - 1, rBottom.Bottom);
					g.DrawLine(SharedPen, left, rBottom.Bottom, right, rBottom.Bottom);
					g.DrawLine(SharedPen, left + width/2, rBottom.Bottom, left + width/2, bottom);

					break;
				
				case Direction.Left:
					// For width 9, lRight is 3, so the head starts at left+3, and the needle runs
					// along the middle row from left to the vertical crossbar at the head's left
					// edge.
					int lRight = width/2 - 1;

					Rectangle rLeft = new Rectangle(left + lRight, top + 1, width - lRight - 1, height - 3);

					g.DrawRectangle(SharedPen, rLeft);
					g.DrawLine(SharedPen, rLeft.Left, rLeft.Bottom - 1, rLeft.Right, rLeft.Bottom - 1);
					g.DrawLine(SharedPen, rLeft.Left, top, rLeft.Left, bottom);
					g.DrawLine(SharedPen, left, top + height/2, rLeft.Left, top + height/2);

					break;
			}
		}
		/// <summary>
		/// Draws a filled arrow (a triangle) centred in bounds and pointing in the direction; its height is a
		/// quarter of the smaller side of bounds plus one, at least two pixels.
		/// </summary>
		public static void DrawArrow(Graphics g, Rectangle bounds, Direction dir, Color c)
		{
			SharedBrush.Color = c;
			FillArrow(g, SharedBrush, bounds, dir);
		}
		/// <summary>
		/// Draws the arrow with the renderer's brush, whose colour the caller has set.
		/// </summary>
		public void DrawArrow(Graphics g, Rectangle bounds, Direction dir)
		{
			// m_Brush keeps whatever colour was last set on it, by the caller or elsewhere.
			FillArrow(g, m_Brush, bounds, dir);
		}
		private static void FillArrow(Graphics g, Brush brush, Rectangle bounds, Direction dir)
		{
			// The arrow size comes from the smaller side and is at least 2. For bounds 16x16: h =
			// 16/4+1 = 5 and the centre is (8,8), so an upward arrow has its base at y = 8+2 = 10
			// from x=3 to 13 and its apex at (8,5). For bounds 0x0, h is 1 by the division and
			// becomes 2 through the Max.
			int h = Math.Max(2, Math.Min(bounds.Width, bounds.Height) / 4 + 1);
			int cx = bounds.Left + bounds.Width / 2;
			int cy = bounds.Top + bounds.Height / 2;
			Point[] points;

			switch(dir)
			{
				case Direction.Top:
					points = new Point[] { new Point(cx - h, cy + h / 2), new Point(cx + h, cy + h / 2), new Point(cx, cy - h / 2 - 1) };
					break;
				case Direction.Bottom:
					points = new Point[] { new Point(cx - h, cy - h / 2), new Point(cx + h, cy - h / 2), new Point(cx, cy + h / 2 + 1) };
					break;
				case Direction.Left:
					points = new Point[] { new Point(cx + h / 2, cy - h), new Point(cx + h / 2, cy + h), new Point(cx - h / 2 - 1, cy) };
					break;
				case Direction.Right:
					points = new Point[] { new Point(cx - h / 2, cy - h), new Point(cx - h / 2, cy + h), new Point(cx + h / 2 + 1, cy) };
					break;
				// Any direction other than the four edges draws nothing.
				default:
					return;
			}

			g.FillPolygon(brush, points);
		}
		/// <summary>
		/// The rectangle is treated inclusively, with lines on r.Right and r.Bottom, matching
		/// DrawRectangle, so each ring occupies Width+1 by Height+1 pixels. Raised styles light the
		/// left and top edges and shade the right and bottom; sunken styles swap them. Compound
		/// styles recurse: Raised is RaisedOuter plus RaisedInner one pixel in, Etched is
		/// SunkenOuter plus RaisedInner, Bump is RaisedOuter plus SunkenInner, and RaisedFrame is
		/// Raised plus Sunken two pixels in, giving four rings.
		/// </summary>
		public static void DrawBorder3D(Graphics g, Rectangle r, BorderStyle3D style, Color baseColor, Color border)
		{
			Color light = NColorHelper.Light(baseColor);
			Color lightLight = NColorHelper.LightLight(baseColor);

			Color dark = NColorHelper.Dark(baseColor);
			Color darkDark = NColorHelper.DarkDark(baseColor);

			switch(style)
			{
				// None and any style not listed below draw nothing.
				default:
					break;
				case BorderStyle3D.Default:
				case BorderStyle3D.Flat:
					// Color.Empty as border means "no explicit border", so the outline falls back
					// to baseColor.
					SharedPen.Color = (border == Color.Empty) ? baseColor : border;
					g.DrawRectangle(SharedPen, r);
					break;
				case BorderStyle3D.RaisedInner:
					SharedPen.Color = light;
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Left, r.Top);
					g.DrawLine(SharedPen, r.Left, r.Top, r.Right, r.Top);
					SharedPen.Color = dark;
					g.DrawLine(SharedPen, r.Right, r.Top, r.Right, r.Bottom);
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Right, r.Bottom);
					break;
				case BorderStyle3D.RaisedOuter:
					SharedPen.Color = lightLight;
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Left, r.Top);
					g.DrawLine(SharedPen, r.Left, r.Top, r.Right, r.Top);
					SharedPen.Color = darkDark;
					g.DrawLine(SharedPen, r.Right, r.Top, r.Right, r.Bottom);
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Right, r.Bottom);
					break;
				case BorderStyle3D.Raised:
					DrawBorder3D(g, r, BorderStyle3D.RaisedOuter, baseColor, border);
					// r is a copy of the caller's struct, so inflating it here changes only the
					// next ring, not the caller's rectangle.
					r.Inflate(-1, -1);
					DrawBorder3D(g, r, BorderStyle3D.RaisedInner, baseColor, border);
					break;
				case BorderStyle3D.SunkenInner:
					SharedPen.Color = darkDark;
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Left, r.Top);
					g.DrawLine(SharedPen, r.Left, r.Top, r.Right, r.Top);
					SharedPen.Color = light;
					g.DrawLine(SharedPen, r.Right, r.Top, r.Right, r.Bottom);
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Right, r.Bottom);
					break;
				case BorderStyle3D.SunkenOuter:
					SharedPen.Color = dark;
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Left, r.Top);
					g.DrawLine(SharedPen, r.Left, r.Top, r.Right, r.Top);
					SharedPen.Color = lightLight;
					g.DrawLine(SharedPen, r.Right, r.Top, r.Right, r.Bottom);
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Right, r.Bottom);
					break;
				case BorderStyle3D.Sunken:
					DrawBorder3D(g, r, BorderStyle3D.SunkenOuter, baseColor, border);
					r.Inflate(-1, -1);
					DrawBorder3D(g, r, BorderStyle3D.SunkenInner, baseColor, border);
					break;
				case BorderStyle3D.Etched:
					DrawBorder3D(g, r, BorderStyle3D.SunkenOuter, baseColor, border);
					r.Inflate(-1, -1);
					DrawBorder3D(g, r, BorderStyle3D.RaisedInner, baseColor, border);
					break;
				case BorderStyle3D.Bump:
					DrawBorder3D(g, r, BorderStyle3D.RaisedOuter, baseColor, border);
					r.Inflate(-1, -1);
					DrawBorder3D(g, r, BorderStyle3D.SunkenInner, baseColor, border);
					break;
				case BorderStyle3D.RaisedFrame:
					DrawBorder3D(g, r, BorderStyle3D.Raised, baseColor, border);
					r.Inflate(-2, -2);
					DrawBorder3D(g, r, BorderStyle3D.Sunken, baseColor, border);
					break;
				// The soft styles use the two colours as given: border for the lit edges, baseColor for the shaded ones.
				case BorderStyle3D.SoftRaisedOuter:
				case BorderStyle3D.SoftBumpUp:
					SharedPen.Color = border;
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Left, r.Top);
					g.DrawLine(SharedPen, r.Left, r.Top, r.Right, r.Top);
					SharedPen.Color = baseColor;
					g.DrawLine(SharedPen, r.Right, r.Top, r.Right, r.Bottom);
					g.DrawLine(SharedPen, r.Left, r.Bottom, r.Right, r.Bottom);
					// SoftBumpUp recurses one pixel in with the two colours swapped, so the inner
					// ring is lit where the outer is shaded, which gives a ridge.
					if (style == BorderStyle3D.SoftBumpUp)
					{
						r.Inflate(-1, -1);
						DrawBorder3D(g, r, BorderStyle3D.SoftRaisedOuter, border, baseColor);
					}
					break;
			}
		}
		/// <summary>
		/// Only Flat and SunkenOuter are drawn; other styles draw nothing, though the smoothing
		/// mode is still set and restored. The colours come from ControlPaint here, not
		/// NColorHelper as in DrawBorder3D.
		/// </summary>
		public static void DrawEllipseBorder3D(Graphics g, Rectangle r, BorderStyle3D style, Color baseColor, Color border)
		{
			Color lightLight = ControlPaint.LightLight(baseColor);
			Color darkDark = ControlPaint.DarkDark(baseColor);
			
			SmoothingMode oldMode = g.SmoothingMode;

			g.SmoothingMode = SmoothingMode.AntiAlias;

			switch(style)
			{
				case BorderStyle3D.Flat:
					SharedPen.Color = (border == Color.Empty) ? baseColor : border;
					g.DrawEllipse(SharedPen, r);
					break;
				case BorderStyle3D.SunkenOuter:
					SharedPen.Color = darkDark;
                    // Angles run clockwise from the x axis, so the arc from 135 sweeping 180
                    // covers the left and top of the ellipse in the dark colour, and the one from
                    // -45 covers the right and bottom in the light one.
                    g.DrawArc(SharedPen, r, 135, 180);
					SharedPen.Color = lightLight;
                    g.DrawArc(SharedPen, r, -45, 180);
					break;
			}

			g.SmoothingMode = oldMode;
		}

		/// <summary>
		/// Draws a tick with two-pixel vertical strokes: down-right from the middle of the left
		/// edge, then up-right. For r=(0,0,10,10) the first stroke covers x 0 to 3 at y 5 to 8; y
		/// then steps back to 8, and the second stroke rises from (4,8) to (10,2), stopping once x
		/// passes Right.
		/// </summary>
		public static void DrawCheckGlyph(Graphics g, Rectangle r, Color c)
		{
			SharedPen.Color = c;
			RectangleF rf = r;

			// draw the first line
			float fPosX = rf.Left;
			float fPosY = rf.Top + rf.Height/2;

			for(;fPosY < rf.Bottom - 1;fPosY += 1)
			{
				g.DrawLine(SharedPen, fPosX, fPosY, fPosX, fPosY + 1);				
				fPosX += 1f;
			}

			// The first loop leaves fPosY one row past its last stroke, so the rising stroke
			// starts on the same row the falling one ended on.
			fPosY -= 1;

			for(;fPosY > rf.Top + 1f && fPosX <= rf.Right;fPosX += 1f, fPosY -= 1f)
			{
				g.DrawLine(SharedPen, fPosX, fPosY, fPosX, fPosY - 1);
			}
		}        
		/// <summary>
		/// Same as the instance FillHover, but takes its colours from any palette, so it works
		/// without a renderer instance.
		/// </summary>
		public static void FillHover(Graphics g, NPalette palette, Rectangle bounds, float angle)
		{
			if(bounds.Width == 0 || bounds.Height == 0)
				return;
			LinearGradientBrush b = new LinearGradientBrush(bounds, palette.m_ColorTable.m_HighlightLight.Color, palette.m_ColorTable.m_HighlightDark.Color,angle);
			g.FillRectangle(b, bounds);
			b.Dispose();
		}
		public static void DrawSizeGrip(Graphics g, Rectangle bounds, Color back, GripperStyle style)
		{
			// Automatic is treated as DotsSunken; an unknown style draws nothing.
			if(style == GripperStyle.Automatic)
				style =  GripperStyle.DotsSunken;

			// The plain Lines and Dots styles go to the one-colour overloads, and the Raised and
			// Sunken variants choose which of the light and dark colours comes first.
			switch(style)
			{
				default:
					return;
				case GripperStyle.Lines:
					DrawSizeGripLines(g, bounds, back);
					break;
				case GripperStyle.LinesRaised:
					DrawSizeGripLines(g, bounds, back, true);
					break;
				case GripperStyle.LinesSunken:
					DrawSizeGripLines(g, bounds, back, false);
					break;
				case GripperStyle.Dots:
					DrawSizeGripDots(g, bounds, back);
					break;
				case GripperStyle.DotsRaised:
					DrawSizeGripDots(g, bounds, back, true);
					break;
				case GripperStyle.DotsSunken:
					DrawSizeGripDots(g, bounds, back, false);
					break;
			}
		}	
		/// <summary>
		/// Orientation only affects the line styles; both dot styles ignore it.
		/// </summary>
		public static void DrawGripper(Graphics g, Rectangle bounds, Color back, GripperStyle style, Orientation orientation)
		{
			if(style == GripperStyle.Automatic)
				style =  GripperStyle.DotsSunken;

			switch(style)
			{
                default:
                    return;
                case GripperStyle.Lines:
                    DrawGripperLines(g, bounds, back, orientation);
                    break;
                case GripperStyle.LinesRaised:
                    DrawGripperLines(g, bounds, back, orientation, true);
                    break;
                case GripperStyle.LinesSunken:
                    DrawGripperLines(g, bounds, back, orientation, false);
                    break;
                case GripperStyle.Dots:
                    DrawGripperDots(g, bounds, back);
                    break;
                case GripperStyle.DotsRaised:
                    DrawGripperDots(g, bounds, back, true);
                    break;
                case GripperStyle.DotsSunken:
                    DrawGripperDots(g, bounds, back, false);
                    break;
			}
		}
		public static void DrawImage(Graphics g, Image img, Rectangle r, bool disabled, bool fade)
		{
			Bitmap bitmap;
			if(disabled)
			{
				// The image is copied, so the grayscale and alpha passes never change the caller's
				// image.
				bitmap = new Bitmap(img);
				ToGrayScale(bitmap, 4); // white only greater than 3 ( not lighter than 3/4 )
				// ApplyAlpha with 0.5 turns alpha 255 into 255*127/255 = 127, because 0.5*255
				// truncates to 127.
				ApplyAlpha(bitmap, 0.5f);
				g.DrawImage(bitmap, r);
				bitmap.Dispose();
			}
			else if (fade)
			{
				bitmap = new Bitmap(img);
				ApplyAlpha(bitmap, 0.65F);
				g.DrawImage(bitmap, r, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel);
				bitmap.Dispose();
			}
			else
			{
				// With neither flag, the image is drawn directly with no copy.
				g.DrawImage(img, r);
			}
		}
		public static void DrawImage(Graphics g, NDrawImageInfo info)
		{
			// validate
			if(info.img == null || info.rDrawRect == Rectangle.Empty)
				return;

			// init source rect
			Rectangle rSourceRect = new Rectangle(0, 0, info.img.Width, info.img.Height);
			if(info.rSourceRect != Rectangle.Empty)
				rSourceRect = info.rSourceRect;

			Rectangle destRect = Rectangle.Empty;			

			// The clip is changed below, so the graphics state is saved here and restored at the
			// end; without that the caller would keep the clip.
			GraphicsState graphicsState = g.Save();

			// set the clip
			g.SetClip(info.rDrawRect);
			
			// clone the image to allow
			Bitmap bitmap = new Bitmap(info.img);

			// apply alpha
            if (info.fAlpha < 1F)
            {
                // An alpha of 1 or more skips the pass, so full opacity costs no pixel loop.
                ApplyAlpha(bitmap, info.fAlpha);
            }

			// convert to gray scale
			if(info.bGrayScale)
				ToGrayScale(bitmap, 3);
						
			// Normal draws at natural size from the top-left of rDrawRect and relies on the clip
			// to cut the rest; Stretch scales the source into rDrawRect; Tile uses the whole
			// bitmap and ignores rSourceRect. Any other mode draws nothing.
			switch(info.mode)
			{
				case ImageDrawMode.Normal:
					destRect = new Rectangle(info.rDrawRect.X, info.rDrawRect.Y, info.img.Width, info.img.Height);
					g.DrawImage(bitmap, destRect, rSourceRect, GraphicsUnit.Pixel);
					break;
				case ImageDrawMode.Stretch:
					g.DrawImage(bitmap, info.rDrawRect, rSourceRect, GraphicsUnit.Pixel);
					break;
				case ImageDrawMode.Tile:
					TextureBrush b = new TextureBrush(bitmap, WrapMode.Tile);
					Matrix transform = b.Transform;
					// Without this translation the tile grid would be anchored at the graphics
					// origin, so a draw rect at (5,5) would start in the middle of a tile.
					transform.Translate(info.rDrawRect.X, info.rDrawRect.Y);
					b.Transform = transform;
					g.FillRectangle(b, info.rDrawRect);
					b.Dispose();
					break;
			}

			bitmap.Dispose();

			g.Restore(graphicsState);
		}
		
		public static void DrawThemeBackground(IntPtr hwnd, string className, Graphics g, int part, int state, Rectangle r)
		{
			try
			{
                // Both the open and the close happen inside this call, for one part. The Rectangle
                // is turned into a RECT whose right and bottom lie one past the last pixel. Any
                // exception is swallowed and nothing is drawn.
                IntPtr hTheme = NUxTheme.OpenThemeData(IntPtr.Zero, className);
				// Between GetHdc and ReleaseHdc the Graphics must not be used for GDI+ drawing, so
				// all theme calls sit in between.
				IntPtr hdc = g.GetHdc();
                NWin32.RECT rc = new NWin32.RECT();
                rc.left = r.Left;
                rc.top = r.Top;
                rc.bottom = rc.top + r.Height;
                rc.right = rc.left + r.Width;

                // draw the body
                NUxTheme.DrawThemeBackground(hTheme, hdc, part, state, ref rc, IntPtr.Zero);

                NUxTheme.CloseThemeData(hTheme);
				g.ReleaseHdc(hdc);
			}
			catch{}
		}

        /// <summary>
        /// The caller owns the theme handle, opening and closing it, and no exception is caught
        /// here.
        /// </summary>
        public static void DrawThemeBackground(IntPtr hTheme, Graphics g, int part, int state, Rectangle r)
        {
            IntPtr hdc = g.GetHdc();
            NWin32.RECT rc = new NWin32.RECT();
            rc.left = r.Left;
            rc.top = r.Top;
            rc.bottom = rc.top + r.Height;
            rc.right = rc.left + r.Width;

            // draw the body
            NUxTheme.DrawThemeBackground(hTheme, hdc, part, state, ref rc, IntPtr.Zero);
            
            g.ReleaseHdc(hdc);
        }

		/// <summary>
		/// Asks the theme to paint the parent's background behind the given window into the
		/// rectangle; any failure is swallowed.
		/// </summary>
		public static void DrawThemeParentBackground(IntPtr hwnd, Graphics g, Rectangle r)
		{
			try
			{
				IntPtr hdc = g.GetHdc();
                NWin32.RECT rc = new NWin32.RECT();
                rc.left = r.Left;
                rc.top = r.Top;
                rc.bottom = rc.top + r.Height;
                rc.right = rc.left + r.Width;

                // draw the body
                NUxTheme.DrawThemeParentBackground(hwnd, hdc, ref rc);
				
				g.ReleaseHdc(hdc);
			}
			catch{}
		}
		
		public static void DrawThemeText(Color c, Font font, string className, Graphics g, int part, int state, string text, int flags, bool grayed, Rectangle r)
		{
			try
			{
                IntPtr hTheme = NUxTheme.OpenThemeData(IntPtr.Zero, className);
				IntPtr hdc = g.GetHdc();
                NWin32.RECT rc = new NWin32.RECT();
                // ToHfont creates a new GDI font that this code owns, so it is selected back out
                // and deleted after drawing.
                IntPtr hFont = font.ToHfont();
                IntPtr hFont_old = NGdi32.SelectObject(hdc, hFont);

                rc.left = r.Left;
                rc.top = r.Top; 
                rc.bottom = rc.top + r.Height;
                rc.right = rc.left + r.Width;
                int grey = grayed ? 1 : 0;

                // draw the body
                NUxTheme.DrawThemeText(hTheme, hdc, part, state, text, -1, flags, grey, ref rc);

                NGdi32.SelectObject(hdc, hFont_old);
                NGdi32.DeleteObject(hFont);

                NUxTheme.CloseThemeData(hTheme);
				g.ReleaseHdc(hdc);
			}
			catch{}
		}
		/// <summary>
		/// Returns Size.Empty if any step throws, so callers cannot tell a failure from a part that
		/// truly has no size.
		/// </summary>
		public static Size GetThemePartSize(IntPtr hwnd, Graphics g, string className, int part, int state)
		{
			try
			{
                IntPtr hTheme = NUxTheme.OpenThemeData(hwnd, className);
				IntPtr hdc = g.GetHdc();
                NWin32.RECT rc = new NWin32.RECT();
                NWin32.SIZE size = new NWin32.SIZE();

                NUxTheme.GetThemePartSize(hTheme, hdc, part, state, ref rc, 1, ref size);

                NUxTheme.CloseThemeData(hTheme);
				g.ReleaseHdc(hdc);

				return new Size(size.cx, size.cy);
			}
			catch
			{
				return Size.Empty;
			}
		}
		public static Color GetThemeColor(IntPtr hwnd, string className, int part, int state, int propID)
		{
			IntPtr handle = NUxTheme.OpenThemeData(hwnd, className);
			int color = 0;
			// The theme returns a Win32 COLORREF, which FromWin32 turns into a Color; nothing is
			// caught here.
			NUxTheme.GetThemeColor(handle, part, state, propID, out color);
			NUxTheme.CloseThemeData(handle);
			return ColorTranslator.FromWin32(color);
		}

        /// <summary>
        /// Fakes transparency for a child control by copying the matching area of the parent's
        /// painted client image. The parent renders itself into an off-screen bitmap the size of
        /// its client area, and the child's area is copied into g. Null controls throw.
        /// </summary>
        public static void DrawTransparentBackground(Graphics g, Control parent, Control child, Rectangle clip)
        {
            if (parent == null || child == null)
                throw new ArgumentException("Parent and child should be valid controls.");

            Rectangle parentRect = parent.ClientRectangle;
            Rectangle childRect = child.ClientRectangle;

            IntPtr parentDC, childDC, bitmap, source;

            // get parent dc
            parentDC = NUser32.GetDC(parent.Handle);

            // create child dc
            childDC = NGdi32.CreateCompatibleDC(parentDC);

            // create attached bitmap
            bitmap = NGdi32.CreateCompatibleBitmap(parentDC, parentRect.Width, parentRect.Height);

            // select bitmap into child dc
            source = NGdi32.SelectObject(childDC, bitmap);

            // paint the parent (WM_PRINT, PRF_CLIENT)
            NUser32.SendMessage(parent.Handle, 0x0317, (int)childDC, 4);

            // FromHbitmap makes a GDI+ copy, so the GDI bitmap can still be deleted below.
            Bitmap parentBitmap = Bitmap.FromHbitmap(bitmap);

            if (clip == Rectangle.Empty)
            {
                // With no clip, the source origin is child.Bounds.Location, which is the child's
                // position in the parent's client coordinates.
                g.DrawImage(parentBitmap,
                    new Rectangle(0, 0, childRect.Width, childRect.Height),
                    child.Bounds.Left,
                    child.Bounds.Top,
                    child.ClientRectangle.Width,
                    child.ClientRectangle.Height, GraphicsUnit.Pixel);
            }
            else
            {
                // first offset the clip in the parent
                Rectangle r = child.RectangleToScreen(clip);
                // The clip is in child client coordinates, so it goes through screen coordinates
                // into parent client ones. Example: a child at (20,10) with no border and clip
                // (5,5,30,10) reads the parent at (25,15).
                r = parent.RectangleToClient(r);

                g.DrawImage(parentBitmap,
                    new Rectangle(clip.Left, clip.Top, clip.Width, clip.Height),
                    r.Left,
                    r.Top,
                    r.Width,
                    r.Height, GraphicsUnit.Pixel);
            }

            parentBitmap.Dispose();

            // The original object is selected back before the bitmap is deleted, because GDI will
            // not delete a bitmap that is still selected into a DC.
            NGdi32.SelectObject(childDC, source);
            NGdi32.DeleteObject(bitmap);
            NGdi32.DeleteDC(childDC);

            NUser32.ReleaseDC(parent.Handle, parentDC);
        }
        
        
		/// <summary>
		/// Measures with GDI+ character ranges. Every ampersand is stripped first, so "&amp;File"
		/// measures as "File". The 10000-square layout makes wrapping bounds irrelevant. The
		/// caller's format has its measurable ranges replaced. Example: bounds of 37.2 by 14.6
		/// become 38.2 by 15.6, then 39 by 16 after Ceiling.
		/// </summary>
		public static Size MeasureText(Graphics g, string text, Font f, StringFormat format)
		{
			if(text == null || text.Length == 0)
				return Size.Empty;

			text = text.Replace("&", "");
			const int offset = 1;
			RectangleF rect = new RectangleF(0, 0, 10000, 10000);

			CharacterRange[] ranges = {new CharacterRange(0, text.Length)};
			Region[] regions = new Region[1];
			format.SetMeasurableCharacterRanges(ranges);
			regions = g.MeasureCharacterRanges(text, f, rect, format);

			rect = regions[0].GetBounds(g);

			SizeF resSize = new SizeF(rect.Width + offset, rect.Height + offset);

			return Size.Ceiling(resSize);
		}
		/// <summary>
		/// Adding DT_CALCRECT makes DrawText compute the text box into rc instead of drawing; the
		/// result grows by 2 in each direction, so a measured width of 40 returns 42. Ampersands
		/// are stripped as in the other overload.
		/// </summary>
		public static Size MeasureText(Graphics g, Rectangle r, string text, Font f, int flags)
		{
			if(text == null || text.Length == 0)
				return Size.Empty;
			
			text = text.Replace("&", "");
			IntPtr hdc = g.GetHdc();
			IntPtr hFont = f.ToHfont();
			const int offset = 2;

			NWin32.RECT rc = new NWin32.RECT();
			rc.left = r.Left;
			rc.right = r.Right;
			rc.top = r.Top;
            rc.bottom = r.Bottom;

			IntPtr prevFont = NGdi32.SelectObject(hdc, hFont);

			flags |= NUser32.DT_CALCRECT;

			NUser32.DrawText(hdc, text, text.Length, ref rc, flags);

			NGdi32.SelectObject(hdc, prevFont);
			NGdi32.DeleteObject(hFont);
			g.ReleaseHdc(hdc);
			return new Size(rc.right - rc.left + offset, rc.bottom - rc.top + offset);
		}
		/// <summary>
		/// Draws with GDI DrawText, so flags decide alignment, wrapping and prefix handling. The
		/// colour loses its alpha, because RGB takes only R, G and B.
		/// </summary>
		public static void DrawText(Graphics g, Font f, Rectangle r, string text, Color c, int flags)
		{
			// initialiaze
			IntPtr hdc = g.GetHdc();
			IntPtr hFont = f.ToHfont();

			NWin32.RECT rc = new NWin32.RECT();
			rc.left = r.Left;
			rc.top = r.Top;
			rc.right = rc.left + r.Width;
			rc.bottom = rc.top + r.Height;

			IntPtr oldFont = NGdi32.SelectObject(hdc, hFont);
			int bkMode = NGdi32.SetBkMode(hdc, 1);  // TRANSPARENT

			NGdi32.SetTextColor(hdc, Nevron.Utility.NUser32.RGB(c.R, c.G, c.B));
			NUser32.DrawText(hdc, text, text.Length, ref rc, flags);
			NGdi32.SelectObject(hdc, oldFont);
			// The font and background mode are put back before the HDC is returned, so the
			// Graphics gets the device context in the state it handed out.
			NGdi32.SetBkMode(hdc, bkMode);

			// clean up
			NGdi32.DeleteObject(hFont);
			g.ReleaseHdc(hdc);
		}
		/// <summary>
		/// Renders the text at the origin of an r-sized bitmap, then draws that bitmap at r under
		/// transform. The transform replaces the current one instead of combining with it, and the
		/// old one is put back afterwards. A zero width or height makes the Bitmap constructor
		/// throw.
		/// </summary>
		public static void DrawTextTransformed(Graphics g, Font f, Rectangle r, string text, Color c, int flags, Matrix transform)
		{
			Bitmap bitmap = new Bitmap(r.Width, r.Height);
			Graphics tempGraphics = Graphics.FromImage(bitmap);
			Rectangle r1 = r;
			
			r1.X = 0;
			r1.Y = 0;

			DrawText(tempGraphics, f, r1, text, c, flags);

			Matrix prevTransform = g.Transform;
			g.Transform = transform;
			g.DrawImage(bitmap, r);
			g.Transform = prevTransform;

			tempGraphics.Dispose();
			bitmap.Dispose();
		}		
		public static void DrawTextLeftRotated(Graphics g, Font f, Rectangle r, string text, SolidBrush brush, StringFormat format)
		{
			// The layout rectangle starts at the bottom-left with width and height swapped.
			// Rotating it -90 degrees about that corner maps it back onto r, so the text runs from
			// bottom to top inside r.
			RectangleF rotText = new RectangleF((float)r.Left, (float)r.Bottom, (float)r.Height, (float)r.Width);
			Matrix origMatrix = g.Transform;

			PointF p = new PointF((float)r.Left, (float)r.Bottom);
			Matrix matRotate = new Matrix();
			matRotate.RotateAt(-90, p, MatrixOrder.Append);
			// The rotation replaces the existing transform instead of composing with it, so the
			// caller's transform is ignored while drawing and restored after.
			g.Transform = matRotate;
			g.DrawString(text, f, brush, rotText, format);
			
			g.Transform = origMatrix;
		}
		
		/// <summary>
		/// Each output channel gets the Rec. 601 luminance of the input, because GDI+ multiplies
		/// the colour row vector by this matrix, so row i holds the weights of input channel i.
		/// Example: pure red (1,0,0) becomes 0.299 in all three channels. Alpha is scaled by the
		/// argument.
		/// </summary>
		public static ColorMatrix GetGrayScaleMatrix(float alpha)
		{
			ColorMatrix grayScale = new ColorMatrix();
			grayScale.Matrix00 = 0.299f;
			grayScale.Matrix01 = 0.299f;
			grayScale.Matrix02 = 0.299f;
			grayScale.Matrix03 = 0;
			grayScale.Matrix04 = 0;

			grayScale.Matrix10 = 0.587f;
			grayScale.Matrix11 = 0.587f;
			grayScale.Matrix12 = 0.587f;
			grayScale.Matrix13 = 0;
			grayScale.Matrix14 = 0;

			grayScale.Matrix20 = 0.114f;
			grayScale.Matrix21 = 0.114f;
			grayScale.Matrix22 = 0.114f;
			grayScale.Matrix23 = 0;
			grayScale.Matrix24 = 0;

			grayScale.Matrix30 = 0;
			grayScale.Matrix31 = 0;
			grayScale.Matrix32 = 0;
			grayScale.Matrix33 = alpha;
			grayScale.Matrix34 = 0;

			grayScale.Matrix40 = 0;
			grayScale.Matrix41 = 0;
			grayScale.Matrix42 = 0;
			grayScale.Matrix43 = 0;
			grayScale.Matrix44 = 1;

			return grayScale;
		}
		/// <summary>
		/// An identity matrix with only the alpha diagonal changed, so colours stay as they are and
		/// the opacity is multiplied by alpha.
		/// </summary>
		public static ColorMatrix GetFadeMatrix(float alpha)
		{
			ColorMatrix matrix = new ColorMatrix();
			matrix.Matrix00 = 1;
			matrix.Matrix11 = 1;
			matrix.Matrix22 = 1;
			matrix.Matrix33 = alpha;
			matrix.Matrix44 = 1;

			return matrix;
		}
		protected static void ClearImageAttributes()
		{
			// ImageAttributes is one static object, so its remap table and colour matrix are
			// cleared before the next user sets its own.
			ImageAttributes.ClearBrushRemapTable();
			ImageAttributes.ClearColorMatrix();
		}
        /// <summary>
        /// Scales the alpha byte of every pixel in place. With Format32bppArgb the bytes are stored
        /// B, G, R, A, so offset 3 is alpha. A 32-bit row holds exactly width*4 bytes, so stepping
        /// four bytes walks row after row. Example: fAlpha 0.65 gives 165, and alpha 200 becomes
        /// 200*165/255 = 129. Only values from 0 to 1 keep the byte in range.
        /// </summary>
        public static void ApplyAlpha(Bitmap bitmap, float fAlpha)
        {
            unsafe
            {
                // lock bitmap bits
                BitmapData data = bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height),
                    ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);

                // get width and height
                int width = bitmap.Width;
                int height = bitmap.Height;

                // apply the alpha factor
                byte alpha = (byte)(fAlpha * 255f);

                IntPtr pt = data.Scan0;
                byte* p = (byte*)pt.ToPointer();

                // preapre to access the alpha
                p += 3;

                // iterate
                for (int y = 0; y < height; ++y)
                {
                    for (int x = 0; x < width; ++x)
                    {
                        // apply alpha
                        *p = (byte)((*p) * alpha / 255);

                        // move one memeber
                        p += 4;
                    }
                }

                // unlock the bits
                bitmap.UnlockBits(data);
            }
        }
        /// <summary>
        /// For each pixel, sums the bytes at offsets 1 to 3, divides by intensity and writes the
        /// result into offsets 0 to 2, the blue, green and red bytes; offset 3 stays as it is. With
        /// intensity 3 and all three bytes at 255 the result is 255, while 4 gives 765/4 = 191.
        /// Rows advance by stride. An intensity of 0 throws DivideByZeroException.
        /// </summary>
        public static void ToGrayScale(Bitmap bitmap, byte intensity)
        {
            unsafe
            {
                BitmapData bitmapData =
                    bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);

                byte* PtrFirstPixel = (byte*)bitmapData.Scan0;
                byte* currentPixel;
                int stride = bitmapData.Stride;
                int widthInPixels = bitmap.Width;
                int heightInPixels = bitmap.Height;
                byte blue;

                for (int y = 0; y < heightInPixels; y++)
                {
                    currentPixel = PtrFirstPixel;
                    for (int x = 0; x < widthInPixels; x++)
                    {
                        blue = (byte)((currentPixel[1] + currentPixel[2] + currentPixel[3]) / intensity);
                        currentPixel[0] = blue;
                        currentPixel[1] = blue;
                        currentPixel[2] = blue;
                        currentPixel += 4;
                    }
                    PtrFirstPixel += stride;
                }
                bitmap.UnlockBits(bitmapData);
            }
        }
        public static void SetBrightness(Bitmap bitmap, int brightness)
        {
            // Values outside -255 to 255 leave the bitmap untouched without an error.
            if (brightness < -255 || brightness > 255)
                return;

            unsafe
            {
                int width = bitmap.Width;
                int height = bitmap.Height;
                BitmapData data = bitmap.LockBits(new Rectangle(0, 0, width, height), 
                    ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);

                int stride = data.Stride;
                IntPtr pt = data.Scan0;

                int nPixel = 0;
                byte* p = (byte*)pt.ToPointer();

                // From here x counts bytes, four per pixel, so the inner loop runs once per pixel
                // while p walks the bytes.
                width *= 4;

                // for each line
                for (int y = 0; y < height; ++y)
                {
                    // for each pixel
                    for (int x = 0; x < width; x += 4)
                    {
                        // B
                        nPixel = *p + brightness;

                        // Each channel is clamped into a byte: blue 230 with brightness 40 gives
                        // 270, stored as 255.
                        if (nPixel < 0) nPixel = 0;
                        if (nPixel > 255) nPixel = 255;

                        *p = (byte)nPixel;
                        ++p;

                        // G
                        nPixel = *p + brightness;

                        if (nPixel < 0) nPixel = 0;
                        if (nPixel > 255) nPixel = 255;

                        *p = (byte)nPixel;
                        ++p;

                        // R
                        nPixel = *p + brightness;

                        if (nPixel < 0) nPixel = 0;
                        if (nPixel > 255) nPixel = 255;

                        *p = (byte)nPixel;
                        ++p;

                        // skip alpha channel
                        ++p;
                    }
                }

                bitmap.UnlockBits(data);
            }
        }

		/// <summary>
		/// Turns an image into a one-colour silhouette: any pixel that is even slightly transparent
		/// (alpha 254 or less) becomes fully transparent, and every opaque pixel becomes disabled.
		/// GetPixel and SetPixel are used, so an indexed-format bitmap makes SetPixel throw.
		/// </summary>
		public static void DisableImage(Bitmap bmp, Color disabled)
		{
			int width = bmp.Width;
			int height = bmp.Height;
			Color pixel;
			Color transparentColor = Color.Transparent;
			for(int x = 0; x < width; x ++)
			{
				for(int y = 0; y < height; y ++)
				{
					pixel = bmp.GetPixel(x, y);
					if(pixel.A < 255)
					{
						bmp.SetPixel(x, y, transparentColor);
					}
					else
					{
						bmp.SetPixel(x, y, disabled);
					}
				}
			}
		}

        /// <summary>
        /// The frame is a fixed 4 pixels wide: the region is r minus r shrunk by 4 on each side.
        /// </summary>
        public static void DrawReversibleFrame(Rectangle r)
        {
            Region region = new Region(r);

            r.Inflate(-4, -4);
            region.Exclude(r);
            DrawReversibleFrame(region);
            region.Dispose();

        }

        /// <summary>
        /// Same as the overload above, with the frame width given by the caller.
        /// </summary>
        public static void DrawReversibleFrame(Rectangle r, int frameWidth)
        {
            Region region = new Region(r);

            r.Inflate(-frameWidth, -frameWidth);
            region.Exclude(r);
            DrawReversibleFrame(region);
            region.Dispose();

        }

        /// <summary>
        /// XORs the halftone checkerboard over the frame region on the whole-screen DC, so the
        /// region is in screen coordinates, and drawing the same frame twice restores the screen.
        /// The region is clipped first, so PatBlt over the clip box only touches the frame pixels.
        /// </summary>
        public static void DrawReversibleFrame(Region frame)
        {
            IntPtr dc = NUser32.GetDC(IntPtr.Zero);
            Graphics graphics = Graphics.FromHdc(dc);

            // set the clip
            IntPtr hFrame = frame.GetHrgn(graphics);
            // The region handle from GetHrgn is owned here; it is deleted only after the clip has
            // been reset, at the end.
            NGdi32.SelectClipRgn(dc, hFrame);

            // get the clip box coordinents
            NWin32.RECT clip = new NWin32.RECT();
            NGdi32.GetClipBox(dc, ref clip);

            // create the brush, select it into the dc and invert the rc
            IntPtr hBrushPrev = NGdi32.SelectObject(dc, HalfToneBrush);
            NGdi32.PatBlt(dc, clip.left, clip.top, clip.right - clip.left, clip.bottom - clip.top, NGdi32.PATINVERT);

            // re-select the old brush, clip and release the dc.
            NGdi32.SelectObject(dc, hBrushPrev);
            NGdi32.SelectClipRgn(dc, IntPtr.Zero);

            // clean up
            NGdi32.DeleteObject(hFrame);
            NUser32.ReleaseDC(IntPtr.Zero, dc);
            graphics.Dispose();
        }

        /// <summary>
        /// Draws a check box in the palette's colours unless the scheme is the Windows default,
        /// which goes to the classic routine. Colours follow the order pushed, then hot, then
        /// normal. A disabled box gets the control colour and a half-grey border. Light3D palettes
        /// use a Sunken border built from the control colour, and others a Flat one in the border
        /// colour. The tick, inset 3 pixels, always uses the border colour.
        /// </summary>
        public static void DrawCheckBox(Graphics g, NPalette palette, Rectangle check, ButtonState state, bool hot)
        {
            if (palette.m_Scheme == ColorScheme.WindowsDefault)
            {
                DrawClassicCheckBox(g, palette, check, state, hot);
                return;
            }

            bool isChecked = ((state & ButtonState.Checked) == ButtonState.Checked);
            bool isEnabled = !((state & ButtonState.Inactive) == ButtonState.Inactive);
            bool isPushed = ((state & ButtonState.Pushed) == ButtonState.Pushed);

            Color border = Color.Empty;
            Color background = Color.Empty;

            if (isPushed)
            {
                border = palette.m_ColorTable.m_SelectedBorder.Color;
                background = palette.m_ColorTable.m_PressedLight.Color;
            }
            else if (hot)
            {
                border = palette.m_ColorTable.m_SelectedBorder.Color;
                background = palette.m_ColorTable.m_HighlightDark.Color;
            }
            else
            {
                border = palette.m_ColorTable.m_Border.Color;
                background = palette.m_ColorTable.m_Window.Color;
            }

            // first fill back
            SharedBrush.Color = isEnabled ? background : palette.m_ColorTable.m_Control.Color;
            g.FillRectangle(SharedBrush, check);

            // draw border
            border = isEnabled ? border : NColorHelper.ToGrayScale(palette.m_ColorTable.m_Border.Color, 0.5f);
            BorderStyle3D skinBorderStyle = palette.m_Style3D == Style3D.Light3D ? BorderStyle3D.Sunken : BorderStyle3D.Flat;

            DrawBorder3D(g, check, skinBorderStyle, palette.m_ColorTable.m_Control.Color, border);

            if (!isChecked)
                return;

            // draw the check
            check.Inflate(-3, -3);
            DrawCheckGlyph(g, check, border);
        }
        /// <summary>
        /// Follows DrawCheckBox with ellipses in place of rectangles; the checked mark is a filled
        /// dot 3 pixels inside the circle, drawn anti-aliased with the smoothing mode restored
        /// afterwards.
        /// </summary>
        public static void DrawRadioButton(Graphics g, NPalette palette, Rectangle check, ButtonState state, bool hot)
        {
            if (palette.m_Scheme == ColorScheme.WindowsDefault)
            {
                DrawClassicRadioButton(g, palette, check, state, hot);
                return;
            }

            bool isChecked = ((state & ButtonState.Checked) == ButtonState.Checked);
            bool isEnabled = !((state & ButtonState.Inactive) == ButtonState.Inactive);
            bool isPushed = ((state & ButtonState.Pushed) == ButtonState.Pushed);

            Color border = Color.Empty;
            Color background = Color.Empty;

            if (isPushed)
            {
                border = palette.m_ColorTable.m_SelectedBorder.Color;
                background = palette.m_ColorTable.m_PressedLight.Color;
            }
            else if (hot)
            {
                border = palette.m_ColorTable.m_SelectedBorder.Color;
                background = palette.m_ColorTable.m_HighlightDark.Color;
            }
            else
            {
                border = palette.m_ColorTable.m_Border.Color;
                background = palette.m_ColorTable.m_Window.Color;
            }

            // first fill back
            SharedBrush.Color = isEnabled ? background : palette.m_ColorTable.m_Control.Color;
            g.FillEllipse(SharedBrush, check);

            // draw border
            border = isEnabled ? border : NColorHelper.ToGrayScale(palette.m_ColorTable.m_Border.Color, 0.5f);
            BorderStyle3D skinBorderStyle = palette.m_Style3D == Style3D.Light3D ? BorderStyle3D.Sunken : BorderStyle3D.Flat;

            DrawEllipseBorder3D(g, check, skinBorderStyle, palette.m_ColorTable.m_Control.Color, border);

            if (!isChecked)
                return;

            // draw the check
            check.Inflate(-3, -3);
            SharedBrush.Color = border;
            SmoothingMode hOldMode = g.SmoothingMode;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.FillEllipse(SharedBrush, check);
            g.SmoothingMode = hOldMode;
        }
		#endregion

        #region Private routines
		/// <summary>
		/// Gives the reduced style that DrawInteractiveBorder draws when the control is not hot.
		/// Single-ring and two-tone styles collapse to Flat, Sunken keeps its outer ring, Raised
		/// its inner ring, RaisedFrame becomes Bump, and anything else becomes None, which draws
		/// nothing.
		/// </summary>
		internal static BorderStyle3D GetBorder3DFlat(BorderStyle3D style)
		{
			switch(style)
			{				
				case BorderStyle3D.Flat:
				case BorderStyle3D.RaisedInner:
				case BorderStyle3D.RaisedOuter:
				case BorderStyle3D.SunkenInner:
				case BorderStyle3D.SunkenOuter:
				case BorderStyle3D.Etched:
				case BorderStyle3D.Bump:
					return BorderStyle3D.Flat;
				case BorderStyle3D.Sunken:
					return BorderStyle3D.SunkenOuter;
				case BorderStyle3D.Raised:
					return BorderStyle3D.RaisedInner;
				case BorderStyle3D.RaisedFrame:
					return BorderStyle3D.Bump;
			}

			return BorderStyle3D.None;
		}
		internal static void DrawSizeGripGlyph(Graphics g, Rectangle bounds, Color c)
		{
		}
		/// <summary>
		/// Without visual styles ControlPaint draws the box. With them, the state number is chosen
		/// in the order disabled, pushed, hot, normal, and a checked box is always 4 above the
		/// unchecked one; for example an enabled, hot, checked box gives 6.
		/// </summary>
		private static void DrawClassicCheckBox(Graphics g, NPalette palette, Rectangle check, ButtonState state, bool hot)
		{
			if (!palette.m_ThemeEnabled)
			{
				ControlPaint.DrawCheckBox(g, check, state);
				return;
			}

			int nCheckBox = 3;
			int nState = 0;
			bool isChecked = ((state & ButtonState.Checked) == ButtonState.Checked);
			bool isEnabled = !((state & ButtonState.Inactive) == ButtonState.Inactive);

			if (!isEnabled)
			{
				nState = isChecked ? 8 : 4;
			}
			else if ((state & ButtonState.Pushed) == ButtonState.Pushed)
			{
				nState = isChecked ? 7 : 3;
			}
			else
			{
				nState = hot ? (isChecked ? 6 : 2) : (isChecked ? 5 : 1);
			}

            DrawThemeBackground(IntPtr.Zero, "BUTTON", g, nCheckBox, nState, check);
		}
		/// <summary>
		/// Uses the same state rules as DrawClassicCheckBox, only with the radio part number.
		/// </summary>
		private static void DrawClassicRadioButton(Graphics g, NPalette palette, Rectangle check, ButtonState state, bool hot)
		{
			if (!palette.m_ThemeEnabled)
			{
                ControlPaint.DrawRadioButton(g, check, state);
				return;
			}

			int nRadioButton = 2;
			int nState = 0;
			bool isChecked = ((state & ButtonState.Checked) == ButtonState.Checked);
			bool isEnabled = !((state & ButtonState.Inactive) == ButtonState.Inactive);

			if (!isEnabled)
			{
				nState = isChecked ? 8 : 4;
			}
			else if ((state & ButtonState.Pushed) == ButtonState.Pushed)
			{
				nState = isChecked ? 7 : 3;
			}
			else
			{
				nState = hot ? (isChecked ? 6 : 2) : (isChecked ? 5 : 1);
			}

			DrawThemeBackground(IntPtr.Zero, "BUTTON", g, nRadioButton, nState, check);
		}
		/// <summary>
		/// Tiles 2x2 dots every 4 pixels from the top-left in the dark colour, starting new dots
		/// only while they begin before Width-2 and Height-2. For width 10, r1 is left+8, so dots
		/// start at x = left and left+4.
		/// </summary>
		private static void DrawGripperDots(Graphics g, Rectangle bounds, Color back)
		{
			NColorHelper.InterpolateColors(back, Color.White, 0.9f);
			Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;

			SharedBrush.Color = dark;
			Rectangle r = new Rectangle(left, top, 2, 2);
			int b = top + (bounds.Height - 2);

			int r1 = left + (bounds.Width - 2);

			while(r.Y < b)
			{
				while(r.X < r1)
				{
					g.FillRectangle(SharedBrush, r);
					r.Offset(4, 0);
				}

				r.X = left;
				r.Offset(0, 4);
			}
		}
		/// <summary>
		/// A vertical gripper gets horizontal lines every 2 pixels down its height, and a
		/// horizontal one vertical lines every 2 pixels across; for height 6 the rows are top,
		/// top+2 and top+4.
		/// </summary>
		private static void DrawGripperLines(Graphics g, Rectangle bounds, Color back, Orientation orientation)
		{
			NColorHelper.InterpolateColors(back, Color.White, 0.9f);
			Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;
			int right = bounds.Right;
			int bottom = bounds.Bottom;

			if(orientation == Orientation.Vertical)
			{
				SharedPen.Color = dark;

				for(int y = top + bounds.Height;top < y;top += 2)
					g.DrawLine(SharedPen, left, top, right-1, top);
			}
			else
			{
				SharedPen.Color = dark;

				for(int x = left + bounds.Width;left < x;left += 2)
					g.DrawLine(SharedPen, left, top, left, bottom-1);
			}
		}
		/// <summary>
		/// Draws two overlapping dot grids, the first offset by (1,1) and the second at the origin,
		/// in the light and dark colours, with raised choosing which comes first. The second grid
		/// is painted last and covers the shared pixel, so the first colour shows only along the
		/// bottom-right of each dot.
		/// </summary>
		private static void DrawGripperDots(Graphics g, Rectangle bounds, Color back, bool raised)
		{
			Color light = NColorHelper.InterpolateColors(back, Color.White, 0.9f);
			Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;

			SharedBrush.Color = raised ? dark : light;
			Rectangle r = new Rectangle(left + 1, top + 1, 2, 2);
			int b = top + (bounds.Height - 2);
			int r1 = left + (bounds.Width - 2);

			while(r.Y < b)
			{
				while(r.X < r1)
				{
					g.FillRectangle(SharedBrush, r);
					r.Offset(4, 0);
				}

				r.X = left + 1;
				r.Offset(0, 4);
			}

			// draw the 2nd line
			SharedBrush.Color = raised ? light : dark;

			r = new Rectangle(left, top, 2, 2);
			b = top + (bounds.Height - 3);
			r1 = left + (bounds.Width - 3);

			while(r.Y < b)
			{
				while(r.X < r1)
				{
					g.FillRectangle(SharedBrush, r);
					r.Offset(4, 0);
				}

				r.X = left;
				r.Offset(0, 4);
			}
		}
		/// <summary>
		/// Paints groups of three diagonals from the bottom edge to the right edge: one in the
		/// first colour, two shifted 1 and 2 pixels in the second. Each group starts 3 pixels
		/// further right and down, so the lines shorten toward the bottom-right corner.
		/// </summary>
		private static void DrawSizeGripLines(Graphics g, Rectangle bounds, Color back, bool raised)
		{
			Color light = NColorHelper.InterpolateColors(back, Color.White, 0.9f);
			Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;
			int right = bounds.Right;
			int bottom = bounds.Bottom;

			for(;left < right && top < bottom;left += 3, top += 3)
			{
				SharedPen.Color = raised ? light : dark;
				g.DrawLine(SharedPen, left, bottom, right, top);

				SharedPen.Color = raised ? dark : light;
				g.DrawLine(SharedPen, left + 1, bottom, right, top + 1);
				g.DrawLine(SharedPen, left + 2, bottom, right, top + 2);
			}
		}
		/// <summary>
		/// Fills columns of 2x2 dots from the right edge leftward, 4 pixels apart, with each column
		/// starting 4 pixels lower. For bounds (0,0,12,12) the columns at x 9, 5 and 1 get 3, 2 and
		/// 1 dots, a triangle in the bottom-right corner.
		/// </summary>
		private static void DrawSizeGripDots(Graphics g, Rectangle bounds, Color back)
		{
			NColorHelper.InterpolateColors(back, Color.White, 0.9f);
			Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;
			int right = bounds.Right;
			int bottom = bounds.Bottom;

			Rectangle r;
			int index = 1;
			top ++;

			// draw the 1st line
			SharedBrush.Color = dark;
			index = 1;

			for(;right - 2 >= left;)
			{
				for(;top + 2 <= bottom;)
				{
					r = new Rectangle(right - 3, top, 2, 2);
					g.FillRectangle(SharedBrush, r);
					top +=4;
				}

				right -=4;
				top = bounds.Top + index * 4 + 1;
				index ++;
			}
		}
		/// <summary>
		/// One-colour variant: dark diagonals every 2 pixels, shortening toward the bottom-right
		/// corner.
		/// </summary>
		private static void DrawSizeGripLines(Graphics g, Rectangle bounds, Color back)
		{
			 Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;
			int right = bounds.Right;
			int bottom = bounds.Bottom;

			SharedPen.Color = dark;

			for(;left < right && top < bottom;left += 2, top += 2)
				g.DrawLine(SharedPen, left, bottom, right, top);
		}
		/// <summary>
		/// Follows the single-colour triangle layout twice: first at right-2 and top+2 in one
		/// colour, then at right-3 and top+1 in the other, painted last so it covers the overlap
		/// and leaves the first colour as a one-pixel edge.
		/// </summary>
		private static void DrawSizeGripDots(Graphics g, Rectangle bounds, Color back, bool raised)
		{
			 Color light = NColorHelper.InterpolateColors(back, Color.White, 0.9f);
			 Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;
			int right = bounds.Right;
			int bottom = bounds.Bottom;

			Rectangle r;
			int index = 1;

			// draw the background
			SharedBrush.Color = raised ? dark : light;
			top +=2;

			for(;right - 2 >= left;)
			{
				for(;top + 2 <= bottom;)
				{
					r = new Rectangle(right - 2, top, 2, 2);
					g.FillRectangle(SharedBrush, r);
					top +=4;
				}

				right -=4;
				top = bounds.Top + index * 4 + 2;
				index ++;
			}

			// draw the shadow
			SharedBrush.Color = raised ? light : dark;

			index = 1;
			right = bounds.Right;
			top = bounds.Top + 1;

			for(;right - 2 >= left;)
			{
				for(;top + 2 <= bottom;)
				{
					r = new Rectangle(right - 3, top, 2, 2);
					g.FillRectangle(SharedBrush, r);
					top +=4;
				}

				right -=4;
				top = bounds.Top + index * 4 + 1;
				index ++;
			}
		}
		/// <summary>
		/// Draws two interleaved line sets: the first at offsets 0, 2, 4 and so on, 2 pixels short
		/// at the far end; the second at odd offsets, shifted one pixel along the line. For a
		/// vertical gripper of height 4, the first set draws rows top and top+2, and the second
		/// rows top+1 and top+3.
		/// </summary>
		private static void DrawGripperLines(Graphics g, Rectangle bounds, Color back, Orientation orientation, bool raised)
		{
			Color light = NColorHelper.InterpolateColors(back, Color.White, 0.9f);
			Color dark = NColorHelper.DarkDark(back);

			int left = bounds.Left;
			int top = bounds.Top;
			int right = bounds.Right;
			int bottom = bounds.Bottom;

			if(orientation == Orientation.Vertical)
			{
				SharedPen.Color = raised ? light : dark;
				
                int iEnd = bounds.Top + (bounds.Height - 1);
				for(;top < iEnd;top +=2 )
					g.DrawLine(SharedPen, left, top, right - 2, top);

				SharedPen.Color = raised ? dark : light;

				top = bounds.Top + 1;
                iEnd = bounds.Top + bounds.Height;
				for(;top < iEnd;top +=2 )
					g.DrawLine(SharedPen, left + 1, top, right - 1, top);
			}
			else
			{
				SharedPen.Color = raised ? light : dark;

                int iEnd = bounds.Left + (bounds.Width - 1);
				for(;left < iEnd;left += 2)
					g.DrawLine(SharedPen, left, top, left, bottom - 2);

				SharedPen.Color = raised ? dark : light;

				left = bounds.Left + 1;
                iEnd = bounds.Left + bounds.Width;
				for(;left < iEnd;left += 2)
					g.DrawLine(SharedPen, left, top + 1, left, bottom - 1);
			}
		}
        /// <summary>
        /// Called on palette changes and when Palette is set; the base does nothing, so derived
        /// renderers put their refresh logic here.
        /// </summary>
        public virtual void Update()
        {
        }
        #region Init
        internal void InitStringFormat()
        {
            // Unlike the static DefaultStringFormat, this format sets only NoWrap, so text is
            // clipped to the layout rectangle and trailing spaces are not measured.
            m_StringFormat = new StringFormat();
            m_StringFormat.Alignment = StringAlignment.Center;
            m_StringFormat.LineAlignment = StringAlignment.Center;
            m_StringFormat.FormatFlags = StringFormatFlags.NoWrap;
            m_StringFormat.Trimming = StringTrimming.None;
            m_StringFormat.HotkeyPrefix = HotkeyPrefix.Show;
        }
        internal void InitBlend()
        {
            // create the blend            
            m_Blend = new Blend();
            // At 70% of the gradient the colour is only 40% of the way to the end colour, so the
            // change speeds up near the end.
            float[] poss = new float[] { 0, 0.7f, 1 };
            float[] fact = new float[] { 0, 0.4f, 1 };

            m_Blend.Factors = fact;
            m_Blend.Positions = poss;

            // background
            m_BackgroundBlend = new Blend();
            // Factors 0, 1, 1 at positions 0, 0.58, 1 reach the end colour at 58% of the distance
            // and hold it for the rest.
            fact = new float[] { 0, 1, 1 };
            m_BackgroundBlend.Factors = fact;

            poss = new float[] { 0, 0.58f, 1 };
            m_BackgroundBlend.Positions = poss;

            m_ColorBlend = new ColorBlend();
        }
        #endregion
        #region Half Tone Brush
        internal static void InitializeHalfToneBrush()
        {
            // create the bitmap
            Bitmap memBitmap = new Bitmap(8, 8, PixelFormat.Format32bppArgb);
            Color f = Color.FromArgb(0xff, 0xff, 0xff, 0xff);
            Color b = Color.FromArgb(0xff, 0x0, 0x0, 0x0);
            bool useF = true;

            // useF flips per pixel and once more per column; each column has 8 pixels, so it ends
            // where it began, and the extra flip makes the next column start with the other
            // colour. The result is an 8x8 black-and-white checkerboard.
            for (int x = 0; x < 8; x++)
            {
                for (int y = 0; y < 8; y++)
                {
                    memBitmap.SetPixel(x, y, useF ? f : b);
                    useF = !useF;
                }

                useF = !useF;
            }

            // from it make the hatch brush
            IntPtr bmHatch = memBitmap.GetHbitmap();

            // create the brush
            NGdi32.LOGBRUSH lbr = new NGdi32.LOGBRUSH();

            // BS_PATTERN makes a brush that tiles the checkerboard bitmap; DrawReversibleFrame
            // XORs it over the screen.
            lbr.lbStyle = NGdi32.BS_PATTERN;
            lbr.lbHatch = (uint)bmHatch.ToInt32();
            HalfToneBrush = NGdi32.CreateBrushIndirect(ref lbr);

            // The HBITMAP from GetHbitmap is a separate GDI object and is deleted once the brush
            // exists; the brush handle itself lives in the static field for the rest of the
            // process.
            NGdi32.DeleteObject(bmHatch);
        }
        /// <summary>
        /// Returns a new solid GDI brush handle; the caller owns it and must delete it with
        /// DeleteObject.
        /// </summary>
        internal static IntPtr CreateBrushForFocusRect(Color color)
        {
            // create the brush
            NGdi32.LOGBRUSH lbr = new NGdi32.LOGBRUSH();

            lbr.lbStyle = NGdi32.BS_SOLID;
            lbr.lbColor = ColorTranslator.ToWin32(color);

            return NGdi32.CreateBrushIndirect(ref lbr);

        }         
        #endregion
        #region Public Properties
		public NPalette Palette
		{
			get
			{
				return m_Palette;
			}
			set
			{
				// A null palette is refused, since every fill method reads m_Palette.m_ColorTable.
				if(value == null)
					throw(new ArgumentException("You may not set null as a Palette."));

				// The handler is removed from the old palette first, so it can no longer trigger
				// Update on this renderer. The old palette is not disposed here.
				if(m_Palette != null)
					m_Palette.PaletteChanged -= new PaletteChangeEventHandler(OnPaletteChanged);
				m_Palette = value;
				m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);
				// The pen and brush keep their old colours until an Update override refreshes
				// them.
				Update();
			}
		}
		public Pen Pen
		{
			get
			{
				// Returns the renderer's own pen, not a copy; the drawing methods recolour it, and
				// it is disposed with the renderer.
				return m_Pen;
			}
		}
		public SolidBrush Brush
		{
			get
			{
				// Returns the brush the instance DrawArrow fills with, so setting its Color here
				// chooses the arrow colour.
				return m_Brush;
			}
		}
		public StringFormat StringFormat
		{
			get
			{
				// Returns the instance format built by InitStringFormat, which is disposed with
				// the renderer.
				return m_StringFormat;
			}
		}
		public Font SymbolFont
		{
			get
			{
				return m_fontSymbol;
			}
		}
        #endregion
        
        #endregion

		#region Fields
		internal Font m_fontSymbol;
		protected internal SolidBrush m_Brush;
		protected internal Pen m_Pen;
		internal StringFormat m_StringFormat;
		/// <summary>
		/// Only FillDefault applies this blend; it is built once in InitBlend and never replaced.
		/// </summary>
		protected internal Blend m_Blend;
		protected internal Blend m_BackgroundBlend;
		protected internal ColorBlend m_ColorBlend;
		protected internal NPalette m_Palette;
		/// <summary>
		/// Set at the end of Dispose(bool), so repeated disposal, whether explicit or by the
		/// finalizer, does no further work.
		/// </summary>
		internal bool m_bDisposed;
		internal static bool s_bLicenseState;
		/// <summary>
		/// Static: once set, TestLicense returns at once for every later renderer in the process.
		/// </summary>
		internal static bool s_bLicenseRequested;
		/// <summary>
		/// True only while ShowNagScreen runs, so renderers created during that time skip the
		/// check.
		/// </summary>
		internal static bool s_bShowingNagScreen;
		public static ImageAttributes ImageAttributes;
		public static ColorMatrix DisabledColorMatrix;
		public static StringFormat DefaultStringFormat;
		/// <summary>
		/// Shared by all static routines; each sets Color before filling, so the colour it holds
		/// afterwards is whatever the last call used.
		/// </summary>
		public static SolidBrush SharedBrush;
		/// <summary>
		/// Shared like SharedBrush: routines set Color before drawing and never dispose it.
		/// </summary>
		public static Pen SharedPen;
		/// <summary>
		/// Hidden from editor completion; it holds the GDI halftone pattern brush that
		/// DrawReversibleFrame selects into the screen DC.
		/// </summary>
		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public static IntPtr HalfToneBrush;
		#endregion
	}
}
