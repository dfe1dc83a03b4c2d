/*
 * Supplies concrete colors for the named color schemes of an NPalette. Each protected override
 * writes DefaultColor values into the entries of the inherited m_ColorTable, and ToString reports
 * the current m_Scheme. Colors come from three sources: fixed RGB literals, the user's Windows
 * SystemColors, and shades derived through ControlPaint, NColorHelper or the Light, Dark and
 * LightLight members of entries already filled in. Many entries are copied or derived from entries
 * set a few lines earlier in the same method, so the order of assignments inside each method is
 * part of its result. Only the XP scheme branches, on the inherited m_XPThemesEnabled flag, and
 * only its themed path queries NUIRenderer for a color.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Nevron.UI;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// An implementation of the NPalette class that has overriden values for all color constants.
	/// </summary>
	[Serializable]
	public class NUIPalette : NPalette
	{
		#region Constructors

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NUIPalette()
		{
		}

		#endregion

		#region Overrides

		/// <summary>
		/// Overriden to output the current color scheme to the string.
		/// </summary>
		public override string ToString()
		{
			// The result is the fixed prefix followed by m_Scheme turned into text by string
			// concatenation. It reads nothing from m_ColorTable, so it names the scheme without
			// showing any of the colors that scheme produced.
			return "ColorScheme: " + m_Scheme;
		}

		#endregion

		#region InitColorScheme

		/// <summary>
		/// Initializes the Luna Olive color scheme.
		/// </summary>
		protected override void InitLunaOlive()
		{
			// Control is assigned first because ControlLight below and the three border entries
			// near the end read members of m_Control. Keeping this line at the top lets those
			// later reads see this scheme's control color.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(226, 231, 191);
			// Highlight is ControlPaint.Light applied to the same literal that HighlightDark
			// receives further down. The highlight is therefore one lightening step from that
			// literal, and both places must be edited together to keep that link.
			m_ColorTable.m_Highlight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(255, 214, 154));
			// HighlightText takes SystemColors.ControlText rather than SystemColors.HighlightText,
			// so highlighted text keeps the ordinary control text color from the user's Windows
			// settings.
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// ControlLight is not a literal here. It reads m_Control.LightLight, so it follows the
			// Control value set at the top of this method, unlike the Luna Blue and Luna Silver
			// schemes where ControlLight is a fixed RGB value.
			m_ColorTable.m_ControlLight.DefaultColor = m_ColorTable.m_Control.LightLight;
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(177, 192, 140);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(255, 244, 204);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(255, 214, 154);
			// The pressed pair is given as literals. CheckedLight and CheckedDark copy these two
			// entries a few lines below, so they must be assigned before those copies.
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(238, 149, 21);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(251, 230, 148);
			// CheckedLight takes PressedLight and the next line gives CheckedDark PressedDark, so
			// in this scheme checked items use the pressed colors. Editing the pressed literals
			// above also changes what these copies receive.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			// Border is the scheme's own literal. BorderLight on the next line is plain white, as
			// in most schemes here.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(116, 134, 94);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			// ControlText comes from SystemColors, so control text follows the user's Windows
			// settings even though the fills above are fixed literals.
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// A chained C# assignment evaluates m_Control.Dark once and stores that same value in
			// SelectedBorder, then ControlBorder, then EditBorder. All three borders therefore
			// match, and all depend on the Control value set at the top of the method.
			m_ColorTable.m_EditBorder.DefaultColor = m_ColorTable.m_ControlBorder.DefaultColor = m_ColorTable.m_SelectedBorder.DefaultColor = m_ColorTable.m_Control.Dark;
			// Menu is computed by NColorHelper.CalculateColor from two SystemColors with 180 as
			// the third argument. It does not use the scheme literals above, so it follows the
			// user's Windows colors.
			m_ColorTable.m_Menu.DefaultColor = NColorHelper.CalculateColor(System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control, 180);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// Window copies Menu's DefaultColor, so this line must stay below the Menu assignment
			// or it would pick up the previous scheme's menu color.
			m_ColorTable.m_Window.DefaultColor = m_ColorTable.m_Menu.DefaultColor;
			// WindowText is taken from SystemColors.WindowText, matching how ControlText and
			// MenuText above come from system settings.
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.SystemColors.WindowText;
		}
		/// <summary>
		/// Initializes the Luna Blue color scheme.
		/// </summary>
		protected override void InitLunaBlue()
		{
			// This scheme has the same shape as Luna Olive and Luna Silver and shares their
			// highlight, pressed and checked literals. The values specific to this scheme are
			// Control, ControlLight, ControlDark and Border.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(216, 231, 252);
			// The highlight is the same ControlPaint.Light of the HighlightDark literal used by
			// Luna Olive, so both schemes show the same highlight fill.
			m_ColorTable.m_Highlight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(255, 214, 154));
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// Here ControlLight is a fixed literal rather than being derived from m_Control as in
			// Luna Olive, so editing Control does not move it.
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(203, 225, 252);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(125, 165, 224);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(255, 244, 204);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(255, 214, 154);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(238, 149, 21);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(251, 230, 148);
			// The checked pair copies the pressed pair assigned just above, so the pressed lines
			// must come first.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			// Border is the scheme-specific literal. BorderLight stays white as in the other Luna
			// schemes.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(42, 102, 201);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_Menu.DefaultColor = NColorHelper.CalculateColor(System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control, 180);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.SystemColors.ControlText;
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// As in the other Luna schemes, all three border entries receive the single value read
			// from m_Control.Dark, which depends on the Control literal at the top of this method.
			m_ColorTable.m_EditBorder.DefaultColor = m_ColorTable.m_ControlBorder.DefaultColor = m_ColorTable.m_SelectedBorder.DefaultColor = m_ColorTable.m_Control.Dark;
			m_ColorTable.m_Menu.DefaultColor = NColorHelper.CalculateColor(System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control, 180);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// Window copies Menu as Menu stands after its last assignment above, so it must remain
			// below both Menu lines.
			m_ColorTable.m_Window.DefaultColor = m_ColorTable.m_Menu.DefaultColor;
			// WindowText follows the system setting, as in the other Luna schemes.
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.SystemColors.WindowText;
		}
		/// <summary>
		/// Initializes the Luna Silver color scheme.
		/// </summary>
		protected override void InitLunaSilver()
		{
			// Same layout as the other Luna schemes. Control, ControlLight, ControlDark and Border
			// carry this scheme's literals, and the highlight, pressed and checked values are
			// shared with them.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(223, 223, 234);
			m_ColorTable.m_Highlight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(255, 214, 154));
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// ControlLight is a literal here, independent of the Control value assigned above.
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(225, 226, 236);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(149, 147, 177);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(255, 244, 204);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(255, 214, 154);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(238, 149, 21);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(251, 230, 148);
			// CheckedLight and CheckedDark copy the pressed pair and so must follow the two
			// pressed assignments.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			// Border is this scheme's literal. The borders assigned a few lines below are derived
			// from Control instead of from this value.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(122, 121, 153);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// One read of m_Control.Dark feeds SelectedBorder, ControlBorder and EditBorder
			// through the chained assignment.
			m_ColorTable.m_EditBorder.DefaultColor = m_ColorTable.m_ControlBorder.DefaultColor = m_ColorTable.m_SelectedBorder.DefaultColor = m_ColorTable.m_Control.Dark;
			m_ColorTable.m_Menu.DefaultColor = NColorHelper.CalculateColor(System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control, 180);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// Window copies Menu and so depends on the Menu line directly above it.
			m_ColorTable.m_Window.DefaultColor = m_ColorTable.m_Menu.DefaultColor;
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.SystemColors.WindowText;
		}
		/// <summary>
		/// Initializes the XP color scheme.
		/// </summary>
		protected override void InitXP()
		{
			// The inherited m_XPThemesEnabled flag chooses between two ways of filling the
			// light/dark pairs. Without themes each pair receives one identical value, which gives
			// flat fills built only from SystemColors. With themes the pairs get distinct shades,
			// and the edit border is read from the renderer.
			if (!m_XPThemesEnabled)
			{
				// Both ControlLight and ControlDark get SystemColors.Control, so any gradient
				// drawn between them is a single flat color.
				m_ColorTable.m_ControlLight.DefaultColor = m_ColorTable.m_ControlDark.DefaultColor = SystemColors.Control;
				// HighlightLight and HighlightDark share one CalculateColor result from
				// SystemColors.Highlight and SystemColors.ControlLightLight with 100. The pressed
				// and checked lines below use the same two inputs and differ only in that third
				// argument, 160 and 120.
				m_ColorTable.m_HighlightLight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 100);
				m_ColorTable.m_PressedDark.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 160);
				m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_CheckedDark.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 120);
				// ControlText set here is assigned the same SystemColors.ControlText again after
				// the branch, so the final value is the same on either path.
				m_ColorTable.m_ControlText.DefaultColor = SystemColors.ControlText;
				// HighlightText set here does not survive. The shared code after the branch
				// overwrites it with SystemColors.HighlightText, so that is the value this path
				// ends with.
				m_ColorTable.m_HighlightText.DefaultColor = SystemColors.ControlText;
				// EditBorder is set to SystemColors.ControlDarkDark only on this non-themed path.
				// The themed path reads it from the renderer instead, and the code after the
				// branch does not touch it.
				m_ColorTable.m_EditBorder.DefaultColor = SystemColors.ControlDarkDark;
				// Control is SystemColors.Control on both paths, assigned separately in each
				// branch.
				m_ColorTable.m_Control.DefaultColor = SystemColors.Control;
			}
			else
			{
				// With themes enabled, ControlLight and ControlDark become two different
				// ControlPaint shades, taken from SystemColors.Control and
				// SystemColors.ControlDark, so the pair no longer collapses to one flat color.
				m_ColorTable.m_ControlLight.DefaultColor = ControlPaint.Light(SystemColors.Control);
				m_ColorTable.m_ControlDark.DefaultColor = ControlPaint.LightLight(SystemColors.ControlDark);
				// This is the same CalculateColor expression the non-themed path uses for the
				// highlight pair. The lines below derive the pressed and checked colors from it,
				// so it must run first.
				m_ColorTable.m_HighlightLight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 100);
				// This line and the three after it form a chain. PressedDark reads
				// HighlightLight.Light, PressedLight copies PressedDark, CheckedLight reads
				// PressedDark.Light, and CheckedDark copies CheckedLight. Each line depends on the
				// one before, so reordering them changes the results.
				m_ColorTable.m_PressedDark.DefaultColor = m_ColorTable.m_HighlightLight.Light;
				m_ColorTable.m_PressedLight.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
				m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedDark.Light;
				m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_CheckedLight.DefaultColor;
				// Control matches the non-themed path. The paths differ in the light/dark pairs
				// and the edit border, not in the base control color.
				m_ColorTable.m_Control.DefaultColor = SystemColors.Control;
				// The themed edit border comes from NUIRenderer.GetThemeColor for the "EDIT" class
				// with the numeric arguments shown, passing IntPtr.Zero as the first argument. Its
				// result depends on the active visual theme rather than on SystemColors.
				m_ColorTable.m_EditBorder.DefaultColor = NUIRenderer.GetThemeColor(IntPtr.Zero, "EDIT", 1, 1, 3801);
			}

			// Everything from here to the end of the method runs after either branch. Any entry
			// assigned both here and inside a branch ends with the value set here.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.SystemColors.ControlDark;
			// SelectedBorder is a ControlPaint.Dark step below the system highlight color, so the
			// selection outline follows the user's highlight setting.
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Windows.Forms.ControlPaint.Dark(System.Drawing.SystemColors.Highlight);
			// The main highlight fill is the raw system highlight, while the highlight pair set in
			// the branches is a CalculateColor result built from it.
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.SystemColors.Highlight;
			// This overrides the ControlText value the non-themed branch put into HighlightText.
			// On both paths highlighted text ends up as SystemColors.HighlightText.
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.SystemColors.HighlightText;
			// Border is SystemColors.ControlDarkDark. BorderLight on the next line is fixed white
			// whatever the system colors are.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.SystemColors.ControlDarkDark;
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			// Menu is NColorHelper.InterpolateColors of SystemColors.Menu and SystemColors.Window
			// with 0.5f. This is the only scheme in this class that feeds SystemColors.Menu into
			// the menu color.
			m_ColorTable.m_Menu.DefaultColor = NColorHelper.InterpolateColors(System.Drawing.SystemColors.Menu, System.Drawing.SystemColors.Window, 0.5f);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.SystemColors.MenuText;
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// Window is the system window color itself here, not a copy of Menu as in the Luna and
			// Standard schemes.
			m_ColorTable.m_Window.DefaultColor = System.Drawing.SystemColors.Window;
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.SystemColors.WindowText;
		}
		/// <summary>
		/// Initializes the Standard color scheme.
		/// </summary>
		protected override void InitStandard()
		{
			// Except for BorderLight, which is white, every entry in this scheme is built from
			// SystemColors or copied from an entry that was. The whole scheme therefore follows
			// the user's Windows color settings.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.SystemColors.Control;
			// Highlight uses the same CalculateColor expression with 100 that the XP scheme uses
			// for its highlight pair.
			m_ColorTable.m_Highlight.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 100);
			// As in the Luna schemes, highlighted text uses the control text color rather than
			// SystemColors.HighlightText.
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// ControlLight and ControlDark are both interpolated from SystemColors.Control, toward
			// Window with 0.5f and toward ControlDark with 0.6f.
			m_ColorTable.m_ControlLight.DefaultColor = NColorHelper.InterpolateColors(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.Window, 0.5f);
			m_ColorTable.m_ControlDark.DefaultColor = NColorHelper.InterpolateColors(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 0.6f);
			// HighlightLight, HighlightDark and PressedDark all pass SystemColors.Highlight first
			// and SystemColors.Window second. They differ only in the factor, 0.7f, 0.6f and 0.5f.
			m_ColorTable.m_HighlightLight.DefaultColor = NColorHelper.InterpolateColors(System.Drawing.SystemColors.Highlight, SystemColors.Window, 0.7f);
			m_ColorTable.m_HighlightDark.DefaultColor = NColorHelper.InterpolateColors(System.Drawing.SystemColors.Highlight, SystemColors.Window, 0.6f);
			m_ColorTable.m_PressedDark.DefaultColor = NColorHelper.InterpolateColors(System.Drawing.SystemColors.Highlight, SystemColors.Window, 0.5f);
			// PressedLight passes the two colors in the opposite order, Window first and Highlight
			// second, with 0.2f. Compare its factor with those above only with that swap in mind.
			m_ColorTable.m_PressedLight.DefaultColor = NColorHelper.InterpolateColors(SystemColors.Window, System.Drawing.SystemColors.Highlight, 0.2f);
			// CheckedLight is a CalculateColor result with 60, and the next line copies it into
			// CheckedDark, so checked items get one flat color.
			m_ColorTable.m_CheckedLight.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 60);
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_CheckedLight.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.SystemColors.ControlDarkDark;
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			// ControlBorder and Border both take SystemColors.ControlDarkDark. SelectedBorder uses
			// the raw system highlight.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.SystemColors.ControlDarkDark;
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.SystemColors.Highlight;
			// Menu uses the same CalculateColor inputs as the Luna schemes but with 200 instead of
			// 180.
			m_ColorTable.m_Menu.DefaultColor = NColorHelper.CalculateColor(System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control, 200);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.SystemColors.ControlText;
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.SystemColors.ControlText;
			// EditBorder is SystemColors.ControlDark, one step lighter in the system palette than
			// the ControlDarkDark used for the other borders.
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.SystemColors.ControlDark;
			// Window copies Menu and must therefore stay below the Menu assignment.
			m_ColorTable.m_Window.DefaultColor = m_ColorTable.m_Menu.DefaultColor;
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.SystemColors.WindowText;
		}
		/// <summary>
		/// Initializes the Longhorn color scheme.
		/// </summary>
		protected override void InitLonghorn()
		{
			// ControlLight and ControlDark are ControlPaint.Light and ControlPaint.Dark of the
			// same RGB literal that HighlightLight and Highlight receive below, so they bracket
			// that value.
			m_ColorTable.m_ControlLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(80, 80, 80));
			m_ColorTable.m_ControlDark.DefaultColor = System.Windows.Forms.ControlPaint.Dark(System.Drawing.Color.FromArgb(80, 80, 80));
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(80, 80, 80);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(60, 60, 60);
			// PressedDark reads HighlightDark.Dark and the next line reads HighlightLight.Light,
			// so both depend on the two highlight literals just above and must follow them.
			m_ColorTable.m_PressedDark.DefaultColor = m_ColorTable.m_HighlightDark.Dark;
			m_ColorTable.m_PressedLight.DefaultColor = m_ColorTable.m_HighlightLight.Light;
			// CheckedLight takes HighlightDark and CheckedDark takes HighlightLight, so the
			// checked pair is the highlight pair with its ends swapped.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_HighlightLight.DefaultColor;
			// Border reads ControlDark.Dark, so it depends on the ControlDark assignment at the
			// top of the method.
			m_ColorTable.m_Border.DefaultColor = m_ColorTable.m_ControlDark.Dark;
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.Black;
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.Black;
			// SelectedBorder uses the same literal that HighlightText receives at the end of the
			// method, and the two must be edited together to stay matched.
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(255, 223, 127);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(91, 91, 91);
			// MenuText, ControlText and WindowText are all white in this scheme, set against the
			// low-valued control, menu and window literals.
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.White;
			// Control is set late here, but Window two lines below reads Control.Light, so this
			// line must stay above that one.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(90, 90, 90);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.White;
			// Window is derived from Control rather than given as a literal.
			m_ColorTable.m_Window.DefaultColor = m_ColorTable.m_Control.Light;
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.White;
			// Highlight repeats the HighlightLight literal as a fresh value instead of copying the
			// entry.
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(80, 80, 80);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(255, 223, 127);
		}
		/// <summary>
		/// Initializes the Energy color scheme.
		/// </summary>
		protected override void InitEnergy()
		{
			// This scheme mixes literals with derived shades. HighlightLight, Border,
			// ControlBorder, Menu, the checked pair and Highlight all read entries assigned
			// earlier in the method.
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(255, 208, 168);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(248, 182, 93);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(255, 60, 71);
			// HighlightLight reads HighlightDark.Light, so HighlightDark must be assigned first,
			// as it is on the line above.
			m_ColorTable.m_HighlightLight.DefaultColor = m_ColorTable.m_HighlightDark.Light;
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(187, 80, 61);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(207, 123, 98);
			// As in Longhorn, the checked pair takes the highlight pair with its ends swapped.
			// CheckedLight gets HighlightDark and CheckedDark gets HighlightLight.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_HighlightLight.DefaultColor;
			// Border and ControlBorder both read ControlDark.Dark and so match whenever
			// ControlDark changes.
			m_ColorTable.m_Border.DefaultColor = m_ColorTable.m_ControlDark.Dark;
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_ControlBorder.DefaultColor = m_ColorTable.m_ControlDark.Dark;
			// EditBorder is a standalone literal that does not follow ControlDark like the other
			// borders.
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(124, 20, 25);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.Black;
			// Menu reads ControlDark.LightLight, tying the menu fill to the ControlDark literal at
			// the top.
			m_ColorTable.m_Menu.DefaultColor = m_ColorTable.m_ControlDark.LightLight;
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.Black;
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(246, 178, 131);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.Black;
			// Window is ControlPaint.Light of a literal used nowhere else in this scheme.
			m_ColorTable.m_Window.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(250, 123, 129));
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.Black;
			// Highlight copies HighlightDark, so the main highlight and the dark end of the
			// highlight pair are the same color.
			m_ColorTable.m_Highlight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor;
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.White;
		}
		/// <summary>
		/// Initializes the Lilac color scheme.
		/// </summary>
		protected override void InitLilac()
		{
			// Like Energy, this scheme derives several entries from earlier ones, so the
			// assignment order matters.
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(248, 175, 248);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(193, 78, 145);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(171, 62, 171);
			// HighlightLight reads HighlightDark.Light and must follow the HighlightDark line
			// above.
			m_ColorTable.m_HighlightLight.DefaultColor = m_ColorTable.m_HighlightDark.Light;
			// PressedDark repeats HighlightDark's literal as a separate value, so the two must be
			// edited together to stay equal.
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(171, 62, 171);
			// PressedLight reads PressedDark.Dark, so it depends on the line above.
			m_ColorTable.m_PressedLight.DefaultColor = m_ColorTable.m_PressedDark.Dark;
			// The checked pair takes the highlight pair with its ends swapped, the same pattern as
			// Energy and Longhorn.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_HighlightLight.DefaultColor;
			// Border and ControlBorder both read ControlDark.Dark.
			m_ColorTable.m_Border.DefaultColor = m_ColorTable.m_ControlDark.Dark;
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_ControlBorder.DefaultColor = m_ColorTable.m_ControlDark.Dark;
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.Black;
			// EditBorder is ControlPaint.Dark of the HighlightDark literal, written out again
			// rather than read from the entry.
			m_ColorTable.m_EditBorder.DefaultColor = System.Windows.Forms.ControlPaint.Dark(System.Drawing.Color.FromArgb(171, 62, 171));
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(247, 179, 200);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.Black;
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(247, 152, 156);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.Black;
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(252, 206, 218);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.Black;
			// Highlight copies HighlightDark, and highlighted text is white.
			m_ColorTable.m_Highlight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor;
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.White;
		}
		/// <summary>
		/// Initializes the Blue color scheme.
		/// </summary>
		protected override void InitBlue()
		{
			// ControlLight is ControlPaint.Light of the literal that Control and PressedLight also
			// receive below, and ControlDark on the next line is read back from ControlLight.Dark.
			m_ColorTable.m_ControlLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(34, 51, 109));
			// ControlDark depends on ControlLight, so this line must stay below it.
			m_ColorTable.m_ControlDark.DefaultColor = m_ColorTable.m_ControlLight.Dark;
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(43, 58, 156);
			// HighlightLight reads HighlightDark.Light and must follow the HighlightDark line.
			m_ColorTable.m_HighlightLight.DefaultColor = m_ColorTable.m_HighlightDark.Light;
			// Here PressedLight is the literal and PressedDark is derived from it through
			// PressedLight.Light. That is the reverse of the usual order, and these two lines must
			// keep this order.
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(34, 51, 109);
			m_ColorTable.m_PressedDark.DefaultColor = m_ColorTable.m_PressedLight.Light;
			// The checked pair takes the highlight pair with its ends swapped.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_HighlightLight.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(14, 29, 56);
			// BorderLight is a literal here instead of the white most schemes use.
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(98, 111, 129);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.Black;
			// EditBorder and SelectedBorder are white, while ControlBorder above is black.
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_Menu.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(88, 125, 187));
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.Black;
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(34, 51, 109);
			// ControlText and WindowText are white. MenuText above is black because Menu is a
			// lightened shade.
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(88, 125, 187);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.White;
			// Highlight repeats the HighlightDark literal rather than copying the entry.
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(43, 58, 156);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.White;
		}
		/// <summary>
		/// Initializes the Gold color scheme.
		/// </summary>
		protected override void InitGold()
		{
			// Nearly every value here is a literal. The exceptions are the copied checked pair and
			// the border copies, plus Menu, which is derived with ControlPaint.LightLight.
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 175);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(239, 210, 108);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 186);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(255, 240, 124);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(196, 187, 109);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(255, 246, 126);
			// The checked pair copies the pressed pair and so must follow the two pressed
			// assignments.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(74, 66, 46);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(118, 103, 52);
			// SelectedBorder and EditBorder copy ControlBorder, so all three borders match and the
			// ControlBorder line must come first.
			m_ColorTable.m_SelectedBorder.DefaultColor = m_ColorTable.m_ControlBorder.DefaultColor;
			m_ColorTable.m_EditBorder.DefaultColor = m_ColorTable.m_ControlBorder.DefaultColor;
			// Menu is ControlPaint.LightLight of a literal, the strongest of ControlPaint's
			// standard lightening steps.
			m_ColorTable.m_Menu.DefaultColor = System.Windows.Forms.ControlPaint.LightLight(System.Drawing.Color.FromArgb(240, 209, 107));
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.Black;
			// Control, ControlDark and Highlight share one literal, each written out separately.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(239, 210, 108);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.Black;
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 180);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(58, 44, 23);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(239, 210, 108);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.Black;

		}
		/// <summary>
		/// Initializes the Popcorn color scheme.
		/// </summary>
		protected override void InitPopcorn()
		{
			// All values here are literals apart from the copied checked pair. ControlDark and
			// PressedLight share one literal.
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(255, 250, 235);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(235, 225, 212);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(255, 245, 230);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(230, 220, 210);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(187, 179, 168);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(235, 225, 212);
			// The checked pair copies the pressed pair assigned just above.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(171, 147, 119);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.White;
			// ControlBorder and SelectedBorder use the same literal, written twice.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(150, 126, 101);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(150, 126, 101);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(133, 126, 119);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(252, 252, 244);
			// MenuText and ControlText share a literal rather than plain black.
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(108, 72, 37);
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 244);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(108, 72, 37);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 248, 233);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(91, 75, 57);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(246, 222, 181);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(90, 23, 0);
		}
		/// <summary>
		/// Initializes the Arctic color scheme.
		/// </summary>
		protected override void InitArctic()
		{
			// All values are literals apart from the copied checked pair.
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(219, 226, 242);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(171, 179, 198);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(191, 199, 215);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(165, 172, 193);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(121, 131, 153);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(160, 169, 189);
			// The checked pair copies the pressed pair, so the pressed lines must come first.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(67, 72, 86);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(158, 166, 182);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(44, 48, 57);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(97, 105, 125);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(76, 82, 98);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(226, 234, 245);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(44, 48, 57);
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(204, 212, 229);
			// ControlText is the named Color.Black, while HighlightText below is FromArgb(0, 0,
			// 0). They draw the same, but System.Drawing.Color equality also compares the
			// named-color state, so the two are not equal under ==.
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.Black;
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(238, 240, 243);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(28, 30, 36);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(161, 174, 207);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Fancy color scheme.
		/// </summary>
		protected override void InitFancy()
		{
			// All values are literals apart from the copied checked pair, and Control is set first
			// without any later line reading it.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(237, 255, 136);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(254, 254, 139);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(145, 196, 93);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(2, 64, 126);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(148, 244, 255);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(109, 179, 255);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(34, 130, 202);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(42, 163, 253);
			// The checked pair copies the pressed pair assigned just above.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(77, 101, 31);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(148, 255, 112);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(133, 125, 67);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(110, 152, 74);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(59, 141, 117);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(117, 192, 255);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 47, 103);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(243, 247, 101);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(4, 67, 85);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(163, 219, 102);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(49, 65, 20);
		}
		/// <summary>
		/// Initializes the GrayScale color scheme.
		/// </summary>
		protected override void InitGrayScale()
		{
			// Every entry is a literal with equal red, green and blue channels, or a copy of one,
			// so the whole scheme is made of neutral shades.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(225, 225, 225);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(248, 248, 248);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(203, 203, 203);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(241, 241, 241);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(193, 193, 193);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(179, 179, 179);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(225, 225, 225);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(67, 67, 67);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(236, 236, 236);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(129, 129, 129);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(80, 80, 80);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(107, 107, 107);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(235, 235, 235);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(244, 244, 244);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(27, 27, 27);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(214, 214, 214);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Gray and Citrus color scheme.
		/// </summary>
		protected override void InitGrayAndCitrus()
		{
			// Most literals match the GrayScale scheme. Control differs, and the borders, Menu,
			// Window, WindowText and Highlight carry this scheme's own values.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(217, 217, 217);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(248, 248, 248);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(203, 203, 203);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(241, 241, 241);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(193, 193, 193);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(179, 179, 179);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(225, 225, 225);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			// Border and BorderLight use the same two literals as the Exotic scheme.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(177, 101, 12);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 200, 24);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(149, 149, 149);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(141, 80, 8);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(107, 107, 107);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(186, 186, 186);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			// Window is a saturated literal with white WindowText, while the menu and controls use
			// the gray values above.
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(249, 139, 0);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(255, 224, 0);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Exotic color scheme.
		/// </summary>
		protected override void InitExotic()
		{
			// All values are literals apart from the copied checked pair.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(252, 217, 201);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(255, 234, 207);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(249, 145, 39);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(241, 133, 86);
			// HighlightDark and PressedDark share one literal, each written out separately.
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(235, 95, 35);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(235, 95, 35);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(245, 174, 144);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(177, 101, 12);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 200, 24);
			// ControlBorder, SelectedBorder and EditBorder each have a separate literal in this
			// scheme.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(89, 98, 153);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(210, 94, 44);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(62, 104, 162);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(253, 239, 234);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(240, 241, 249);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(238, 111, 57);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
		/// <summary>
		/// Initializes the Ocean color scheme.
		/// </summary>
		protected override void InitOcean()
		{
			// All values are literals apart from the copied checked pair. ControlDark and
			// Highlight share one literal.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(220, 238, 233);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(251, 253, 253);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(164, 210, 198);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(250, 252, 251);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(169, 213, 202);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(143, 201, 183);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(249, 251, 251);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			// Border, ControlBorder and EditBorder share one literal, each written out separately.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(65, 131, 111);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(65, 131, 111);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(107, 182, 159);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(65, 131, 111);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(238, 247, 244);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(164, 210, 198);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Rosemary color scheme.
		/// </summary>
		protected override void InitRosemary()
		{
			// Control and the highlight and pressed entries are literals, while ControlLight and
			// ControlDark are ControlPaint.Light of literals with the default lightening.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(255, 173, 173);
			m_ColorTable.m_ControlLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(255, 196, 196));
			m_ColorTable.m_ControlDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(243, 91, 91));
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(101, 19, 19);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(245, 124, 124);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(243, 91, 91);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(198, 93, 93);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(243, 103, 103);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(171, 13, 13);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			// ControlBorder and SelectedBorder share a literal.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(200, 56, 56);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(200, 56, 56);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(187, 43, 43);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(250, 204, 204);
			// MenuText uses the named Color.Brown, the only named non-system color in this scheme.
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.Brown;
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 225, 225);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(161, 13, 13);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(245, 120, 120);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
		/// <summary>
		/// Initializes the Desert color scheme.
		/// </summary>
		protected override void InitDesert()
		{
			// Most fills pass a literal through the float overload of ControlPaint.Light. Its
			// second argument sets how far toward the LightLight shade the result goes, so 0.3f
			// here lightens less than 0.5f on the Menu line.
			m_ColorTable.m_Control.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(210, 206, 186), 0.3f);
			// ControlLight uses the one-argument ControlPaint.Light, the default lightening step,
			// instead of a percentage.
			m_ColorTable.m_ControlLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(224, 222, 208));
			m_ColorTable.m_ControlDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(191, 185, 155), 0.3f);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(210, 203, 165));
			m_ColorTable.m_HighlightDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(173, 163, 122));
			// PressedDark uses 0.2f and PressedLight 0.3f, each on its own literal.
			m_ColorTable.m_PressedDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(134, 124, 86), 0.2f);
			m_ColorTable.m_PressedLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(185, 178, 146), 0.3f);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(115, 83, 51);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(135, 108, 79);
			// SelectedBorder and EditBorder share one literal.
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(121, 114, 76);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(121, 114, 76);
			m_ColorTable.m_Menu.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(226, 222, 202), 0.5f);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(241, 239, 226);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			// Highlight lightens its literal by 0.4f with the float overload.
			m_ColorTable.m_Highlight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(189, 180, 140), 0.4f);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Lake color scheme.
		/// </summary>
		protected override void InitLake()
		{
			// Control, ControlLight and the pressed and highlight shades use the float overload of
			// ControlPaint.Light with the percentages shown, and the remaining values are
			// literals.
			m_ColorTable.m_Control.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(165, 220, 204), 0.4f);
			m_ColorTable.m_ControlLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(197, 233, 222), 0.4f);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(98, 194, 165);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(174, 198, 232);
			// HighlightDark is lightened by 0.3f, while HighlightLight above is a plain literal.
			m_ColorTable.m_HighlightDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(100, 146, 214), 0.3f);
			m_ColorTable.m_PressedDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(73, 127, 206), 0.4f);
			m_ColorTable.m_PressedLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(130, 167, 223), 0.5f);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(51, 133, 109);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(48, 120, 98);
			// SelectedBorder and EditBorder share a literal.
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(62, 104, 162);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(62, 104, 162);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(233, 248, 243);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			// Window is NColorHelper.InterpolateColors of two literals with 0.1f. The first
			// literal equals Menu's value above but is written out again, so editing Menu alone
			// does not move Window.
			m_ColorTable.m_Window.DefaultColor = NColorHelper.InterpolateColors(System.Drawing.Color.FromArgb(233, 248, 243), System.Drawing.Color.FromArgb(124, 207, 182), 0.1f);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(190, 208, 235);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Wood color scheme.
		/// </summary>
		protected override void InitWood()
		{
			// All values are literals except PressedLight, Menu and the copied checked pair.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(229, 203, 177);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(240, 225, 209);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(212, 170, 128);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(205, 157, 108);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(195, 142, 89);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(174, 118, 61);
			// PressedLight lightens PressedDark's literal by 0.5f but repeats the literal instead
			// of reading the entry, so both lines must be edited together.
			m_ColorTable.m_PressedLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(174, 118, 61), 0.5f);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(125, 92, 59);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(127, 92, 56);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(115, 83, 51);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(167, 120, 73);
			// Menu lightens its literal by 0.6f.
			m_ColorTable.m_Menu.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(231, 222, 213), 0.6f);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(250, 244, 239);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(187, 128, 69);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
		/// <summary>
		/// Initializes the Carrotine color scheme.
		/// </summary>
		protected override void InitCarrotine()
		{
			// Most entries are literals. ControlDark, PressedDark, Menu and Highlight are
			// lightened with the float overload, and PressedLight is derived from PressedDark.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(255, 225, 187);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(255, 234, 207);
			// ControlDark is ControlPaint.Light of its literal with 0.4f.
			m_ColorTable.m_ControlDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(250, 150, 17), 0.4f);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(216, 236, 214);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(127, 179, 123);
			m_ColorTable.m_PressedDark.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(77, 148, 75), 0.4f);
			// PressedLight reads PressedDark.DefaultColor from the entry, so it follows the line
			// above and must stay below it.
			m_ColorTable.m_PressedLight.DefaultColor = System.Windows.Forms.ControlPaint.LightLight(m_ColorTable.m_PressedDark.DefaultColor);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(44, 114, 44);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(31, 120, 31);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(94, 124, 94);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(224, 145, 39);
			m_ColorTable.m_Menu.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(255, 234, 207), 0.4f);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 247, 234);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			// Highlight lightens the HighlightDark literal by 0.7f but repeats the literal rather
			// than reading the entry.
			m_ColorTable.m_Highlight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(127, 179, 123), 0.7f);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Gnome color scheme.
		/// </summary>
		protected override void InitGnome()
		{
			// Control, ControlLight, ControlDark and Menu all share one literal, and each
			// light/dark pair below is set to equal values, so fills drawn between the two ends of
			// a pair are flat.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(230, 230, 230);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(230, 230, 230);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(230, 230, 230);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			// HighlightLight and HighlightDark are equal, as are the pressed pair on the following
			// lines.
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(240, 240, 240);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(240, 240, 240);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(204, 204, 204);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(204, 204, 204);
			// The checked pair is given its own equal literals instead of copying the pressed
			// pair, so changing the pressed values leaves checked items unchanged.
			m_ColorTable.m_CheckedLight.DefaultColor = System.Drawing.Color.FromArgb(250, 250, 250);
			m_ColorTable.m_CheckedDark.DefaultColor = System.Drawing.Color.FromArgb(250, 250, 250);
			// Border is a literal unlike the neutral values around it, while ControlBorder,
			// SelectedBorder and EditBorder are neutral.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(68, 100, 172);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(153, 153, 153);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(92, 92, 92);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(82, 82, 82);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(230, 230, 230);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(214, 214, 214);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Strawberry color scheme.
		/// </summary>
		protected override void InitStrawberry()
		{
			// All values here are literals, including the checked pair, which repeats the pressed
			// pair's values instead of copying the entries.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(163, 221, 203);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(197, 233, 222);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(124, 207, 182);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(85, 187, 158);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(51, 133, 109);
			// The pressed pair uses literals distinct from the control and highlight families
			// above.
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(210, 51, 62);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(234, 143, 150);
			// CheckedLight and CheckedDark equal PressedLight and PressedDark by value only.
			// Editing the pressed literals does not change the checked pair.
			m_ColorTable.m_CheckedLight.DefaultColor = System.Drawing.Color.FromArgb(234, 143, 150);
			m_ColorTable.m_CheckedDark.DefaultColor = System.Drawing.Color.FromArgb(210, 51, 62);
			// Border and SelectedBorder share one literal, and ControlBorder and EditBorder share
			// another.
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(150, 65, 71);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(48, 120, 98);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(150, 65, 71);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(48, 120, 98);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(221, 240, 234);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(233, 248, 243);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(220, 90, 99);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
		/// <summary>
		/// Initializes the Corporate color scheme.
		/// </summary>
		protected override void InitCorporate()
		{
			// Mostly literals. ControlDark and PressedLight are derived with ControlPaint from the
			// same literal that PressedDark holds.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(250, 250, 250);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(252, 255, 253);
			// ControlDark is ControlPaint.LightLight of the literal that PressedDark receives
			// below, written out again.
			m_ColorTable.m_ControlDark.DefaultColor = System.Windows.Forms.ControlPaint.LightLight(System.Drawing.Color.FromArgb(100, 116, 131));
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(197, 202, 206);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(89, 106, 126);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(100, 116, 131);
			// The float overload with 1f asks ControlPaint.Light for the full range toward the
			// LightLight shade, applied to the PressedDark literal.
			m_ColorTable.m_PressedLight.DefaultColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.Color.FromArgb(100, 116, 131), 1f);
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(152, 149, 130);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(89, 73, 40);
			// ControlBorder and EditBorder share one literal.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(85, 99, 112);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(63, 70, 76);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(85, 99, 112);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(251, 251, 251);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(108, 126, 146);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
		/// <summary>
		/// Initializes the NevronDefault color scheme.
		/// </summary>
		protected override void InitNevronDefault()
		{ 
			// Mostly literals. The pressed pair and Border share one base literal, and Highlight
			// is derived from the named Color.Orange.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(245, 245, 245);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(253, 234, 212);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(251, 200, 142);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(252, 252, 252);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(215, 215, 215);
			// PressedDark, the PressedLight derivation on the next line and Border all use the
			// same literal. Change all three to keep them matched.
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(255, 153, 0);
			m_ColorTable.m_PressedLight.DefaultColor = System.Windows.Forms.ControlPaint.LightLight(System.Drawing.Color.FromArgb(255, 153, 0));
			// The checked pair copies the pressed pair.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(255, 153, 0);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			// ControlBorder and SelectedBorder share one literal, and EditBorder has its own.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(128, 128, 128);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(128, 128, 128);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(151, 151, 151);
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			// Highlight is ControlPaint.LightLight of the named Color.Orange rather than an RGB
			// literal.
			m_ColorTable.m_Highlight.DefaultColor = System.Windows.Forms.ControlPaint.LightLight(System.Drawing.Color.Orange);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
		/// <summary>
		/// Initializes the Sunset color scheme.
		/// </summary>
		protected override void InitSunset()
		{
			// All values are literals apart from the copied checked pair.
			m_ColorTable.m_Control.DefaultColor = System.Drawing.Color.FromArgb(241, 221, 185);
			m_ColorTable.m_ControlLight.DefaultColor = System.Drawing.Color.FromArgb(250, 243, 230);
			m_ColorTable.m_ControlDark.DefaultColor = System.Drawing.Color.FromArgb(224, 180, 97);
			m_ColorTable.m_ControlText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_HighlightLight.DefaultColor = System.Drawing.Color.FromArgb(254, 204, 153);
			m_ColorTable.m_HighlightDark.DefaultColor = System.Drawing.Color.FromArgb(236, 134, 10);
			m_ColorTable.m_PressedDark.DefaultColor = System.Drawing.Color.FromArgb(184, 104, 8);
			m_ColorTable.m_PressedLight.DefaultColor = System.Drawing.Color.FromArgb(251, 187, 121);
			// The checked pair copies the pressed pair assigned just above.
			m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
			m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor;
			m_ColorTable.m_Border.DefaultColor = System.Drawing.Color.FromArgb(144, 13, 0);
			m_ColorTable.m_BorderLight.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
			// ControlBorder and EditBorder share one literal, and SelectedBorder has its own.
			m_ColorTable.m_ControlBorder.DefaultColor = System.Drawing.Color.FromArgb(175, 126, 35);
			m_ColorTable.m_SelectedBorder.DefaultColor = System.Drawing.Color.FromArgb(189, 101, 6);
			m_ColorTable.m_EditBorder.DefaultColor = System.Drawing.Color.FromArgb(175, 126, 35);
			// Menu and Window share one literal, each written out separately, so both must be
			// edited to keep them equal.
			m_ColorTable.m_Menu.DefaultColor = System.Drawing.Color.FromArgb(251, 247, 237);
			m_ColorTable.m_MenuText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Window.DefaultColor = System.Drawing.Color.FromArgb(251, 247, 237);
			m_ColorTable.m_WindowText.DefaultColor = System.Drawing.Color.FromArgb(0, 0, 0);
			m_ColorTable.m_Highlight.DefaultColor = System.Drawing.Color.FromArgb(216, 133, 47);
			m_ColorTable.m_HighlightText.DefaultColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}

		#endregion
    }
}
