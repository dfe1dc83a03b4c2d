/*
 * Edits a hatch fill style through a grid of pattern panels and two color buttons. The Style
 * getter turns the selected panel index into a HatchStyle and builds a new NHatchFillStyle from it
 * and the two button colors. The setter takes apart an existing style into the same controls and
 * copies the colors into the grid's previews. The Load handler re-lays the grid as 9 columns by 6
 * rows. Each change of selection or color raises OnStyleChanged, and the three bottom buttons hand
 * off to inherited editors.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;


namespace Nevron.Editors
{
	/// <summary>
	/// A user control that could be used to edit style description of a NHatchStyle.
	/// </summary>
	public class NHatchFillStyleEditorUC : NTextureFillStyleEditorUC
	{
		/// <summary>
		/// The grid of pattern previews; its SelectedPanelIndex is read and written as the int
		/// value of a HatchStyle, so panel N stands for HatchStyle value N.
		/// </summary>
		private NPatternImageSelector nPatternImageSelector1;
		private System.Windows.Forms.Label PatternNameLabel;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private NColorButton ForegroundColorButton;
		private NColorButton BackgroundColorButton;
		/// <summary>
		/// Display names indexed by HatchStyle int value; null until ToString first needs it, then
		/// filled once and reused.
		/// </summary>
		private string[] m_hatchStyleNameArray;
		private Nevron.UI.WinForm.Controls.NButton TextureFillStyleButton;
		private Nevron.UI.WinForm.Controls.NGroupBox ColorsGroupBox;
		private Nevron.UI.WinForm.Controls.NGroupBox PatternsGroupBox;
		private Nevron.UI.WinForm.Controls.NButton ImageFiltersButton;
		private Nevron.UI.WinForm.Controls.NButton FillStyleButton;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Constructor.
		/// </summary>
		public NHatchFillStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		// ----------------------------------------------------------------------
		// Name : Style
		/// <summary>
		/// Gets or sets the INAttribute this editor operates on.
		/// </summary>
		/// <value>The INAttribute this editor operates on.</value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		override public INAttribute Style
		{
			get
			{
				// The selected panel index is cast straight to HatchStyle; Foreground and
				// Background come from the two color buttons.
				NHatchFillStyle fillStyle = new NHatchFillStyle(
					(System.Drawing.Drawing2D.HatchStyle)nPatternImageSelector1.SelectedPanelIndex,
					ForegroundColorButton.Color,
					BackgroundColorButton.Color);

				// The inherited ComposeFillStyle receives the style only after the hatch-specific
				// values are in place.
				ComposeFillStyle(fillStyle);

				// Each read returns a new object, so edits to it only reach this editor if it is
				// assigned back through the setter.
				return fillStyle;
			}
			set
			{
				// A value that is not an NHatchFillStyle makes this cast throw
				// InvalidCastException; a null passes the cast and fails on the next line.
				NHatchFillStyle source = (NHatchFillStyle)value;

				// Mirrors the getter's cast, in the other direction.
				nPatternImageSelector1.SelectedPanelIndex = (int)source.Style;

				ForegroundColorButton.Color = source.ForegroundColor;
				BackgroundColorButton.Color = source.BackgroundColor;

				// Counterpart of the ComposeFillStyle call in the getter, given the same style
				// type.
				DecomposeFillStyle(source);
                
                // Set the colors on the nPatternImageSelector control
                SetPatternImageColors(ForegroundColorButton.Color, BackgroundColorButton.Color);
			}
		}
		// ----------------------------------------------------------------------
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		override protected void Dispose( bool disposing )
		{
			// Owned components are released only on an explicit Dispose, not during finalization;
			// the base class is disposed in both cases.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.PatternsGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.nPatternImageSelector1 = new Nevron.Editors.NPatternImageSelector();
			this.PatternNameLabel = new System.Windows.Forms.Label();
			this.ForegroundColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.BackgroundColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.TextureFillStyleButton = new Nevron.UI.WinForm.Controls.NButton();
			this.FillStyleButton = new Nevron.UI.WinForm.Controls.NButton();
			this.ImageFiltersButton = new Nevron.UI.WinForm.Controls.NButton();
			this.ColorsGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.PatternsGroupBox.SuspendLayout();
			this.ColorsGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(16, 58);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(108, 14);
			this.label2.TabIndex = 2;
			this.label2.Text = "Background color:";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(16, 26);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(101, 14);
			this.label1.TabIndex = 0;
			this.label1.Text = "Foreground color:";
			// 
			// PatternsGroupBox
			// 
			this.PatternsGroupBox.Controls.Add(this.nPatternImageSelector1);
			this.PatternsGroupBox.Controls.Add(this.PatternNameLabel);
			this.PatternsGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.PatternsGroupBox.ImageIndex = 0;
			this.PatternsGroupBox.Location = new System.Drawing.Point(0, 80);
			this.PatternsGroupBox.Name = "PatternsGroupBox";
			this.PatternsGroupBox.Size = new System.Drawing.Size(280, 256);
			this.PatternsGroupBox.TabIndex = 1;
			this.PatternsGroupBox.TabStop = false;
			this.PatternsGroupBox.Text = "Patterns";
			// 
			// nPatternImageSelector1
			// 
			this.nPatternImageSelector1.AcceptDeleteButton = false;
			this.nPatternImageSelector1.AcceptEnterKey = false;
			this.nPatternImageSelector1.AllowMultipleSelection = false;
			this.nPatternImageSelector1.BeginColor = System.Drawing.Color.White;
			this.nPatternImageSelector1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.nPatternImageSelector1.EndColor = System.Drawing.Color.Black;
			this.nPatternImageSelector1.LayoutStrategy = LayoutStrategy.lsHorizontalOverflow;
			this.nPatternImageSelector1.Location = new System.Drawing.Point(3, 16);
			this.nPatternImageSelector1.LockInvalidate = false;
			this.nPatternImageSelector1.MaxColCount = 8;
			this.nPatternImageSelector1.MaxRowCount = 8;
			this.nPatternImageSelector1.Name = "nPatternImageSelector1";
			this.nPatternImageSelector1.PanelDistance = new System.Drawing.Size(2, 2);
			this.nPatternImageSelector1.PanelSize = new System.Drawing.Size(40, 40);
			this.nPatternImageSelector1.RespondToKeyboardEvents = true;
			this.nPatternImageSelector1.RespondToMouseEvents = true;
			this.nPatternImageSelector1.SelectedPanel = null;
			this.nPatternImageSelector1.SelectedPanelIndex = -1;
			this.nPatternImageSelector1.Size = new System.Drawing.Size(274, 214);
			this.nPatternImageSelector1.TabIndex = 0;
			this.nPatternImageSelector1.SelectedItemChanged += new System.EventHandler(this.OnPanelViewSelectedItemChanged);
			// 
			// PatternNameLabel
			// 
			this.PatternNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.PatternNameLabel.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.PatternNameLabel.Location = new System.Drawing.Point(3, 230);
			this.PatternNameLabel.Name = "PatternNameLabel";
			this.PatternNameLabel.Size = new System.Drawing.Size(274, 23);
			this.PatternNameLabel.TabIndex = 1;
            this.PatternNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// ForegroundColorButton
			// 
			this.ForegroundColorButton.ArrowClickOptions = false;
			this.ForegroundColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.ForegroundColorButton.Location = new System.Drawing.Point(128, 16);
			this.ForegroundColorButton.Name = "ForegroundColorButton";
			this.ForegroundColorButton.Size = new System.Drawing.Size(104, 24);
			this.ForegroundColorButton.TabIndex = 1;
			this.ForegroundColorButton.ColorChanged += new System.EventHandler(this.OnForegroundColorChanged);
			// 
			// BackgroundColorButton
			// 
			this.BackgroundColorButton.ArrowClickOptions = false;
            this.BackgroundColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.BackgroundColorButton.Location = new System.Drawing.Point(128, 48);
			this.BackgroundColorButton.Name = "BackgroundColorButton";
			this.BackgroundColorButton.Size = new System.Drawing.Size(104, 24);
			this.BackgroundColorButton.TabIndex = 3;
			this.BackgroundColorButton.ColorChanged += new System.EventHandler(this.OnBackgroundColorChanged);
			// 
			// TextureFillStyleButton
			// 
			this.TextureFillStyleButton.Location = new System.Drawing.Point(184, 344);
			this.TextureFillStyleButton.Name = "TextureFillStyleButton";
			this.TextureFillStyleButton.Size = new System.Drawing.Size(96, 23);
			this.TextureFillStyleButton.TabIndex = 4;
			this.TextureFillStyleButton.Text = "Texture fill style...";
			this.TextureFillStyleButton.Click += new System.EventHandler(this.OnTextureFillStyle);
			// 
			// FillStyleButton
			// 
			this.FillStyleButton.Location = new System.Drawing.Point(0, 344);
			this.FillStyleButton.Name = "MaterialButton";
			this.FillStyleButton.Size = new System.Drawing.Size(80, 23);
			this.FillStyleButton.TabIndex = 2;
			this.FillStyleButton.Text = "Material...";
			this.FillStyleButton.Click += new System.EventHandler(this.OnFillStyle);
			// 
			// ImageFiltersButton
			// 
			this.ImageFiltersButton.Location = new System.Drawing.Point(88, 344);
			this.ImageFiltersButton.Name = "ImageFiltersButton";
			this.ImageFiltersButton.Size = new System.Drawing.Size(88, 23);
			this.ImageFiltersButton.TabIndex = 3;
			this.ImageFiltersButton.Text = "Image filters...";
			this.ImageFiltersButton.Click += new System.EventHandler(this.OnImageFilters);
			// 
			// ColorsGroupBox
			// 
			this.ColorsGroupBox.Controls.Add(this.label1);
			this.ColorsGroupBox.Controls.Add(this.ForegroundColorButton);
			this.ColorsGroupBox.Controls.Add(this.BackgroundColorButton);
			this.ColorsGroupBox.Controls.Add(this.label2);
			this.ColorsGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.ColorsGroupBox.ImageIndex = 0;
			this.ColorsGroupBox.Location = new System.Drawing.Point(0, 0);
			this.ColorsGroupBox.Name = "ColorsGroupBox";
			this.ColorsGroupBox.Size = new System.Drawing.Size(280, 80);
			this.ColorsGroupBox.TabIndex = 0;
			this.ColorsGroupBox.TabStop = false;
			this.ColorsGroupBox.Text = "Colors";
			// 
			// NHatchFillStyleEditorUC
			// 
			this.Controls.Add(this.PatternsGroupBox);
			this.Controls.Add(this.ColorsGroupBox);
			this.Controls.Add(this.ImageFiltersButton);
			this.Controls.Add(this.TextureFillStyleButton);
			this.Controls.Add(this.FillStyleButton);
			this.Name = "NHatchFillStyleEditorUC";
			this.Size = new System.Drawing.Size(280, 367);
			this.Load += new System.EventHandler(this.NHatchFillStyleEditorUC_Load);
			this.PatternsGroupBox.ResumeLayout(false);
			this.ColorsGroupBox.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Replaces the designer layout (8 columns of 40x40 panels) with 9 columns by 6 rows fitted
		/// to the grid's client area. With the designer client size of 274x214, width = (274 -
		/// 10)/9 = 29 and height = (214 - 7)/6 = 34. Integer division drops the remaining pixels.
		/// </summary>
		private void NHatchFillStyleEditorUC_Load(object sender, System.EventArgs e)
		{
			nPatternImageSelector1.LayoutStrategy = LayoutStrategy.lsHorizontalMaxCol;
			nPatternImageSelector1.MaxColCount = 9;
			// One pixel of gap: 10 gaps across 9 columns and 7 gaps down 6 rows, counting a gap on
			// each outer edge.
			int litleDist = 1;
			int width = nPatternImageSelector1.ClientRectangle.Width;
			int height = nPatternImageSelector1.ClientRectangle.Height;
			width = (width - litleDist*10)/9;
			height = (height - litleDist*7)/ 6;
			nPatternImageSelector1.PanelSize = new Size(width,height);
			nPatternImageSelector1.PanelDistance = new Size(litleDist,litleDist);
			// The new size, spacing and column settings take effect in this RearrangePanels call,
			// which is why it comes last.
			nPatternImageSelector1.RearrangePanels();
			// When nothing is selected the index is -1, and ToString's range check makes the label
			// empty.
			PatternNameLabel.Text = ToString((System.Drawing.Drawing2D.HatchStyle)nPatternImageSelector1.SelectedPanelIndex);
		}

		/// <summary>
		/// Maps a HatchStyle to a readable name by indexing the lazily built table with the enum's
		/// int value. Values outside the table return an empty string.
		/// </summary>
		private string ToString(System.Drawing.Drawing2D.HatchStyle hatchStyle)
		{
			if(m_hatchStyleNameArray == null)
			{
				// The table is sized to the largest enum value plus one, not to the member count,
				// so that any value can be used directly as an index even if values repeat or
				// leave gaps.
				int maxIndex = 0;
				Array allHatchStyles = Enum.GetValues(typeof(System.Drawing.Drawing2D.HatchStyle));
				for(int i = 0; i < allHatchStyles.Length; i++)
				{
					if(maxIndex < (int)allHatchStyles.GetValue(i))
						maxIndex = (int)allHatchStyles.GetValue(i);
				}
				m_hatchStyleNameArray = new string[maxIndex+1];

				// Enum members that share a value write to the same slot. A value with no entry
				// here stays null, and ToString returns that null.
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent50 ] = "50%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent05 ] = "5%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent10 ] = "10%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent20 ] = "20%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent25 ] = "25%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent30 ] = "30%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent40 ] = "40%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent60 ] = "60%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent70 ] = "70%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent75 ] = "75%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent80 ] = "80%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Percent90 ] = "90%";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.LightDownwardDiagonal ] = "Light Downward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.LightUpwardDiagonal ] = "Light Upward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DarkDownwardDiagonal ] = "Dark Downward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DarkUpwardDiagonal ] = "Dark Upward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.WideDownwardDiagonal ] = "Wide Downward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.WideUpwardDiagonal ] = "Wide Upward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.LightVertical ] = "Light Vertical";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.LightHorizontal ] = "Light Horizontal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.NarrowVertical ] = "Narrow Vertical";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.NarrowHorizontal ] = "Narrow Horizontal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DarkVertical ] = "Dark Vertical";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DarkHorizontal ] = "Dark Horizontal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DashedDownwardDiagonal ] = "Dashed Downward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DashedUpwardDiagonal ] = "Dashed Upward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DashedHorizontal ] = "Dashed Horizontal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DashedVertical ] = "Dashed Vertical";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.SmallConfetti ] = "Small Confetti";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.LargeConfetti ] = "Large Confetti";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.ZigZag ] = "Zig Zag";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Wave ] = "Wave";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DiagonalBrick ] = "Diagonal Brick";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.HorizontalBrick ] = "Horizontal Brick";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Weave ] = "Weave";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Plaid ] = "Plaid";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Divot ] = "Divot";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DottedGrid ] = "Dotted Grid";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DottedDiamond ] = "Dotted Diamond";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Shingle ] = "Shingle";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Trellis ] = "Trellis";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Sphere ] = "Sphere";
                m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.SmallGrid ] = "Small Grid";
                m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.LargeGrid ] = "Large Grid";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.SmallCheckerBoard ] = "Small Checker Board";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.LargeCheckerBoard ] = "Large Checker Board";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.OutlinedDiamond ] = "Outlined Diamond";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.SolidDiamond ] = "Solid Diamond";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Vertical ] = "Vertical";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.Horizontal ] = "Horizontal";
                m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal ] = "Forward Diagonal";
                m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal ] = "Backward Diagonal";
				m_hatchStyleNameArray[ (int)System.Drawing.Drawing2D.HatchStyle.DiagonalCross ] = "Diagonal Cross";
			}
			
			// Catches the -1 produced when no panel is selected, as well as any cast value past
			// the table's end.
			if(hatchStyle < 0 || (int)hatchStyle >= m_hatchStyleNameArray.Length)
				return "";

			return m_hatchStyleNameArray[(int)hatchStyle];
		}

		/// <summary>
        /// Sets the colors of the pattern image selector
		/// </summary>
		private void SetPatternImageColors(Color beginColor , Color endColor)
		{
			// Both colors are assigned while LockInvalidate is true, and SmartInvalidate is called
			// once afterwards, so the two changes are handled as one update.
			nPatternImageSelector1.LockInvalidate = true;

			// Foreground goes to BeginColor and background to EndColor, matching the designer
			// defaults of white and black.
			nPatternImageSelector1.BeginColor = beginColor;
			nPatternImageSelector1.EndColor = endColor;

			nPatternImageSelector1.LockInvalidate = false;
			nPatternImageSelector1.SmartInvalidate();
		}

		/// <summary>
		/// Both color handlers push both colors because SetPatternImageColors always takes them as
		/// a pair; the listeners are notified only after the previews are updated.
		/// </summary>
		private void OnForegroundColorChanged(object sender, System.EventArgs e)
		{
            // Set the colors on the nPatternImageSelector control
            SetPatternImageColors(ForegroundColorButton.Color, BackgroundColorButton.Color);

			// Notify listeners for the fill style change
			OnStyleChanged(sender, e);
		}

		private void OnBackgroundColorChanged(object sender, System.EventArgs e)
		{
            // Set the colors on the nPatternImageSelector control
            SetPatternImageColors(ForegroundColorButton.Color, BackgroundColorButton.Color);

			// Notify listeners for the fill style change
			OnStyleChanged(sender, e);
		}

		/// <summary>
		/// Refreshes the name label and notifies listeners for a real selection. An index of -1 (no
		/// selection) is ignored, so the label keeps the last name.
		/// </summary>
		private void OnPanelViewSelectedItemChanged(object sender, System.EventArgs e)
		{
			int hatchIndex = nPatternImageSelector1.SelectedPanelIndex;

			if(hatchIndex != -1)
			{
				PatternNameLabel.Text = ToString((System.Drawing.Drawing2D.HatchStyle)hatchIndex);

				// Notify listeners for the fill style change
				OnStyleChanged(sender, e);
			}
		}

		/// <summary>
		/// The "Material..." button hands off to the inherited EditMaterialStyle with the same
		/// sender and arguments.
		/// </summary>
		private void OnFillStyle(object sender, System.EventArgs e)
		{
			EditMaterialStyle(sender,e);
		}

		/// <summary>
		/// Hands off to the inherited EditTextureFillStyle.
		/// </summary>
		private void OnTextureFillStyle(object sender, System.EventArgs e)
		{
			EditTextureFillStyle(sender,e);
		}

		/// <summary>
		/// Hands off to the inherited EditImageFilters.
		/// </summary>
		private void OnImageFilters(object sender, System.EventArgs e)
		{
			EditImageFilters(sender, e);
		}
	}
}
