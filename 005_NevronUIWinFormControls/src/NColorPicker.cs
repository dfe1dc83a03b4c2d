/*
 * A WinForms user control for picking a color. It has four tabs: a standard color pane, sorted web
 * and system color lists, and a custom page with a hue/saturation pool, a luminance bar, RGB bars
 * and text boxes, and an HTML text box. An alpha scroll bar sits below the tabs and can be hidden.
 * The current color is kept in m_Color. Each input handler writes m_Color, pushes it back out to
 * the other inputs through UpdateComponents, UpdateRGBSControls and UpdateLuminanceBar, and then
 * raises ColorChanged through OnColorChanged. The shared counter m_SetColorState is raised around
 * every write to a child control, so the change events those writes cause return early instead of
 * feeding back.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security;
using Nevron.Utility;
namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This control is used to display a color picker.
	/// </summary>	
	[ToolboxBitmap(typeof(NColorPicker), "Resources.ToolboxBitmaps.NColorPicker.bmp")]
	[Designer(typeof(NColorPickerDesigner))]
	[LicenseProvider(typeof(NLicenseProvider))]
	public class NColorPicker : UserControl
	{
		internal NTabControl m_TabControl;
		internal NTabPage tabPage_Standard;
		internal NTabPage tabPage_Web;
		internal NTabPage tabPage_System;
		internal NTabPage m_CustomColorPanel;
		private NColorListBox m_WebColorListBox;
		private NLuminanceBar m_LuminanceBar;
		private NColorPool m_ColorPool;
		private NColorListBox m_SystemColorsListBox;
		internal NColorPane m_ColorPane;
		private System.Windows.Forms.Label label1;
		private NTextBox m_RedTextBox;
		private NTextBox m_GreenTextBox;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private NTextBox m_BlueTextBox;
		private NColorBar m_RedColorBar;
		private NColorBar m_GreenColorBar;
		private NColorBar m_BlueColorBar;
		/// <summary>
		/// Current color; the child controls are synchronized from this value rather than the
		/// reverse.
		/// </summary>
		internal Color m_Color;
		/// <summary>
		/// Nesting depth of in-progress updates; any nonzero value makes every input handler return
		/// immediately.
		/// </summary>
		internal int m_SetColorState;
		private NTextBox m_HtmlTextBox;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Panel HtmlPanel;
		private System.Windows.Forms.Panel ColorPanel;
		private System.Windows.Forms.Panel ColorTextPanel;
		private System.Windows.Forms.Panel ColorBarPanel;
		private System.Windows.Forms.Panel LuminancePanel;
		private System.Windows.Forms.Panel ColorPoolPanel;
		private NGroupBox m_AlphaGroupBox;
		private NHScrollBar m_AlphaScrollBar;
		private System.Windows.Forms.Panel m_TransparencyPanel;
		/// <summary>
		/// Key for the ColorChanged handler in the inherited Events list; created once by the
		/// static constructor.
		/// </summary>
		private static object EventColorChanged;
		private System.ComponentModel.Container components = null;

		public NColorPicker()
		{
			LicenseManager.IsValid(GetType());


			InitializeComponent();
			// Replaces the SolidColor background assigned in InitializeComponent.
			m_ColorPane.BackgroundType = BackgroundType.Transparent;
			m_SetColorState = 0;
			m_WebColorListBox.Sorted = true;
			m_SystemColorsListBox.Sorted = true;
			m_WebColorListBox.PopulateWebColors();
			m_SystemColorsListBox.PopulateSystemColors();
			m_ColorPane.BackgroundType = BackgroundType.Transparent;
		}
		static NColorPicker()
		{
			EventColorChanged = new object();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if(components != null)
					components.Dispose();
				OnDispose();
			}
			base.Dispose (disposing);
		}
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad (e);

			// Input handlers are attached only at load, so the list population and designer setup
			// in the constructor do not run them.
			OnInitialize ();

			m_TabControl.ShowFocusRect = false;

			
			// init text box input mode
			m_RedTextBox.InputMode = 
				m_GreenTextBox.InputMode = 
				m_BlueTextBox.InputMode = TextBoxInputMode.NumericInteger;

			// Three digits still allow values up to 999; Color.FromArgb throws above 255, and the
			// text box handlers catch that and keep the previous color.
			m_RedTextBox.MaxLength = 
				m_GreenTextBox.MaxLength = 
				m_BlueTextBox.MaxLength = 3;

			// With no color assigned yet, the picker starts at opaque white, which SetColor also
			// uses to choose the tab.
			if(m_Color == Color.Empty || Color == Color.Transparent)
				SetColor (Color.FromArgb (255,255,255));

		}
		public event System.EventHandler ColorChanged 
		{
			add 
			{	base.Events.AddHandler( EventColorChanged, value );}
			remove
			{	base.Events.RemoveHandler( EventColorChanged, value );}
		}
		#region Methods

		/// <summary>
		/// Chooses the tab that can show c. System colors are checked before named ones because
		/// known system colors also report IsNamedColor. A color that is neither but appears on the
		/// standard pane goes to tab 0; anything else is custom and moves to tab 3 inside
		/// UpdateComponents, without raising ColorChanged.
		/// </summary>
		internal void SetColor (Color c)
		{
			m_Color = c;
			m_AlphaScrollBar.Value = c.A;
			m_AlphaGroupBox.Text = "Transparency: " + c.A.ToString ();
			bool custom = false;
			if(c.IsSystemColor)
			{
				m_TabControl.SelectedIndex = 2;
				m_SystemColorsListBox.Color = c;
			}
			else if(c.IsNamedColor)
			{
				m_TabControl.SelectedIndex = 1;
				m_WebColorListBox.Color = c;
			}
			else if(m_ColorPane.ContainsColor (c))
			{
				m_TabControl.SelectedIndex = 0;
				m_ColorPane.SetColor (c);
			}
			else
			{
				custom = true;
			}
			UpdateComponents (custom, false);
		}
		internal void OnInitialize()
		{
			m_ColorPane.ColorChanged += new System.EventHandler (OnColorPaneColorChanged);
			m_ColorPool.ColorChanged += new System.EventHandler (OnColorPoolColorChanged);
			m_TabControl.SelectedTabChanged += new System.EventHandler (OnSelectedTabChanged);
			m_SystemColorsListBox.SelectedIndexChanged += new System.EventHandler (OnSystemColorsColorChanged);
			m_WebColorListBox.SelectedIndexChanged += new System.EventHandler (OnWebColorsColorChanged);
			m_RedColorBar.ValueChanged += new System.EventHandler (OnRedColorBarValueChanged);
			m_GreenColorBar.ValueChanged += new System.EventHandler (OnGreenColorBarValueChanged);
			m_BlueColorBar.ValueChanged += new System.EventHandler (OnBlueColorBarValueChanged);
			m_LuminanceBar.ValueChanged += new System.EventHandler (OnLuminanceBarValueChanged);
			m_RedTextBox.TextChanged += new System.EventHandler (OnRedTextBoxTextChanged);
			m_GreenTextBox.TextChanged += new System.EventHandler (OnGreenTextBoxTextChanged);
			m_BlueTextBox.TextChanged += new System.EventHandler (OnBlueTextBoxTextChanged);
		}
		internal void OnDispose()
		{
		}
		internal void CreatePreview()
		{
		}
		/// <summary>
		/// Re-synchronizes the pool, RGB controls and luminance bar from m_Color under the guard.
		/// The guard is released before ColorChanged is raised, so a listener that assigns Color is
		/// not ignored. setIndex selects the Custom tab, index 3.
		/// </summary>
		internal void UpdateComponents (bool setIndex, bool raiseEvent)
		{
			m_SetColorState ++;
			
			// The scroll bar value replaces the color's alpha; SetColor sets the scroll bar to c.A
			// first, so a programmatic color keeps its own alpha.
			if(CanEditAlpha)
				m_Color = Color.FromArgb (m_AlphaScrollBar.Value, m_Color);

			// GetBrightness is the HSL lightness in 0..1, so the pool gets luminance before the
			// color itself.
			m_ColorPool.Luminance = m_Color.GetBrightness();			
			m_ColorPool.SetColor (m_Color, false);

			// Update ui
			UpdateRGBSControls ();
			UpdateLuminanceBar (true);

			m_SetColorState --;

			if(raiseEvent)
				OnColorChanged ();

			if(setIndex)
				m_TabControl.SelectedIndex = 3;
		}
		/// <summary>
		/// Writes each channel to its text box and bar. The HTML text is built from an opaque RGB
		/// copy, so alpha never appears there; for example (255,0,0) gives "#FF0000" because
		/// FromArgb colors are not known colors.
		/// </summary>
		internal void UpdateRGBSControls()
		{
			m_SetColorState ++;

			m_RedTextBox.Text = m_Color.R.ToString ();
			m_GreenTextBox.Text = m_Color.G.ToString ();
			m_BlueTextBox.Text = m_Color.B.ToString ();

			m_RedColorBar.Value = m_Color.R;
			m_GreenColorBar.Value = m_Color.G;
			m_BlueColorBar.Value = m_Color.B;

			m_HtmlTextBox.Text = System.Drawing.ColorTranslator.ToHtml (  
				System.Drawing.Color.FromArgb (m_Color.R,m_Color.G,m_Color.B)).ToString();

			m_SetColorState --;
		}
		/// <summary>
		/// The bar's gradient uses the pool's hue and saturation at mid lightness 0.5. The position
		/// is inverted, so value 0 is brightest: brightness 0.25 gives 1 - 0.25 = 0.75, times 255
		/// is 191.25, rounded to 191.
		/// </summary>
		internal void UpdateLuminanceBar (bool setPosition)
		{
			m_SetColorState ++;
			
			// Set gradient color
			m_LuminanceBar.Color = NColorHelper.HLStoRGB ( m_ColorPool.Hue, 0.5f, m_ColorPool.Saturation);
			
			// set bar position
			if(setPosition)
			{
				// set pos
				float a = 1f - m_Color.GetBrightness();
				int pos2 = (int)(System.Math.Round (a * 255));
				m_LuminanceBar.Value = pos2;
			}

			m_SetColorState --;
		}
		/// <summary>
		/// Inverse of the mapping in UpdateLuminanceBar: bar value 191 gives 1 - 191/255, about
		/// 0.251, as the pool luminance.
		/// </summary>
		internal void UpdateColorPool ()
		{
			m_SetColorState ++;

			float h = (float)m_LuminanceBar.Value;
			float l = (1f - h / 255f) ;

			// update picker
			m_ColorPool.Luminance = l;

			m_SetColorState --;
		}
		/// <summary>
		/// Refreshes the standard pane preview before notifying listeners, so handlers see the pane
		/// already matching Color.
		/// </summary>
		protected internal virtual void OnColorChanged()
		{
			// Update preview
			m_ColorPane.SetColor (m_Color);
			
			EventHandler eh = (EventHandler)(base.Events[EventColorChanged]);
			if(eh != null)
				// raise an event.
				eh (this, EventArgs.Empty);
		}
		#endregion
		#region Events
		private void OnColorPaneColorChanged(object sender, EventArgs e)
		{
			// Ignores pane events caused by this control's own updates; the same guard opens every
			// handler below.
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			m_Color = m_ColorPane.m_Color;

			UpdateComponents (false, true);

			m_SetColorState --;
		}
		private void OnColorPoolColorChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			// The pool's hue and saturation drive this path, so the luminance bar gets a new
			// gradient but keeps its position.
			m_Color = m_ColorPool.m_Color;
			if(CanEditAlpha)
				m_Color = Color.FromArgb (m_AlphaScrollBar.Value, m_Color);

			UpdateLuminanceBar (false);
			UpdateRGBSControls ();
			OnColorChanged ();

			m_SetColorState --;
		}
		private void OnSystemColorsColorChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			m_Color = m_SystemColorsListBox.Color;

			UpdateComponents (false, true);

			m_SetColorState --;
		}
		private void OnWebColorsColorChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			m_Color = m_WebColorListBox.Color;

			UpdateComponents (false, true);

			m_SetColorState --;
		}
		private void OnRedColorBarValueChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;
			
			// FromArgb with three channels yields alpha 255; UpdateComponents reapplies the scroll
			// bar alpha when CanEditAlpha is on.
			m_Color = Color.FromArgb (m_RedColorBar.Value, m_Color.G, m_Color.B);

			UpdateComponents (false, true);

			m_SetColorState --;
		}
		private void OnGreenColorBarValueChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			m_Color = Color.FromArgb (m_Color.R, m_GreenColorBar.Value, m_Color.B);

			UpdateComponents (false, true);

			m_SetColorState --;
		}
		private void OnBlueColorBarValueChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			m_Color = Color.FromArgb (m_Color.R, m_Color.G, m_BlueColorBar.Value);

			UpdateComponents (false, true);

			m_SetColorState --;
		}
		private void OnLuminanceBarValueChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			UpdateColorPool  ();
			// Rebuilds the color from the pool's unchanged hue and saturation and the luminance
			// just taken from the bar.
			m_Color = NColorHelper.HLStoRGB (m_ColorPool.Hue, m_ColorPool.Luminance, m_ColorPool.Saturation);
			if(CanEditAlpha)
				m_Color = Color.FromArgb (m_AlphaScrollBar.Value, m_Color);
			
			UpdateRGBSControls ();
			OnColorChanged ();

			m_SetColorState --;
		}
		private void OnRedTextBoxTextChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;
			try
			{
				// Parse throws on empty or partial text, such as a cleared box while typing. That
				// exception, or FromArgb's on values above 255, is swallowed, and m_Color stays as
				// it was. The guard is decremented after the catch, so it stays balanced.
				int val = int.Parse (m_RedTextBox.Text);
				m_Color = Color.FromArgb (val, m_Color.G, m_Color.B);
				UpdateComponents (false, true);
			}
			catch{}

			m_SetColorState --;
		}
		private void OnGreenTextBoxTextChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;
			try
			{
				int val = int.Parse (m_GreenTextBox.Text);
				m_Color = Color.FromArgb (m_Color.R, val, m_Color.B);
				UpdateComponents (false, true);
			}
			catch{}

			m_SetColorState --;
		}
		private void OnBlueTextBoxTextChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;
			try
			{
				int val = int.Parse (m_BlueTextBox.Text);
				m_Color = Color.FromArgb (m_Color.R, m_Color.G, val);
				UpdateComponents (false, true);
			}
			catch{}

			m_SetColorState --;
		}
		private void OnHtmlTextBoxTextChanged(object sender, System.EventArgs e)
		{
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			try
			{
				// FromHtml accepts hex forms and color names; text that fails to parse leaves the
				// color unchanged.
				Color c =ColorTranslator.FromHtml (m_HtmlTextBox.Text);
				m_Color = c;
				UpdateComponents (false, true);
			}
			catch{}

			m_SetColorState --;
		}
		private void OnSelectedTabChanged(object sender, System.EventArgs e)
		{
		}
		/// <summary>
		/// Changes only the alpha and the group box caption; the RGB, pool and luminance controls
		/// are not refreshed because they do not depend on alpha.
		/// </summary>
		private void OnAlphaScrollBarValueChanged(object sender, ScrollBarEventArgs e)
		{		
			if(m_SetColorState != 0) return;
			m_SetColorState ++;

			int alpha = m_AlphaScrollBar.Value;

			m_Color = Color.FromArgb (alpha, m_Color);
			m_AlphaGroupBox.Text = "Transparency: " + alpha.ToString ();

			OnColorChanged ();

			m_SetColorState --;
		}
		#endregion
		#region Properties
		/// <summary>
		/// Shares the update counter. Each true must be paired with a false; while locked, every
		/// input handler ignores its events.
		/// </summary>
		[Browsable (false)]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden)]
		public virtual bool LockUpdate
		{
			get 
			{
				return m_SetColorState != 0;
			}
			set
			{
				if(value == true)
					m_SetColorState ++;
				else
					m_SetColorState --;
			}
		}
		[Browsable (false)]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden)]
		public virtual Color Color
		{
			get
			{
				return m_Color;
			}
			set
			{
				// Goes through SetColor, so setting Color selects a tab and refreshes the inputs,
				// with UpdateComponents called with raiseEvent false.
				SetColor (value);
			}
		}
		[DefaultValue (true)]
		[Category ("Nevron.ColorPicker")]
		[Description ("Gets or sets a value whether the color picker has a scroll to edit alpha value.")]
		public virtual bool CanEditAlpha
		{
			get 
			{
				return m_TransparencyPanel.Visible;
			}
			set
			{
				if(m_TransparencyPanel.Visible == value) 
					return;
				
				// The control grows or shrinks by the panel's height (48 from the designer), so
				// the tab area keeps its size when the alpha bar is toggled.
				int height = m_TransparencyPanel.Height;
				m_TransparencyPanel.Visible = value;

				if(value)
					Height += height;
				else
					Height -= height;
			}
		}
		[Description ("Obtains the color pane associated with this color picker.")]
		[Category ("Nevron.ColorPicker")]
		public NColorPane ColorPane
		{
			get 
			{
				return m_ColorPane;
			}
		}
		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public new System.Drawing.Color BackColor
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
		[NObfuscatorVisible (false)]
		private new bool ShouldSerializeBackColor()
		{
			return false; 
		}
		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public new System.Drawing.Color ForeColor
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
		[NObfuscatorVisible (false)]
		private new bool ShouldSerializeForeColor()
		{
			return false; 
		}
		#endregion

		#region Designer generated code
		

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.m_TabControl = new Nevron.UI.WinForm.Controls.NTabControl();
			this.tabPage_Standard = new Nevron.UI.WinForm.Controls.NTabPage();
			this.m_ColorPane = new Nevron.UI.WinForm.Controls.NColorPane();
			this.tabPage_Web = new Nevron.UI.WinForm.Controls.NTabPage();
			this.m_WebColorListBox = new Nevron.UI.WinForm.Controls.NColorListBox();
			this.tabPage_System = new Nevron.UI.WinForm.Controls.NTabPage();
			this.m_SystemColorsListBox = new Nevron.UI.WinForm.Controls.NColorListBox();
			this.m_CustomColorPanel = new Nevron.UI.WinForm.Controls.NTabPage();
			this.ColorPoolPanel = new System.Windows.Forms.Panel();
			this.m_ColorPool = new Nevron.UI.WinForm.Controls.NColorPool();
			this.LuminancePanel = new System.Windows.Forms.Panel();
			this.m_LuminanceBar = new Nevron.UI.WinForm.Controls.NLuminanceBar();
			this.ColorPanel = new System.Windows.Forms.Panel();
			this.ColorBarPanel = new System.Windows.Forms.Panel();
			this.m_RedColorBar = new Nevron.UI.WinForm.Controls.NColorBar();
			this.m_BlueColorBar = new Nevron.UI.WinForm.Controls.NColorBar();
			this.m_GreenColorBar = new Nevron.UI.WinForm.Controls.NColorBar();
			this.ColorTextPanel = new System.Windows.Forms.Panel();
			this.m_GreenTextBox = new Nevron.UI.WinForm.Controls.NTextBox();
			this.m_BlueTextBox = new Nevron.UI.WinForm.Controls.NTextBox();
			this.m_RedTextBox = new Nevron.UI.WinForm.Controls.NTextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.HtmlPanel = new System.Windows.Forms.Panel();
			this.label6 = new System.Windows.Forms.Label();
			this.m_HtmlTextBox = new Nevron.UI.WinForm.Controls.NTextBox();
			this.m_AlphaGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.m_AlphaScrollBar = new Nevron.UI.WinForm.Controls.NHScrollBar();
			this.m_TransparencyPanel = new System.Windows.Forms.Panel();
			this.m_TabControl.SuspendLayout();
			this.tabPage_Standard.SuspendLayout();
			this.tabPage_Web.SuspendLayout();
			this.tabPage_System.SuspendLayout();
			this.m_CustomColorPanel.SuspendLayout();
			this.ColorPoolPanel.SuspendLayout();
			this.LuminancePanel.SuspendLayout();
			this.ColorPanel.SuspendLayout();
			this.ColorBarPanel.SuspendLayout();
			this.ColorTextPanel.SuspendLayout();
			this.HtmlPanel.SuspendLayout();
			this.m_AlphaGroupBox.SuspendLayout();
			this.m_TransparencyPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_TabControl
			// 
			this.m_TabControl.Controls.Add(this.tabPage_Standard);
			this.m_TabControl.Controls.Add(this.tabPage_Web);
			this.m_TabControl.Controls.Add(this.tabPage_System);
			this.m_TabControl.Controls.Add(this.m_CustomColorPanel);
			this.m_TabControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_TabControl.HasArrows = false;
			this.m_TabControl.Location = new System.Drawing.Point(0, 0);
			this.m_TabControl.Name = "nTabControl1";
			this.m_TabControl.Selectable = true;
			this.m_TabControl.SelectedIndex = 0;
			this.m_TabControl.Size = new System.Drawing.Size(280, 304);
			this.m_TabControl.TabIndex = 0;
			// 
			// tabPage_Standard
			// 
			this.tabPage_Standard.Controls.Add(this.m_ColorPane);
			this.tabPage_Standard.Name = "tabPage_Standard";
			this.tabPage_Standard.TabIndex = 1;
			this.tabPage_Standard.Text = "Standard";
			// 
			// m_ColorPane
			// 
			this.m_ColorPane.BackgroundType = Nevron.UI.WinForm.Controls.BackgroundType.SolidColor;
			this.m_ColorPane.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_ColorPane.Location = new System.Drawing.Point(0, 0);
			this.m_ColorPane.Name = "nColorPane1";
			this.m_ColorPane.Selectable = true;
			this.m_ColorPane.Size = new System.Drawing.Size(270, 269);
			this.m_ColorPane.TabIndex = 0;
			this.m_ColorPane.TabStop = false;
			this.m_ColorPane.Text = "nColorPane1";
			// 
			// tabPage_Web
			// 
			this.tabPage_Web.Controls.Add(this.m_WebColorListBox);
			this.tabPage_Web.Name = "tabPage_Web";
			this.tabPage_Web.TabIndex = 2;
			this.tabPage_Web.Text = "Web";
			// 
			// m_WebColorListBox
			// 
			this.m_WebColorListBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_WebColorListBox.Location = new System.Drawing.Point(0, 0);
			this.m_WebColorListBox.Name = "m_WebColorListBox";
			this.m_WebColorListBox.Size = new System.Drawing.Size(270, 264);
			this.m_WebColorListBox.TabIndex = 0;
			// 
			// tabPage_System
			// 
			this.tabPage_System.Controls.Add(this.m_SystemColorsListBox);
			this.tabPage_System.Name = "tabPage_System";
			this.tabPage_System.TabIndex = 3;
			this.tabPage_System.Text = "System";
			// 
			// m_SystemColorsListBox
			// 
			this.m_SystemColorsListBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_SystemColorsListBox.Location = new System.Drawing.Point(0, 0);
			this.m_SystemColorsListBox.Name = "m_SystemColorsListBox";
			this.m_SystemColorsListBox.Size = new System.Drawing.Size(268, 264);
			this.m_SystemColorsListBox.TabIndex = 0;
			// 
			// m_CustomColorPanel
			// 
			this.m_CustomColorPanel.Controls.Add(this.ColorPoolPanel);
			this.m_CustomColorPanel.Controls.Add(this.LuminancePanel);
			this.m_CustomColorPanel.Controls.Add(this.ColorPanel);
			this.m_CustomColorPanel.Controls.Add(this.HtmlPanel);
			this.m_CustomColorPanel.Name = "m_CustomColorPanel";
			this.m_CustomColorPanel.TabIndex = 4;
			this.m_CustomColorPanel.Text = "Custom";
			// 
			// ColorPoolPanel
			// 
			this.ColorPoolPanel.Controls.Add(this.m_ColorPool);
			this.ColorPoolPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ColorPoolPanel.Location = new System.Drawing.Point(0, 0);
			this.ColorPoolPanel.Name = "ColorPoolPanel";
			this.ColorPoolPanel.Size = new System.Drawing.Size(231, 140);
			this.ColorPoolPanel.TabIndex = 19;
			// 
			// m_ColorPool
			// 
			this.m_ColorPool.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.m_ColorPool.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.m_ColorPool.Color = System.Drawing.Color.Empty;
			this.m_ColorPool.Hue = 0F;
			this.m_ColorPool.Location = new System.Drawing.Point(5, 6);
			this.m_ColorPool.Luminance = 0.5F;
			this.m_ColorPool.Name = "m_ColorPool";
			this.m_ColorPool.Saturation = 0F;
			this.m_ColorPool.Size = new System.Drawing.Size(219, 127);
			this.m_ColorPool.TabIndex = 2;
			// 
			// LuminancePanel
			// 
			this.LuminancePanel.Controls.Add(this.m_LuminanceBar);
			this.LuminancePanel.Dock = System.Windows.Forms.DockStyle.Right;
			this.LuminancePanel.Location = new System.Drawing.Point(231, 0);
			this.LuminancePanel.Name = "LuminancePanel";
			this.LuminancePanel.Size = new System.Drawing.Size(39, 140);
			this.LuminancePanel.TabIndex = 18;
			// 
			// m_LuminanceBar
			// 
			this.m_LuminanceBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
			this.m_LuminanceBar.Location = new System.Drawing.Point(7, 2);
			this.m_LuminanceBar.Name = "m_LuminanceBar";
			this.m_LuminanceBar.Orientation = System.Windows.Forms.Orientation.Vertical;
			this.m_LuminanceBar.Size = new System.Drawing.Size(27, 136);
			this.m_LuminanceBar.TabIndex = 3;
			// 
			// ColorPanel
			// 
			this.ColorPanel.Controls.Add(this.ColorBarPanel);
			this.ColorPanel.Controls.Add(this.ColorTextPanel);
			this.ColorPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.ColorPanel.Location = new System.Drawing.Point(0, 140);
			this.ColorPanel.Name = "ColorPanel";
			this.ColorPanel.Size = new System.Drawing.Size(270, 95);
			this.ColorPanel.TabIndex = 17;
			// 
			// ColorBarPanel
			// 
			this.ColorBarPanel.Controls.Add(this.m_RedColorBar);
			this.ColorBarPanel.Controls.Add(this.m_BlueColorBar);
			this.ColorBarPanel.Controls.Add(this.m_GreenColorBar);
			this.ColorBarPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ColorBarPanel.Location = new System.Drawing.Point(103, 0);
			this.ColorBarPanel.Name = "ColorBarPanel";
			this.ColorBarPanel.Size = new System.Drawing.Size(167, 95);
			this.ColorBarPanel.TabIndex = 10;
			// 
			// m_RedColorBar
			// 
			this.m_RedColorBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.m_RedColorBar.Location = new System.Drawing.Point(8, 8);
			this.m_RedColorBar.Name = "m_RedColorBar";
			this.m_RedColorBar.Size = new System.Drawing.Size(152, 29);
			this.m_RedColorBar.TabIndex = 10;
			this.m_RedColorBar.Text = "nColorBar1";
			// 
			// m_BlueColorBar
			// 
			this.m_BlueColorBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.m_BlueColorBar.Location = new System.Drawing.Point(8, 66);
			this.m_BlueColorBar.Mode = Nevron.UI.WinForm.Controls.ColorBarMode.Blue;
			this.m_BlueColorBar.Name = "m_BlueColorBar";
			this.m_BlueColorBar.Size = new System.Drawing.Size(152, 29);
			this.m_BlueColorBar.TabIndex = 12;
			this.m_BlueColorBar.Text = "nColorBar1";
			// 
			// m_GreenColorBar
			// 
			this.m_GreenColorBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.m_GreenColorBar.Location = new System.Drawing.Point(8, 37);
			this.m_GreenColorBar.Mode = Nevron.UI.WinForm.Controls.ColorBarMode.Green;
			this.m_GreenColorBar.Name = "m_GreenColorBar";
			this.m_GreenColorBar.Size = new System.Drawing.Size(152, 29);
			this.m_GreenColorBar.TabIndex = 11;
			this.m_GreenColorBar.Text = "nColorBar1";
			// 
			// ColorTextPanel
			// 
			this.ColorTextPanel.Controls.Add(this.m_GreenTextBox);
			this.ColorTextPanel.Controls.Add(this.m_BlueTextBox);
			this.ColorTextPanel.Controls.Add(this.m_RedTextBox);
			this.ColorTextPanel.Controls.Add(this.label1);
			this.ColorTextPanel.Controls.Add(this.label3);
			this.ColorTextPanel.Controls.Add(this.label2);
			this.ColorTextPanel.Dock = System.Windows.Forms.DockStyle.Left;
			this.ColorTextPanel.Location = new System.Drawing.Point(0, 0);
			this.ColorTextPanel.Name = "ColorTextPanel";
			this.ColorTextPanel.Size = new System.Drawing.Size(103, 95);
			this.ColorTextPanel.TabIndex = 11;
			// 
			// m_GreenTextBox
			// 
			this.m_GreenTextBox.ErrorMessage = null;
			this.m_GreenTextBox.Location = new System.Drawing.Point(51, 38);
			this.m_GreenTextBox.Name = "m_GreenTextBox";
			this.m_GreenTextBox.Size = new System.Drawing.Size(42, 18);
			this.m_GreenTextBox.TabIndex = 5;
			this.m_GreenTextBox.Text = "";
			// 
			// m_BlueTextBox
			// 
			this.m_BlueTextBox.ErrorMessage = null;
			this.m_BlueTextBox.Location = new System.Drawing.Point(51, 67);
			this.m_BlueTextBox.Name = "m_BlueTextBox";
			this.m_BlueTextBox.Size = new System.Drawing.Size(42, 18);
			this.m_BlueTextBox.TabIndex = 9;
			this.m_BlueTextBox.Text = "";
			// 
			// m_RedTextBox
			// 
			this.m_RedTextBox.ErrorMessage = null;
			this.m_RedTextBox.Location = new System.Drawing.Point(51, 9);
			this.m_RedTextBox.Name = "m_RedTextBox";
			this.m_RedTextBox.Size = new System.Drawing.Size(42, 18);
			this.m_RedTextBox.TabIndex = 4;
			this.m_RedTextBox.Text = "";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(3, 9);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(39, 24);
			this.label1.TabIndex = 6;
			this.label1.Text = "Red:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(3, 67);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(43, 24);
			this.label3.TabIndex = 8;
			this.label3.Text = "Blue:";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(3, 38);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(43, 24);
			this.label2.TabIndex = 7;
			this.label2.Text = "Green:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// HtmlPanel
			// 
			this.HtmlPanel.Controls.Add(this.label6);
			this.HtmlPanel.Controls.Add(this.m_HtmlTextBox);
			this.HtmlPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.HtmlPanel.Location = new System.Drawing.Point(0, 235);
			this.HtmlPanel.Name = "HtmlPanel";
			this.HtmlPanel.Size = new System.Drawing.Size(270, 34);
			this.HtmlPanel.TabIndex = 16;
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(3, 5);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(42, 23);
			this.label6.TabIndex = 15;
			this.label6.Text = "HTML:";
			this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// m_HtmlTextBox
			// 
			this.m_HtmlTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.m_HtmlTextBox.ErrorMessage = null;
			this.m_HtmlTextBox.Location = new System.Drawing.Point(51, 8);
			this.m_HtmlTextBox.Name = "m_HtmlTextBox";
			this.m_HtmlTextBox.Size = new System.Drawing.Size(207, 18);
			this.m_HtmlTextBox.TabIndex = 14;
			this.m_HtmlTextBox.Text = "";
			this.m_HtmlTextBox.TextChanged += new System.EventHandler (OnHtmlTextBoxTextChanged);
			// 
			// m_AlphaGroupBox
			// 
			this.m_AlphaGroupBox.Controls.Add(this.m_AlphaScrollBar);
			this.m_AlphaGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_AlphaGroupBox.ImageIndex = 0;
			this.m_AlphaGroupBox.Location = new System.Drawing.Point(0, 4);
			this.m_AlphaGroupBox.Name = "nGroupBox1";
			this.m_AlphaGroupBox.Size = new System.Drawing.Size(280, 44);
			this.m_AlphaGroupBox.Style = Nevron.UI.WinForm.Controls.GroupBoxStyle.Default;
			this.m_AlphaGroupBox.TabIndex = 3;
			this.m_AlphaGroupBox.TabStop = false;
			this.m_AlphaGroupBox.Text = "Transparency: 255";
			// 
			// m_AlphaScrollBar
			// 
			this.m_AlphaScrollBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.m_AlphaScrollBar.Location = new System.Drawing.Point(8, 19);
			this.m_AlphaScrollBar.Maximum = 265;
			this.m_AlphaScrollBar.Name = "m_AlphaScrollBar";
			this.m_AlphaScrollBar.Size = new System.Drawing.Size(264, 17);
			this.m_AlphaScrollBar.TabIndex = 1;
			this.m_AlphaScrollBar.Text = "nhScrollBar1";
			this.m_AlphaScrollBar.ValueChanged += new ScrollBarEventHandler(this.OnAlphaScrollBarValueChanged);
			// 
			// m_TransparencyPanel
			// 
			this.m_TransparencyPanel.Controls.Add(this.m_AlphaGroupBox);
			this.m_TransparencyPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.m_TransparencyPanel.Location = new System.Drawing.Point(0, 304);
			this.m_TransparencyPanel.Name = "panel1";
			this.m_TransparencyPanel.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
			this.m_TransparencyPanel.Size = new System.Drawing.Size(280, 48);
			this.m_TransparencyPanel.TabIndex = 4;
			// 
			// NColorPicker
			// 
			this.Controls.Add(this.m_TabControl);
			this.Controls.Add(this.m_TransparencyPanel);
			this.Name = "NColorPicker";
			this.Size = new System.Drawing.Size(280, 352);
			this.m_TabControl.ResumeLayout(false);
			this.tabPage_Standard.ResumeLayout(false);
			this.tabPage_Web.ResumeLayout(false);
			this.tabPage_System.ResumeLayout(false);
			this.m_CustomColorPanel.ResumeLayout(false);
			this.ColorPoolPanel.ResumeLayout(false);
			this.LuminancePanel.ResumeLayout(false);
			this.ColorPanel.ResumeLayout(false);
			this.ColorBarPanel.ResumeLayout(false);
			this.ColorTextPanel.ResumeLayout(false);
			this.HtmlPanel.ResumeLayout(false);
			this.m_AlphaGroupBox.ResumeLayout(false);
			this.m_TransparencyPanel.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

	}
}
