/*
 * A WinForms user control that edits a gradient fill style through begin and end color buttons, a
 * one-color or two-color choice with a lightness slider, six shading-style radio buttons and a
 * grid of variant previews. The Style getter builds a new NGradientFillStyle from the current
 * control state, and the setter pushes a style back into the controls. Every control change
 * updates the preview grid and ends in OnStyleChanged. The Load handler rearranges the preview
 * grid into two columns and only then subscribes to its selection changes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// Editor for gradient fill styles.
	/// </summary>
	public class NGradientFillStyleEditorUC : NTextureFillStyleEditorUC
	{
		#region Fields

		private System.Windows.Forms.Label DelayLabel;
		/// <summary>
		/// Preview grid whose selected panel index is used directly as the GradientVariant value,
		/// so panel order must match the enum order.
		/// </summary>
		private GradientSelector ImageSelector;
		
		private Nevron.UI.WinForm.Controls.NRadioButton FromCenterRadioButton;
		private Nevron.UI.WinForm.Controls.NRadioButton FromCornerRadioButton;
		private Nevron.UI.WinForm.Controls.NRadioButton DiagonalDownRadioButton;
		private Nevron.UI.WinForm.Controls.NRadioButton DiagonalUpRadioButton;
		private Nevron.UI.WinForm.Controls.NRadioButton VerticalRadioButton;
		private Nevron.UI.WinForm.Controls.NRadioButton HorizontalRadioButton;
		private Nevron.UI.WinForm.Controls.NGroupBox GradientStylesGroupBox;
		private Nevron.UI.WinForm.Controls.NGroupBox VariantsGroupBox;
		private Nevron.UI.WinForm.Controls.NColorButton BeginColorButton;
		private Nevron.UI.WinForm.Controls.NColorButton EndColorButton;
		private Nevron.UI.WinForm.Controls.NButton MaterialButton;
		private Nevron.UI.WinForm.Controls.NButton TextureFillStyleButton;
		protected Nevron.GraphicsCore.NGradientFillStyle m_GradientFillStyle;
		private Nevron.UI.WinForm.Controls.NGroupBox ColorsGroupBox;
		private Nevron.UI.WinForm.Controls.NRadioButton OneColorRadioButton;
		private Nevron.UI.WinForm.Controls.NRadioButton TwoColorRadioButton;
		/// <summary>
		/// In one-color mode its value, divided by 100, becomes the lightness of the derived end
		/// color.
		/// </summary>
		private Nevron.UI.WinForm.Controls.NHScrollBar SecondColorIntensityScrollBar;
		private System.Windows.Forms.Label DarkLabel;
		private System.Windows.Forms.Label LightLabel;
		private System.Windows.Forms.Label EndColorLabel;
		private Nevron.UI.WinForm.Controls.NButton ImageFiltersButton;
		private System.ComponentModel.Container components = null;

		#endregion

		#region Constructors

		public NGradientFillStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// GetSecondColor clamps lightness to 1, so positions from 100 up to this maximum all
			// give the lightest end color.
			this.SecondColorIntensityScrollBar.Maximum = 110;	
		}

		#endregion
	
		#region Properties

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				// A new style object is built on every read, so callers never share the instance
				// with the editor.
				NGradientFillStyle gradientFillStyle = new NGradientFillStyle(this.GetGradientStyle(), 
					(Nevron.GraphicsCore.GradientVariant)this.ImageSelector.SelectedPanelIndex, 
					this.BeginColorButton.Color, this.GetSecondColor());

				// Base-class step applied to the new gradient before it is returned.
				this.ComposeFillStyle(gradientFillStyle);

				// now return the style
				return gradientFillStyle;
			}
			set
			{
				NGradientFillStyle gradientFillStyle = (NGradientFillStyle)value;
				this.BeginColorButton.Color = gradientFillStyle.BeginColor;
				this.EndColorButton.Color = gradientFillStyle.EndColor;
				this.ImageSelector.SelectedPanelIndex = (int)gradientFillStyle.Variant;

				// Update the GradientStyles
				this.SetGradientStyle(gradientFillStyle.Style);

				// Both colors are split into hue, saturation and lightness so the end color can be
				// tested for being a lightness variant of the begin color.
				float H1 = 0.0f, L1 = 0.0f, S1 = 0.0f, H2 = 0.0f, L2 = 0.0f, S2 = 0.0f;
				Nevron.UI.WinForm.Controls.NColorHelper.ColorToHSL(gradientFillStyle.BeginColor, ref H1, ref S1, ref L1);
				Nevron.UI.WinForm.Controls.NColorHelper.ColorToHSL(gradientFillStyle.EndColor, ref H2, ref S2, ref L2);
				// The slider is set before the color-mode radios are checked, because the
				// one-color handler rebuilds the end color from the slider; for example, L2 = 0.35
				// gives position 35.
				this.SecondColorIntensityScrollBar.Value = (int)(L2 * 100);
				this.EndColorButton.Color = gradientFillStyle.EndColor;

				// SecondColor
				Color tmpColor2 = Nevron.UI.WinForm.Controls.NColorHelper.HLStoRGB(H1, L2, S1);
				// If the begin hue and saturation combined with the end lightness reproduce the
				// end color, the style is shown in one-color mode. For example, a red begin color
				// with a darker red end of the same hue and saturation selects one color.
				if(tmpColor2 == gradientFillStyle.EndColor)
					this.OneColorRadioButton.Checked = true;
				else
					this.TwoColorRadioButton.Checked = true;

				// Runs last, after all gradient controls already reflect the style.
				this.DecomposeFillStyle(gradientFillStyle);
			}
		}
		#endregion 

		#region Overrides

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

		#region Other Methods
		/// <summary>
		/// Puts the controls in a consistent state corresponding to the passed GradientStyle
		/// </summary>
		protected void SetGradientStyle(Nevron.GraphicsCore.GradientStyle gradientStyle)
		{
			// Checking a radio raises its CheckedChanged, which runs ChangeGradientStyle and so
			// also updates the preview and raises a style change. Values outside the six cases
			// fall back to horizontal.
			switch(gradientStyle)
			{
				case Nevron.GraphicsCore.GradientStyle.GradientHorizontal:
					this.HorizontalRadioButton.Checked = true;
					break;
				case Nevron.GraphicsCore.GradientStyle.GradientVertical:
					this.VerticalRadioButton.Checked = true;
					break;
				case Nevron.GraphicsCore.GradientStyle.GradientDiagonalUp:
					this.DiagonalUpRadioButton.Checked = true;
					break;
				case Nevron.GraphicsCore.GradientStyle.GradientDiagonalDown:
					this.DiagonalDownRadioButton.Checked = true;
					break;
				case Nevron.GraphicsCore.GradientStyle.GradientFromCorner:
					this.FromCornerRadioButton.Checked = true;
					break;
				case Nevron.GraphicsCore.GradientStyle.GradientFromCenter:
					this.FromCenterRadioButton.Checked = true;
					break;
				default:
					this.HorizontalRadioButton.Checked = true;
					break;
			}
		}

		/// <summary>
		/// Builds the GradientStyle based on the current state of the controls.
		/// </summary>
		/// <returns>The gradient style selected in the controls.</returns>
		protected Nevron.GraphicsCore.GradientStyle GetGradientStyle()
		{
			// The first checked radio wins; if none is checked the result is horizontal, matching
			// the default in SetGradientStyle.
			if(this.HorizontalRadioButton.Checked)
				return Nevron.GraphicsCore.GradientStyle.GradientHorizontal;
			else if(this.VerticalRadioButton.Checked)
				return Nevron.GraphicsCore.GradientStyle.GradientVertical;
			else if(this.DiagonalUpRadioButton.Checked)
				return Nevron.GraphicsCore.GradientStyle.GradientDiagonalUp;
			else if(this.DiagonalDownRadioButton.Checked)
				return Nevron.GraphicsCore.GradientStyle.GradientDiagonalDown;
			else if(this.FromCornerRadioButton.Checked)
				return Nevron.GraphicsCore.GradientStyle.GradientFromCorner;
			else if(this.FromCenterRadioButton.Checked)
				return Nevron.GraphicsCore.GradientStyle.GradientFromCenter;
			else 
				return Nevron.GraphicsCore.GradientStyle.GradientHorizontal;
		}
		#endregion
		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.DelayLabel = new System.Windows.Forms.Label();
			this.BeginColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.EndColorLabel = new System.Windows.Forms.Label();
			this.EndColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.VariantsGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.ImageSelector = new GradientSelector();
			this.GradientStylesGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.FromCenterRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.FromCornerRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.DiagonalDownRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.DiagonalUpRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.VerticalRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.HorizontalRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.MaterialButton = new Nevron.UI.WinForm.Controls.NButton();
			this.TextureFillStyleButton = new Nevron.UI.WinForm.Controls.NButton();
			this.ColorsGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.LightLabel = new System.Windows.Forms.Label();
			this.DarkLabel = new System.Windows.Forms.Label();
			this.TwoColorRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.OneColorRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.SecondColorIntensityScrollBar = new Nevron.UI.WinForm.Controls.NHScrollBar();
			this.ImageFiltersButton = new Nevron.UI.WinForm.Controls.NButton();
			this.VariantsGroupBox.SuspendLayout();
			this.GradientStylesGroupBox.SuspendLayout();
			this.ColorsGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// DelayLabel
			// 
			this.DelayLabel.Location = new System.Drawing.Point(112, 16);
			this.DelayLabel.Name = "label1";
			this.DelayLabel.Size = new System.Drawing.Size(88, 16);
			this.DelayLabel.TabIndex = 1;
			this.DelayLabel.Text = "Begin color:";
			// 
			// BeginColorButton
			// 
			this.BeginColorButton.ArrowClickOptions = false;
			this.BeginColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.BeginColorButton.Location = new System.Drawing.Point(112, 32);
			this.BeginColorButton.Name = "BeginColorButton";
			this.BeginColorButton.Size = new System.Drawing.Size(112, 24);
			this.BeginColorButton.TabIndex = 2;
			this.BeginColorButton.ColorChanged += new System.EventHandler(this.BeginColorButton_ColorChanged);
			// 
			// EndColorLabel
			// 
			this.EndColorLabel.Location = new System.Drawing.Point(112, 64);
			this.EndColorLabel.Name = "EndColorLabel";
			this.EndColorLabel.Size = new System.Drawing.Size(88, 16);
			this.EndColorLabel.TabIndex = 3;
			this.EndColorLabel.Text = "End color:";
			// 
			// EndColorButton
			// 
			this.EndColorButton.ArrowClickOptions = false;
			this.EndColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.EndColorButton.Location = new System.Drawing.Point(112, 80);
			this.EndColorButton.Name = "EndColorButton";
			this.EndColorButton.Size = new System.Drawing.Size(112, 24);
			this.EndColorButton.TabIndex = 4;
			this.EndColorButton.ColorChanged += new System.EventHandler(this.EndColorButton_ColorChanged);
			// 
			// VariantsGroupBox
			// 
			this.VariantsGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.VariantsGroupBox.Controls.Add(this.ImageSelector);
			this.VariantsGroupBox.ImageIndex = 0;
			this.VariantsGroupBox.Location = new System.Drawing.Point(115, 112);
			this.VariantsGroupBox.Name = "GradientVariantsGroupBox";
			this.VariantsGroupBox.Size = new System.Drawing.Size(165, 184);
			this.VariantsGroupBox.TabIndex = 2;
			this.VariantsGroupBox.TabStop = false;
			this.VariantsGroupBox.Text = "Variants";
			// 
			// ImageSelector
			// 
			this.ImageSelector.AcceptDeleteButton = false;
			this.ImageSelector.AcceptEnterKey = false;
			this.ImageSelector.AllowMultipleSelection = false;
			this.ImageSelector.BeginColor = System.Drawing.Color.White;
			this.ImageSelector.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ImageSelector.EndColor = System.Drawing.Color.Black;
			this.ImageSelector.GradientStyle = Nevron.GraphicsCore.GradientStyle.GradientHorizontal;
			this.ImageSelector.LayoutStrategy = LayoutStrategy.lsHorizontalOverflow;
			this.ImageSelector.Location = new System.Drawing.Point(3, 16);
			this.ImageSelector.LockInvalidate = false;
			this.ImageSelector.MaxColCount = 8;
			this.ImageSelector.MaxRowCount = 8;
			this.ImageSelector.Name = "nGradientImageSelector1";
			this.ImageSelector.PanelDistance = new System.Drawing.Size(2, 2);
			this.ImageSelector.PanelSize = new System.Drawing.Size(40, 40);
			this.ImageSelector.RespondToKeyboardEvents = true;
			this.ImageSelector.RespondToMouseEvents = true;
			this.ImageSelector.SelectedPanel = null;
			this.ImageSelector.SelectedPanelIndex = -1;
			this.ImageSelector.Size = new System.Drawing.Size(159, 165);
			this.ImageSelector.TabIndex = 0;
			// 
			// GradientStylesGroupBox
			// 
			this.GradientStylesGroupBox.Controls.Add(this.FromCenterRadioButton);
			this.GradientStylesGroupBox.Controls.Add(this.FromCornerRadioButton);
			this.GradientStylesGroupBox.Controls.Add(this.DiagonalDownRadioButton);
			this.GradientStylesGroupBox.Controls.Add(this.DiagonalUpRadioButton);
			this.GradientStylesGroupBox.Controls.Add(this.VerticalRadioButton);
			this.GradientStylesGroupBox.Controls.Add(this.HorizontalRadioButton);
			this.GradientStylesGroupBox.ImageIndex = 0;
			this.GradientStylesGroupBox.Location = new System.Drawing.Point(0, 112);
			this.GradientStylesGroupBox.Name = "GradientStylesGroupBox";
			this.GradientStylesGroupBox.Size = new System.Drawing.Size(112, 184);
			this.GradientStylesGroupBox.TabIndex = 1;
			this.GradientStylesGroupBox.TabStop = false;
			this.GradientStylesGroupBox.Text = "Shading styles";
			// 
			// FromCenterRadioButton
			// 
			this.FromCenterRadioButton.Location = new System.Drawing.Point(8, 141);
			this.FromCenterRadioButton.Name = "FromCenterRadioButton";
			this.FromCenterRadioButton.Size = new System.Drawing.Size(96, 21);
			this.FromCenterRadioButton.TabIndex = 5;
			this.FromCenterRadioButton.Text = "From Center";
			this.FromCenterRadioButton.CheckedChanged += new System.EventHandler(this.FromCenterRadioButton_CheckedChanged);
			// 
			// FromCornerRadioButton
			// 
			this.FromCornerRadioButton.Location = new System.Drawing.Point(8, 116);
			this.FromCornerRadioButton.Name = "FromCornerRadioButton";
			this.FromCornerRadioButton.Size = new System.Drawing.Size(96, 21);
			this.FromCornerRadioButton.TabIndex = 4;
			this.FromCornerRadioButton.Text = "From Corner";
			this.FromCornerRadioButton.CheckedChanged += new System.EventHandler(this.FromCornerRadioButton_CheckedChanged);
			// 
			// DiagonalDownRadioButton
			// 
			this.DiagonalDownRadioButton.Location = new System.Drawing.Point(8, 91);
			this.DiagonalDownRadioButton.Name = "DiagonalDownRadioButton";
			this.DiagonalDownRadioButton.Size = new System.Drawing.Size(96, 21);
			this.DiagonalDownRadioButton.TabIndex = 3;
			this.DiagonalDownRadioButton.Text = "Diagonal Down";
			this.DiagonalDownRadioButton.CheckedChanged += new System.EventHandler(this.DiagonalDownRadioButton_CheckedChanged);
			// 
			// DiagonalUpRadioButton
			// 
			this.DiagonalUpRadioButton.Location = new System.Drawing.Point(8, 66);
			this.DiagonalUpRadioButton.Name = "DiagonalUpRadioButton";
			this.DiagonalUpRadioButton.Size = new System.Drawing.Size(96, 21);
			this.DiagonalUpRadioButton.TabIndex = 2;
			this.DiagonalUpRadioButton.Text = "Diagonal Up";
			this.DiagonalUpRadioButton.CheckedChanged += new System.EventHandler(this.DiagonalUpRadioButton_CheckedChanged);
			// 
			// VerticalRadioButton
			// 
			this.VerticalRadioButton.Location = new System.Drawing.Point(8, 41);
			this.VerticalRadioButton.Name = "VerticalRadioButton";
			this.VerticalRadioButton.Size = new System.Drawing.Size(96, 21);
			this.VerticalRadioButton.TabIndex = 1;
			this.VerticalRadioButton.Text = "Vertical";
			this.VerticalRadioButton.CheckedChanged += new System.EventHandler(this.VerticalRadioButton_CheckedChanged);
			// 
			// HorizontalRadioButton
			// 
			this.HorizontalRadioButton.Location = new System.Drawing.Point(8, 16);
			this.HorizontalRadioButton.Name = "HorizontalRadioButton";
			this.HorizontalRadioButton.Size = new System.Drawing.Size(96, 21);
			this.HorizontalRadioButton.TabIndex = 0;
			this.HorizontalRadioButton.Text = "Horizontal";
			this.HorizontalRadioButton.CheckedChanged += new System.EventHandler(this.HorizontalRadioButton_CheckedChanged);
			// 
			// MaterialButton
			// 
			this.MaterialButton.Location = new System.Drawing.Point(0, 344);
			this.MaterialButton.Name = "MaterialButton";
			this.MaterialButton.Size = new System.Drawing.Size(80, 23);
			this.MaterialButton.TabIndex = 3;
			this.MaterialButton.Text = "Material...";
			this.MaterialButton.Click += new System.EventHandler(this.MaterialButton_Click);
			// 
			// TextureFillStyleButton
			// 
			this.TextureFillStyleButton.Location = new System.Drawing.Point(184, 344);
			this.TextureFillStyleButton.Name = "TextureFillStyleButton";
			this.TextureFillStyleButton.Size = new System.Drawing.Size(96, 23);
			this.TextureFillStyleButton.TabIndex = 5;
			this.TextureFillStyleButton.Text = "Texture fill style...";
			this.TextureFillStyleButton.Click += new System.EventHandler(this.TextureFillStyleButton_Click);
			// 
			// ColorsGroupBox
			// 
			this.ColorsGroupBox.Controls.Add(this.LightLabel);
			this.ColorsGroupBox.Controls.Add(this.DarkLabel);
			this.ColorsGroupBox.Controls.Add(this.TwoColorRadioButton);
			this.ColorsGroupBox.Controls.Add(this.OneColorRadioButton);
			this.ColorsGroupBox.Controls.Add(this.EndColorLabel);
			this.ColorsGroupBox.Controls.Add(this.DelayLabel);
			this.ColorsGroupBox.Controls.Add(this.EndColorButton);
			this.ColorsGroupBox.Controls.Add(this.BeginColorButton);
			this.ColorsGroupBox.Controls.Add(this.SecondColorIntensityScrollBar);
			this.ColorsGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.ColorsGroupBox.ImageIndex = 0;
			this.ColorsGroupBox.Location = new System.Drawing.Point(0, 0);
			this.ColorsGroupBox.Name = "ColorsGroupBox";
			this.ColorsGroupBox.Size = new System.Drawing.Size(280, 112);
			this.ColorsGroupBox.TabIndex = 0;
			this.ColorsGroupBox.TabStop = false;
			this.ColorsGroupBox.Text = "Colors";
			// 
			// LightLabel
			// 
			this.LightLabel.Location = new System.Drawing.Point(192, 80);
			this.LightLabel.Name = "LightLabel";
			this.LightLabel.Size = new System.Drawing.Size(32, 16);
			this.LightLabel.TabIndex = 8;
			this.LightLabel.Text = "Light";
			this.LightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// DarkLabel
			// 
			this.DarkLabel.Location = new System.Drawing.Point(112, 80);
			this.DarkLabel.Name = "DarkLabel";
			this.DarkLabel.Size = new System.Drawing.Size(32, 16);
			this.DarkLabel.TabIndex = 7;
			this.DarkLabel.Text = "Dark";
			this.DarkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// TwoColorRadioButton
			// 
			this.TwoColorRadioButton.Location = new System.Drawing.Point(8, 48);
			this.TwoColorRadioButton.Name = "TwoColorRadioButton";
			this.TwoColorRadioButton.Size = new System.Drawing.Size(80, 24);
			this.TwoColorRadioButton.TabIndex = 5;
			this.TwoColorRadioButton.Text = "Two colors";
			this.TwoColorRadioButton.CheckedChanged += new System.EventHandler(this.TwoColorRadioButton_CheckedChanged);
			// 
			// OneColorRadioButton
			// 
			this.OneColorRadioButton.Location = new System.Drawing.Point(8, 24);
			this.OneColorRadioButton.Name = "OneColorRadioButton";
			this.OneColorRadioButton.TabIndex = 0;
			this.OneColorRadioButton.Text = "One color";
			this.OneColorRadioButton.CheckedChanged += new System.EventHandler(this.OneColorRadioButton_CheckedChanged);
			// 
			// SecondColorIntensityScrollBar
			// 
			this.SecondColorIntensityScrollBar.Location = new System.Drawing.Point(112, 64);
			this.SecondColorIntensityScrollBar.Name = "SecondColorIntensityScrollBar";
			this.SecondColorIntensityScrollBar.Size = new System.Drawing.Size(112, 16);
			this.SecondColorIntensityScrollBar.TabIndex = 6;
			this.SecondColorIntensityScrollBar.ValueChanged += new Nevron.UI.WinForm.Controls.ScrollBarEventHandler(this.SecondColorIntensityScrollBar_ValueChanged);
			// 
			// ImageFiltersButton
			// 
			this.ImageFiltersButton.Location = new System.Drawing.Point(88, 344);
			this.ImageFiltersButton.Name = "ImageFiltersButton";
			this.ImageFiltersButton.Size = new System.Drawing.Size(88, 23);
			this.ImageFiltersButton.TabIndex = 4;
			this.ImageFiltersButton.Text = "Image filters...";
			this.ImageFiltersButton.Click += new System.EventHandler(this.ImageFiltersButton_Click);
			// 
			// NGradientFillStyleEditorUC
			// 
			this.Controls.Add(this.ImageFiltersButton);
			this.Controls.Add(this.ColorsGroupBox);
			this.Controls.Add(this.TextureFillStyleButton);
			this.Controls.Add(this.MaterialButton);
			this.Controls.Add(this.VariantsGroupBox);
			this.Controls.Add(this.GradientStylesGroupBox);
			this.Name = "NGradientFillStyleEditorUC";
			this.Size = new System.Drawing.Size(280, 367);
			this.Load += new System.EventHandler(this.G_dUC_Load);
			this.VariantsGroupBox.ResumeLayout(false);
			this.GradientStylesGroupBox.ResumeLayout(false);
			this.ColorsGroupBox.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Events
		/// <summary>
		/// Each panel width is the client width minus four gaps, split into two columns; for
		/// example a client width of 159 gives (159 - 8) / 2 = 75.
		/// </summary>
		private void G_dUC_Load(object sender, System.EventArgs e)
		{
			this.ImageSelector.LayoutStrategy = LayoutStrategy.lsHorizontalMaxCol;
			this.ImageSelector.MaxColCount = 2;
			int gap = 2;
			int width = (this.ImageSelector.ClientRectangle.Width - gap * 2 * 2) / 2;
			this.ImageSelector.PanelSize = new Size(width, width);
			this.ImageSelector.PanelDistance = new Size(gap, gap);
			this.ImageSelector.RearrangePanels();

			// Because this is subscribed only at Load, selection changes made earlier do not raise
			// OnStyleChanged through this handler.
			this.ImageSelector.SelectedItemChanged += new EventHandler(NGradientFillStyleEditorUC_SelectedItemChanged);
		}

		#region Calculating new color
		/// <summary>
		/// In one-color mode the end color keeps the begin hue, saturation and alpha and takes its
		/// lightness from the slider. For example, position 30 gives L = 0.30, and position 105
		/// gives 1.05, which is clamped to 1.0.
		/// </summary>
		private Color GetSecondColor()
		{
			if	(this.OneColorRadioButton.Checked)
			{
				float H = 0.0f, L = 0.0f, S = 0.0f;
				Nevron.UI.WinForm.Controls.NColorHelper.ColorToHSL(this.BeginColorButton.Color, ref H, ref S, ref L);
				L = this.SecondColorIntensityScrollBar.Value / 100.00f;
				NSystem.EnsureRange(0.00f, 1.00f, ref L);
				Color tmpColor = Nevron.UI.WinForm.Controls.NColorHelper.HLStoRGB(H, L, S);
				return Color.FromArgb(this.BeginColorButton.Color.A, tmpColor);
			}
			else
				return this.EndColorButton.Color;
		}
		#endregion
		
		#region Colors and style (radio button) Change events
		/// <summary>
		/// Updates the preview colors, raises a style change and then repaints the grid.
		/// </summary>
		private void BeginColorButton_ColorChanged(object sender, System.EventArgs e)
		{
			ImageSelector.BeginColor = this.BeginColorButton.Color;
			this.NGradientFillStyleEditorUC_SelectedItemChanged(null, null);
			ImageSelector.SmartInvalidate();
		}

		private void EndColorButton_ColorChanged(object sender, System.EventArgs e)
		{
			ImageSelector.EndColor = this.EndColorButton.Color;
			this.NGradientFillStyleEditorUC_SelectedItemChanged(null, null);	
			ImageSelector.SmartInvalidate();
		}

		/// <summary>
		/// CheckedChanged fires both for the radio losing its check and for the one gaining it, so
		/// only the newly checked sender goes on.
		/// </summary>
		protected void ChangeGradientStyle(object sender, GradientStyle nGradientStyle)
		{
			if(!((Nevron.UI.WinForm.Controls.NRadioButton)sender).Checked)
				return;

			int index = this.ImageSelector.SelectedPanelIndex;
			this.ImageSelector.GradientStyle = nGradientStyle;

			// Only two variants are kept for the From Center style, so index 2 maps to 0 and index
			// 3 maps to 1. An index of -1, meaning no selection, is left unchanged.
			if((nGradientStyle == GradientStyle.GradientFromCenter) && (index > 1))
				index %= 2;

			this.ImageSelector.SelectedPanelIndex = index;
			
			// For From Center the whole grid is invalidated; the other styles use SmartInvalidate.
			if(nGradientStyle == GradientStyle.GradientFromCenter)
				this.ImageSelector.Invalidate();
			else
				this.ImageSelector.SmartInvalidate();			

			this.NGradientFillStyleEditorUC_SelectedItemChanged(null , null);
		}

		private void HorizontalRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.ChangeGradientStyle(sender, GradientStyle.GradientHorizontal);
		}

		private void VerticalRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.ChangeGradientStyle(sender, GradientStyle.GradientVertical);
		}
		
		private void DiagonalUpRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.ChangeGradientStyle(sender, GradientStyle.GradientDiagonalUp);
		}

		private void DiagonalDownRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.ChangeGradientStyle(sender, GradientStyle.GradientDiagonalDown);
		}

		private void FromCornerRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.ChangeGradientStyle(sender, GradientStyle.GradientFromCorner);
		}

		private void FromCenterRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.ChangeGradientStyle(sender, GradientStyle.GradientFromCenter);
		}
		#endregion

		#region Refresh ImageSelector
		/// <summary>
		/// Funnels every edit into OnStyleChanged; internal callers pass null for both the sender
		/// and the arguments.
		/// </summary>
		private void NGradientFillStyleEditorUC_SelectedItemChanged(object sender, System.EventArgs e)
		{
			this.OnStyleChanged(sender, e);
		}
		#endregion

		#region Colors group box
		/// <summary>
		/// The slider with its Dark and Light labels sits at the same place as the end color button
		/// and its label, so exactly one of the two groups is shown.
		/// </summary>
		private void SetIntensityScrollBarVisible(bool bVisible)
		{
			//second color
			this.SecondColorIntensityScrollBar.Visible = bVisible;
			this.DarkLabel.Visible = bVisible;
			this.LightLabel.Visible = bVisible;

			this.EndColorButton.Visible = !bVisible;
			this.EndColorLabel.Visible = !bVisible;

		}

		/// <summary>
		/// Runs without testing Checked. It derives the end color from the slider at once, so the
		/// preview changes as soon as one-color mode is selected.
		/// </summary>
		private void OneColorRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.SetIntensityScrollBarVisible(true);
			this.SecondColorIntensityScrollBar_ValueChanged(null, null);
		}

		private void TwoColorRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			this.SetIntensityScrollBarVisible(false);
			this.OnStyleChanged(sender, e);
		}

		/// <summary>
		/// The derived color is also written to the end color button, so switching to two-color
		/// mode starts from the color last shown.
		/// </summary>
		private void SecondColorIntensityScrollBar_ValueChanged(object sender, Nevron.UI.WinForm.Controls.ScrollBarEventArgs e)
		{
			this.ImageSelector.EndColor = this.GetSecondColor();
			this.EndColorButton.Color = this.ImageSelector.EndColor;
			this.NGradientFillStyleEditorUC_SelectedItemChanged(null, null);
			ImageSelector.SmartInvalidate();
		}
		#endregion

		#endregion

		/// <summary>
		/// The three dialog buttons hand off to editing methods inherited from the texture fill
		/// style editor.
		/// </summary>
		private void TextureFillStyleButton_Click(object sender, System.EventArgs e)
		{
			this.EditTextureFillStyle(sender, e);	
		}

		private void MaterialButton_Click(object sender, System.EventArgs e)
		{
			this.EditMaterialStyle(sender, e);	
		}

		private void ImageFiltersButton_Click(object sender, System.EventArgs e)
		{
			this.EditImageFilters(sender, e);					
		}
	}
}
