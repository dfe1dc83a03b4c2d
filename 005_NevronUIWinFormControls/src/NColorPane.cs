using System;
using System.Runtime;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel;
using System.Drawing.Design;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Resources;
using System.Xml.XPath;

using Nevron;
using Nevron.Utility;
using Nevron.UI;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// ColorPane is based on CommandPane and it is typically used in ColorComboBoxes as a drop down container.
	/// </summary>
	[ToolboxBitmap(typeof(NColorPane), "Resources.ToolboxBitmaps.NColorPane.bmp")]
	[DefaultProperty("Color")]
	[DefaultEvent("ColorChanged")]
	[LicenseProvider(typeof(NLicenseProvider))]
	[Designer(typeof(NColorPaneDesigner))]
	[ToolboxItem(true)]
	public class NColorPane : NCommandPane
	{
		#region Constructors

		/// <summary>
		/// Fills the shared palette once for all panes: 127 standard colors followed by 17 grays.
		/// BuildDefaultColorSet adds them in this same order, so a swatch's position in the pane is
		/// its index here, and the 127 standard entries come first.
		/// </summary>
		static NColorPane()
		{
			// init the pane with the predefined colors
			m_arrStandardColors = new Color[127];
			m_arrStandardColors[0] = Color.FromArgb(0, 51, 102);
			m_arrStandardColors[1] = Color.FromArgb(51, 102, 153);
			m_arrStandardColors[2] = Color.FromArgb(51, 102, 204);
			m_arrStandardColors[3] = Color.FromArgb(0, 51, 153);
			m_arrStandardColors[4] = Color.FromArgb(0, 0, 153);
			m_arrStandardColors[5] = Color.FromArgb(0, 0, 204);

			m_arrStandardColors[6] = Color.FromArgb(0, 0, 102);
			m_arrStandardColors[7] = Color.FromArgb(0, 102, 102);
			m_arrStandardColors[8] = Color.FromArgb(0, 102, 153);
			m_arrStandardColors[9] = Color.FromArgb(0, 153, 204);
			m_arrStandardColors[10] = Color.FromArgb(0, 102, 204);
			m_arrStandardColors[11] = Color.FromArgb(0, 51, 204);

			m_arrStandardColors[12] = Color.FromArgb(0, 0, 255);
			m_arrStandardColors[13] = Color.FromArgb(51, 51, 255);
			m_arrStandardColors[14] = Color.FromArgb(51, 51, 153);
			m_arrStandardColors[15] = Color.FromArgb(0, 128, 128);
			m_arrStandardColors[16] = Color.FromArgb(0, 153, 153);
			m_arrStandardColors[17] = Color.FromArgb(51, 204, 204);

			m_arrStandardColors[18] = Color.FromArgb(0, 204, 255);
			m_arrStandardColors[19] = Color.FromArgb(0, 153, 255);
			m_arrStandardColors[20] = Color.FromArgb(0, 102, 255);
			m_arrStandardColors[21] = Color.FromArgb(51, 102, 255);
			m_arrStandardColors[22] = Color.FromArgb(51, 51, 204);
			m_arrStandardColors[23] = Color.FromArgb(102, 102, 153);

			m_arrStandardColors[24] = Color.FromArgb(51, 153, 102);
			m_arrStandardColors[25] = Color.FromArgb(0, 204, 153);
			m_arrStandardColors[26] = Color.FromArgb(0, 255, 204);
			m_arrStandardColors[27] = Color.FromArgb(0, 255, 255);
			m_arrStandardColors[28] = Color.FromArgb(51, 204, 255);
			m_arrStandardColors[29] = Color.FromArgb(51, 153, 255);

			m_arrStandardColors[30] = Color.FromArgb(102, 153, 255);
			m_arrStandardColors[31] = Color.FromArgb(102, 102, 255);
			m_arrStandardColors[32] = Color.FromArgb(102, 0, 255);
			m_arrStandardColors[33] = Color.FromArgb(102, 0, 204);
			m_arrStandardColors[34] = Color.FromArgb(51, 153, 51);
			m_arrStandardColors[35] = Color.FromArgb(0, 204, 102);

			m_arrStandardColors[36] = Color.FromArgb(0, 255, 153);
			m_arrStandardColors[37] = Color.FromArgb(102, 255, 204);
			m_arrStandardColors[38] = Color.FromArgb(102, 255, 255);
			m_arrStandardColors[39] = Color.FromArgb(102, 204, 255);
			m_arrStandardColors[40] = Color.FromArgb(153, 204, 255);
			m_arrStandardColors[41] = Color.FromArgb(153, 153, 255);

			m_arrStandardColors[42] = Color.FromArgb(153, 102, 255);
			m_arrStandardColors[43] = Color.FromArgb(153, 51, 255);
			m_arrStandardColors[44] = Color.FromArgb(153, 0, 255);
			m_arrStandardColors[45] = Color.FromArgb(0, 102, 0);
			m_arrStandardColors[46] = Color.FromArgb(0, 204, 0);
			m_arrStandardColors[47] = Color.FromArgb(0, 255, 0);

			m_arrStandardColors[48] = Color.FromArgb(102, 255, 153);
			m_arrStandardColors[49] = Color.FromArgb(153, 255, 204);
			m_arrStandardColors[50] = Color.FromArgb(204, 255, 255);
			m_arrStandardColors[51] = Color.FromArgb(204, 236, 255);
			m_arrStandardColors[52] = Color.FromArgb(204, 204, 255);
			m_arrStandardColors[53] = Color.FromArgb(204, 153, 255);

			m_arrStandardColors[54] = Color.FromArgb(204, 102, 255);
			m_arrStandardColors[55] = Color.FromArgb(204, 0, 255);
			m_arrStandardColors[56] = Color.FromArgb(153, 0, 204);
			m_arrStandardColors[57] = Color.FromArgb(0, 51, 0);
			m_arrStandardColors[58] = Color.FromArgb(0, 128, 0);
			m_arrStandardColors[59] = Color.FromArgb(51, 204, 51);

			m_arrStandardColors[60] = Color.FromArgb(102, 255, 102);
			m_arrStandardColors[61] = Color.FromArgb(153, 255, 153);
			m_arrStandardColors[62] = Color.FromArgb(204, 255, 204);
			m_arrStandardColors[63] = Color.FromArgb(255, 255, 255);
			m_arrStandardColors[64] = Color.FromArgb(255, 204, 255);
			m_arrStandardColors[65] = Color.FromArgb(255, 153, 255);

			m_arrStandardColors[66] = Color.FromArgb(255, 102, 255);
			m_arrStandardColors[67] = Color.FromArgb(255, 0, 255);
			m_arrStandardColors[68] = Color.FromArgb(204, 0, 204);
			m_arrStandardColors[69] = Color.FromArgb(102, 0, 102);
			m_arrStandardColors[70] = Color.FromArgb(51, 102, 0);
			m_arrStandardColors[71] = Color.FromArgb(0, 153, 0);

			m_arrStandardColors[72] = Color.FromArgb(102, 255, 51);
			m_arrStandardColors[73] = Color.FromArgb(153, 255, 102);
			m_arrStandardColors[74] = Color.FromArgb(204, 255, 153);
			m_arrStandardColors[75] = Color.FromArgb(255, 255, 204);
			m_arrStandardColors[76] = Color.FromArgb(255, 204, 204);
			m_arrStandardColors[77] = Color.FromArgb(255, 153, 204);

			m_arrStandardColors[78] = Color.FromArgb(255, 102, 204);
			m_arrStandardColors[79] = Color.FromArgb(255, 51, 204);
			m_arrStandardColors[80] = Color.FromArgb(204, 0, 153);
			m_arrStandardColors[81] = Color.FromArgb(128, 0, 128);
			m_arrStandardColors[82] = Color.FromArgb(51, 51, 0);
			m_arrStandardColors[83] = Color.FromArgb(102, 153, 0);

			m_arrStandardColors[84] = Color.FromArgb(153, 255, 51);
			m_arrStandardColors[85] = Color.FromArgb(204, 255, 102);
			m_arrStandardColors[86] = Color.FromArgb(255, 255, 153);
			m_arrStandardColors[87] = Color.FromArgb(255, 204, 153);
			m_arrStandardColors[88] = Color.FromArgb(255, 153, 153);
			m_arrStandardColors[89] = Color.FromArgb(255, 102, 153);

			m_arrStandardColors[90] = Color.FromArgb(255, 51, 153);
			m_arrStandardColors[91] = Color.FromArgb(204, 51, 153);
			m_arrStandardColors[92] = Color.FromArgb(153, 0, 153);
			m_arrStandardColors[93] = Color.FromArgb(102, 102, 51);
			m_arrStandardColors[94] = Color.FromArgb(153, 204, 0);
			m_arrStandardColors[95] = Color.FromArgb(204, 255, 51);

			m_arrStandardColors[96] = Color.FromArgb(255, 255, 102);
			m_arrStandardColors[97] = Color.FromArgb(255, 204, 102);
			m_arrStandardColors[98] = Color.FromArgb(255, 153, 102);
			m_arrStandardColors[99] = Color.FromArgb(255, 124, 128);
			m_arrStandardColors[100] = Color.FromArgb(255, 0, 102);
			m_arrStandardColors[101] = Color.FromArgb(214, 0, 147);

			m_arrStandardColors[102] = Color.FromArgb(153, 51, 102);
			m_arrStandardColors[103] = Color.FromArgb(128, 128, 0);
			m_arrStandardColors[104] = Color.FromArgb(204, 204, 0);
			m_arrStandardColors[105] = Color.FromArgb(255, 255, 0);
			m_arrStandardColors[106] = Color.FromArgb(255, 204, 0);
			m_arrStandardColors[107] = Color.FromArgb(255, 153, 51);

			m_arrStandardColors[108] = Color.FromArgb(255, 102, 0);
			m_arrStandardColors[109] = Color.FromArgb(255, 80, 80);
			m_arrStandardColors[110] = Color.FromArgb(204, 0, 102);
			m_arrStandardColors[111] = Color.FromArgb(102, 0, 51);
			m_arrStandardColors[112] = Color.FromArgb(153, 102, 51);
			m_arrStandardColors[113] = Color.FromArgb(204, 153, 0);
			
			m_arrStandardColors[114] = Color.FromArgb(255, 153, 0);
			m_arrStandardColors[115] = Color.FromArgb(204, 102, 0);
			m_arrStandardColors[116] = Color.FromArgb(255, 51, 0);
			m_arrStandardColors[117] = Color.FromArgb(255, 0, 0);
			m_arrStandardColors[118] = Color.FromArgb(204, 0, 0);
			m_arrStandardColors[119] = Color.FromArgb(153, 0, 51);
			
			m_arrStandardColors[120] = Color.FromArgb(102, 51, 0);
			m_arrStandardColors[121] = Color.FromArgb(153, 102, 0);
			m_arrStandardColors[122] = Color.FromArgb(204, 51, 0);
			m_arrStandardColors[123] = Color.FromArgb(153, 51, 0);
			m_arrStandardColors[124] = Color.FromArgb(153, 0, 0);
			m_arrStandardColors[125] = Color.FromArgb(128, 0, 0);
			m_arrStandardColors[126] = Color.FromArgb(165, 0, 33);

			// The gray array holds two runs of shades, light to dark, with black last. White also
			// appears in the standard colors at index 63, so SetColor, which takes the first
			// match, checks that one and never the gray white.
			m_arrGrayScaleColors = new Color[17];
			m_arrGrayScaleColors[0] = Color.FromArgb(248, 248, 248);
			m_arrGrayScaleColors[1] = Color.FromArgb(221, 221, 221);
			m_arrGrayScaleColors[2] = Color.FromArgb(178, 178, 178);
			m_arrGrayScaleColors[3] = Color.FromArgb(128, 128, 128);
			m_arrGrayScaleColors[4] = Color.FromArgb(95, 95, 95);
			m_arrGrayScaleColors[5] = Color.FromArgb(51, 51, 51);
			m_arrGrayScaleColors[6] = Color.FromArgb(28, 28, 28);
			m_arrGrayScaleColors[7] = Color.FromArgb(8, 8, 8);

			m_arrGrayScaleColors[8] = Color.FromArgb(255, 255, 255);
			m_arrGrayScaleColors[9] = Color.FromArgb(234, 234, 234);
			m_arrGrayScaleColors[10] = Color.FromArgb(192, 192, 192);
			m_arrGrayScaleColors[11] = Color.FromArgb(150, 150, 150);
			m_arrGrayScaleColors[12] = Color.FromArgb(119, 119, 119);
			m_arrGrayScaleColors[13] = Color.FromArgb(77, 77, 77);
			m_arrGrayScaleColors[14] = Color.FromArgb(41, 41, 41);
			m_arrGrayScaleColors[15] = Color.FromArgb(17, 17, 17);
			m_arrGrayScaleColors[16] = Color.FromArgb(0, 0, 0);
		}

		/// <summary>
		/// Creates a pane holding the 127 standard and 17 gray swatches, white picked.
		/// </summary>
		public NColorPane()
		{
			m_iMinCommandParentSize = new Size(21, 21);
			m_eColorChangeStyle = ColorChangeStyle.OnMouseUp;
			Selectable = false;
			BuildDefaultColorSet();
			SetColor(Color.White);
		}

		#endregion

		#region Events

		/// <summary>
		/// Event that is fired when the color of the pane changes.
		/// </summary>
		public event EventHandler ColorChanged
		{
			add 
			{ 
				Events.AddHandler(s_EventColorChanged, value);
			}
			remove 
			{ 
				Events.RemoveHandler(s_EventColorChanged, value);
			}
		}

		#endregion

		#region Static Members

		private static object s_EventColorChanged = new object();
		public static Color[] m_arrStandardColors;
		public static Color[] m_arrGrayScaleColors;

		#endregion

		#region Data Members
		internal NCommand m_Focused;
		internal Color m_Color;
		internal ColorChangeStyle m_eColorChangeStyle;
		#endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets the Color of the pane.
		/// </summary>
		[Description("Gets or sets the Color of the pane.")]
		[Category("Nevron.ColorPane")]
		public Color Color
		{
			get
			{
				return m_Color;
			}
			set
			{
				// if equal do nothing
				if (NColorHelper.AreEqual(m_Color, value, true))
					return;

				// set the correct value
				SetColor(value);

				// In OnMouseUp mode the event is raised here for a programmatic change. In
				// OnSelectionChanged mode SetChecked raises it itself when the swatch changes, so raising
				// it again here would fire it twice.
				if (m_eColorChangeStyle == ColorChangeStyle.OnMouseUp)
					OnColorChanged();
			}
		}

		#region Serialization

		/// <summary>
		/// Indicates whether the Color property has to be serialized.
		/// </summary>
		/// <returns></returns>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeColor()
		{
			// White is the value SetColor falls back to when a color is not in the palette, so it
			// is treated as the default and not written out.
			return !NColorHelper.AreEqual(m_Color, Color.White, false);
		}

		#endregion

		/// <summary>
		/// Hides the commands of the pane.
		/// </summary>
		[Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override NCommandCollection Commands
		{
			get
			{
				// Returning null keeps the palette swatches out of the designer and out of
				// serialization; the control builds them itself. Code inside the class uses
				// m_Commands directly.
				return null;
			}
		}

		/// <summary>
		/// Gets or sets when the ColorChanged event is raised.
		/// </summary>
		[Description("Gets or sets the Color of the pane.")]
		[DefaultValue(ColorChangeStyle.OnMouseUp)]
		[Category("Nevron.ColorPane")]
		public ColorChangeStyle ChangeStyle
		{
			get
			{
				return m_eColorChangeStyle;
			}
			set
			{
				m_eColorChangeStyle = value;
			}
		}

		/// <summary>
		/// Gets or sets a value whether the ColorPane can be selected(receive focus). False by default.
		/// </summary>
		[Description("Gets or sets a value whether the ColorPane can be selected(receive focus). False by default.")]
		[DefaultValue(false)]
		[Category("Nevron.ColorPane")]
		public bool Selectable
		{
			get
			{
				return(GetStyle(ControlStyles.Selectable));
			}
			set 
			{
				SetStyle(ControlStyles.Selectable, value);
				// TabStop follows the selectable style, so the pane is reached by Tab exactly when
				// it can take the focus that ProcessDialogKey needs for arrow keys.
				this.TabStop = value;
			}
		}

		#endregion

		#region Protected Methods

		/// <summary>
		/// Override from NCommandPane.
		/// Raises the MeasureCommand event.
		/// Every command gets the command size of the pane.
		/// </summary>
		/// <param name="args"></param>
        protected internal override void MeasureCommand(MeasureCommandEventArgs args)
		{
			args.Size = m_iMinCommandParentSize;
		}
		
		/// <summary>
		/// Overrides NCommandPane.DrawCommand
		/// </summary>
		/// <param name="comm"></param>
		/// <param name="g"></param>
		protected override void DrawCommand(NCommand comm, Graphics g)
		{
			g.SmoothingMode = SmoothingMode.AntiAlias;

			// get the rect
			Rectangle rectColor = comm.m_VisualState.m_Bounds;

			// create the path
			GraphicsPath path = BuildPath(rectColor);

			Color cColor = (Color)comm.m_Properties.m_Source;

			// fill the color
			m_Renderer.m_Brush.Color = cColor;
			g.FillPath(m_Renderer.m_Brush, path);
			
			path.Dispose();

			// draw a rectangle around it
			if (!comm.m_bChecked)
				return;

			// The checked swatch gets a 2-pixel outline drawn one pixel outside its fill; OnPaint
			// and SetChecked pad their rectangles for this, so a wider ring needs larger inflate
			// values there too.
			rectColor.Inflate(1, 1);

			// create the outline path
			m_Renderer.m_Pen.Width = 2;

			// The white outline is drawn shifted one pixel right and down, then the black one at
			// the original place, so the black ring sits on top and the white shows as a light
			// edge on the lower right.
			rectColor.Offset(1, 1);
			path = BuildPath(rectColor);
			
			m_Renderer.m_Pen.Color = Color.White;
			g.DrawPath(m_Renderer.m_Pen, path);

			// restore the rectangle
			rectColor.Offset(-1, -1);
			path.Dispose();

			// create the black path and draw it
			path = BuildPath(rectColor);
			
			m_Renderer.m_Pen.Color = Color.Black;
			g.DrawPath(m_Renderer.m_Pen, path);

			// The pen and brush belong to the shared renderer, so the width must go back to 1 or
			// later drawing through that renderer would use the 2-pixel pen.
			m_Renderer.m_Pen.Width = 1;
			path.Dispose();

			g.SmoothingMode = SmoothingMode.Default;
		}

		/// <summary>
		/// Raises the Paint event.
		/// We need to paint only the commands that intersect the clip rectangle.
		/// </summary>
		/// <param name="e"></param>
        protected override void OnPaint(PaintEventArgs e)
		{
			// get the clip rectangle
			Rectangle rectClip = e.ClipRectangle;
			
			// go through the commands and paint them
            NCommand comm;
			// Unchecked swatches are drawn first and the checked one last, so its outline, which
			// reaches past its bounds, is not painted over by neighbors.
			int nCount = m_Commands.Count;
			
			// draw the inactive commands first
			for (int i = 0; i < nCount; i++)
			{
				comm = m_Commands[i];
				
				// skip focused commands
				if (comm.m_bChecked)
					continue;

				// get the rect
				Rectangle rectCommand = comm.m_VisualState.m_Bounds;

				// inflate the rect - for the border
				rectCommand.Inflate(1, 1);

				// check the intersection
				if (rectCommand.IntersectsWith(rectClip))
					DrawCommand(comm, e.Graphics);
			}

			// draw the focused command last
			if (m_Focused != null)
			{
				// The focused swatch is drawn even when it lies outside the clip rectangle;
				// drawing outside the clip region has no visible effect.
				DrawCommand(m_Focused, e.Graphics);
			}
		}

		/// <summary>
		/// Moves the checked command with the arrow keys.
		/// </summary>
		/// <param name="keyData"></param>
		/// <returns></returns>
		protected override bool ProcessDialogKey(Keys keyData)
		{
			// check whether the command pane is selectable
			if (!this.Selectable)
				return base.ProcessDialogKey(keyData);

			// get the current focused index
			int nIndex = m_Focused != null ? m_Commands.IndexOf(m_Focused) : 0;

			// check which key is that
			switch (keyData)
			{
				// Right and Down both go to the next swatch and wrap from the last to the first;
				// Left and Up go back and wrap from the first to the last. With no swatch focused
				// the start index is 0, so Right selects index 1.
				case Keys.Right:
				case Keys.Down:
					nIndex++;
					if (nIndex > m_Commands.Count - 1)
						nIndex = 0;
					break;

				case Keys.Left:
				case Keys.Up:
					nIndex--;
					if (nIndex < 0)
						nIndex = m_Commands.Count - 1;
					break;

				default:
					return base.ProcessDialogKey(keyData);
			}

			// set the checked command
			SetChecked(m_Commands[nIndex]);

			// SetChecked has already raised the event in OnSelectionChanged mode, so it is raised here
			// only in OnMouseUp mode; a key press counts as a completed pick.
			if (m_eColorChangeStyle == ColorChangeStyle.OnMouseUp)
				OnColorChanged();

			return true;
		}

		/// <summary>
		/// Raises the MouseDown event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			// make the color pane focused
			if (this.Selectable)
				this.Focus();

			// create the point
			Point ptMouse = new Point(e.X, e.Y);

			// get the hit command
			NCommand comm = HitTest(ptMouse);

			// nothing down
			if (comm == null)
				return;

			// set the focused command
			SetChecked(comm);
		}

		/// <summary>
		/// Raises the MouseMove event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			// if no button is down, do the same as the NCommandPane
			if (e.Button == MouseButtons.None)
			{
				// Without a pressed button the base hover handling is kept; with a button down,
				// dragging over swatches changes the selection.
				base.OnMouseMove (e);
				return;
			}

			// create the point
			Point ptMouse = new Point(e.X, e.Y);

			// do the hit test
			NCommand comm = HitTest(ptMouse);

			// nothing down
			if (comm == null)
				return;

			// set the focused command
			SetChecked(comm);
		}	

		/// <summary>
		/// Raises the MouseUp event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			// The event fires on every release in OnMouseUp mode, even when the release does not
			// follow a change or lands outside any swatch.
			if (m_eColorChangeStyle == ColorChangeStyle.OnMouseUp)
				OnColorChanged();
		}

		/// <summary>
		/// Raises the MouseLeave event.
		/// We ignore the event, but for the tooltip, which goes
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseLeave(System.EventArgs e)
		{
			m_Mouse.m_TooltipCommand = null;
			m_TooltipManager.RemoveTooltip();
		}

		/// <summary>
		/// Virtual override
		/// </summary>
		/// <returns></returns>
		protected internal override Size GetMinSize()
		{
			// call the base
			Size size = base.GetMinSize();

			// check whether there are commands
			if (m_Commands.Count == 0)
				return size;

			// get the bounds of the first command
			Rectangle rectCommand = m_Commands[0].m_VisualState.m_Bounds;

			// calculate the padding
			float fM = rectCommand.Width / 2;
			// For a hexagon whose flat sides are left and right, fM is half the width and fN is fM
			// divided by the square root of 3. Example: a width of 21 gives integer division 21 /
			// 2 = 10, so fM = 10, fN is about 5.77, and the padding is round(23.09) = 23.
			float fN = fM / (float)Math.Sqrt(3);

			// calculate
			int nPadding = (int)Math.Round(4 * fN);

			// Neighboring hexagon swatches sit in interlocking rows, so the base width, which
			// assumes plain rectangles, is larger than needed; the padding is taken off it.
			size.Width -= nPadding;

			return size;
		}

		/// <summary>
		/// Overrides NCommandPane.HitTest
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
        protected internal override NCommand HitTest(Point pt)
		{
            NCommand comm;
			int nCount = m_Commands.Count;
			// Swatches are tested in collection order against their hexagon shape, not their
			// bounding rectangle, so a point in the corner of a rectangle can hit the neighbor
			// that interlocks with it.
			for (int i = 0; i < nCount; i++)
			{
				// get the command
				comm = m_Commands[i];

				// get the rectangle
				Rectangle rectCommand = comm.m_VisualState.m_Bounds;

				// build the path
				GraphicsPath path = BuildPath(rectCommand);

				// check whether it contains the point
				if (path.IsVisible(pt))
				{
					// Each path is disposed both on a hit and on a miss, because a GraphicsPath
					// holds native GDI+ resources.
					path.Dispose();

					// return this command
					return comm;
				}

				path.Dispose();
			}

			// not found
			return null;
		}

		#endregion

		#region NSerializable overrides

		/// <summary>
		/// Indicates whether the Size property has to be serialized.
		/// </summary>
		/// <returns></returns>
		[NObfuscatorVisible(false)]
		protected override bool ShouldSerializeCommandSize()
		{
			// check whether it was changed from the default size
			if (m_iMinCommandParentSize.Width != 21 || m_iMinCommandParentSize.Height != 21)
				return true;

			// default
			return false;
		}

		#endregion

		#region Internal Methods

		/// <summary>
		/// This method fills the collection with the default values.
		/// </summary>
		internal void BuildDefaultColorSet()
		{
			// it may take a while
			this.Suspend = true;

			NCommand comm;
			Color col;
			int i;

			// add the standard colors
			for (i = 0; i < m_arrStandardColors.Length; i++)
			{
				// create a command
				comm = new NCommand();

				// get the color
				col = m_arrStandardColors[i];

				// save the color
				comm.m_Properties.m_Source = col;

				// set the tool tip text				
				comm.m_Properties.m_sText = "RGB(" + col.R + ", " + col.G + ", " + col.B + ") HTML(" + 
					ColorTranslator.ToHtml(col) + ")";

				comm.SetSize(m_iMinCommandParentSize);

				// Each swatch stores its Color in the source slot; DrawCommand, SetChecked and
				// SetColor cast it back, so anything else put there would fail at those casts.
				m_Commands.Add(comm);
			}	

			// now add the gray scale colors
			for (i = 0; i < m_arrGrayScaleColors.Length; i++)
			{
				// create a command
				comm = new NCommand();	
		
				// get the color
				col = m_arrGrayScaleColors[i];

				// save the color
				comm.m_Properties.m_Source = col;

				// set the tool tip text
				comm.m_Properties.m_sText = "RGB(" + col.R + ", " + col.G + ", " + col.B + ") HTML(" + 
					ColorTranslator.ToHtml(col) + ")";
				comm.SetSize(m_iMinCommandParentSize);

				m_Commands.Add(comm);
			}	

			// Suspend is set back only on the normal path; if an add throws, the pane stays
			// suspended.
			this.Suspend = false;
			m_Layout.Arrange();
		}

		/// <summary>
		/// Builds a hexagon path in the given rectangle.
		/// </summary>
		/// <param name="r"></param>
		/// <returns></returns>
        internal GraphicsPath BuildPath(RectangleF r)
		{
			// create the path
			GraphicsPath path = new GraphicsPath();

			// the start angle
			float dPhi = (float)Math.PI / 6;
			
			// half width and height
			float fHalfWidth = r.Width / 2;
			float fHalfHeight = r.Height / 2;

			// the center
			float fCenterX = r.Left + fHalfWidth;
			float fCenterY = r.Top + fHalfHeight;

			// the rotation angle
			float fScale = 2 * (float)Math.PI / 6;

			// create a point array
			PointF[] arrPoints = new PointF[6];

			// Set the Points.
			for (int i = 0; i < 6; i++)
			{
				// calculate the angle
				float dA = dPhi + i * fScale;
	
				// calculate the x and y
				arrPoints[i].X = (float)Math.Round(fCenterX + (Math.Cos(dA) * fHalfWidth), 1);
				// Rounding to one decimal keeps the hexagon corners identical for every call with
				// the same rectangle, so the path used for hit testing matches the one used for
				// drawing.
				arrPoints[i].Y = (float)Math.Round(fCenterY + (Math.Sin(dA) * fHalfHeight), 1);				
			}

			// add the lines
			path.AddLines(arrPoints);

			// close all figures
			path.CloseAllFigures();

			// return the path
			return path;
		}

		/// <summary>
		/// Checks the given command and unchecks the currently checked one
		/// </summary>
		/// <param name="comm"></param>
		internal void SetChecked(NCommand comm)
		{
			// nothing to set
			if (comm == null)
				return;

			// check whether it is the same as the current focused widget
			if (m_Focused == comm)
				return;

			// Both the old and the new swatch area are repainted as one union rectangle. The old
			// bounds are inflated once here and the union once more below, so the old swatch area
			// gets 6 pixels of margin and the new one 3.
			Rectangle rectChanged = Rectangle.Empty;

			// if there is a focused command - unfocus it
			if (m_Focused != null)
			{
				m_Focused.m_bChecked = false;
				rectChanged = m_Focused.m_VisualState.m_Bounds;
				rectChanged.Inflate(3, 3);
			}

			// set the checked command
			comm.m_bChecked = true;

			// get the commands color
			m_Color = (Color)comm.m_Properties.m_Source;

			// set the focused command
			m_Focused = comm;

			// invalidate the rectangle of the focused command and the old one
			rectChanged = rectChanged != Rectangle.Empty ? Rectangle.Union(rectChanged, comm.m_VisualState.m_Bounds) : comm.m_VisualState.m_Bounds;
			rectChanged.Inflate(3, 3);

			// invalidate the changed rectangle
			Invalidate(rectChanged);
			// Update paints the change at once, so the new highlight appears right away while the
			// mouse is being dragged.
			Update();

			// In OnSelectionChanged mode every change of the checked swatch raises ColorChanged right
			// away, whether it comes from the mouse, the keys or the Color property.
			if (m_eColorChangeStyle == ColorChangeStyle.OnSelectionChanged)
				OnColorChanged();
		}

		/// <summary>
		/// Raises the ColorChanged event
		/// </summary>
		internal void OnColorChanged()
		{
			// Handlers are stored in the component's Events list under a static key object, so the
			// field costs nothing until a handler is added.
			EventHandler OnColorChanged = Events[s_EventColorChanged] as EventHandler; 
			if (OnColorChanged != null) 
				OnColorChanged(this, EventArgs.Empty);
		}

		/// <summary>
		/// This method returs true if c is contained in the pane; false otherwise.
		/// </summary>
		/// <param name="c"></param>
		/// <returns></returns>
		public bool ContainsColor(Color c)
		{
			// first search the standard color array
			int nSize = m_arrStandardColors.Length;
			for (int i = 0; i < nSize; i++)
			{
				// check for a hit
				if (NColorHelper.AreEqual(c, m_arrStandardColors[i], false))
					return true;
			}

			// next search the gray scale color array
			nSize = m_arrGrayScaleColors.Length;
			for (int i = 0; i < nSize; i++)
			{
				// check for a hit
				if (NColorHelper.AreEqual(c, m_arrGrayScaleColors[i], false))
					return true;
			}

			// no result
			return false;
		}

		/// <summary>
		/// This method just sets the color without firing any events.
		/// </summary>
		/// <param name="c"></param>
		internal void SetColor(Color c)
		{
			NCommand comm;
			int nCount;
			Color col;
			int i;

			// iterate
			for (nCount = this.m_Commands.Count, i = 0; i < nCount; i++)
			{
				comm = this.m_Commands[i];
				col = (Color)comm.m_Properties.m_Source;

				// check the result
				if (NColorHelper.AreEqual(c, col, false))
				{
					// Takes the first swatch with an equal color. Because white is in both arrays,
					// the standard white at index 63 is the one checked.
					SetChecked(comm);
					return;
				}
			}

			// check whether there are commands checked
			if (this.m_Focused != null)
			{
				// When the color is not in the palette, the old selection is cleared and the
				// pane's color falls back to white, so the Color getter does not return the
				// requested value.
				this.m_Focused.m_bChecked = false;

				// we are in this function because someone directly set the color
				// use the white by default	
				this.m_Color = Color.White;

				// invalidate the focused command
				Rectangle rectFocused = this.m_Focused.m_VisualState.m_Bounds;
				this.m_Focused = null;
				rectFocused.Inflate(3, 3);
				this.Invalidate(rectFocused);
			}
		}
		#endregion
	}
}
