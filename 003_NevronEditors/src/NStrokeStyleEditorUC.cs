/*
 * A user control that edits a stroke style's color, width, dash factor, dash pattern, dash cap and
 * line join. The Style setter writes a copy of the given style into the child controls, with
 * m_bUpdating raised while it does so. The getter builds a new style from the controls, tests it
 * by creating a pen, and returns a clone of the last style that passed that test. Changes in the
 * child controls are passed on through OnStyleChanged; the width editor's handler is attached in
 * Load rather than in InitializeComponent.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Drawing2D;

using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// Summary description for NStrokeStyleEditorUC.
	/// </summary>
	public class NStrokeStyleEditorUC : NStyleEditorUC
	{
		#region Fields

		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.Label label1;
		private Nevron.UI.WinForm.Controls.NColorButton			m_ColorButton;
		private System.Windows.Forms.Label label3;
		private Nevron.UI.WinForm.Controls.NNumericUpDown			m_FactorUpDown;
		private Nevron.UI.WinForm.Controls.NRadioButton			m_PredefinedRadioButton;
		private Nevron.UI.WinForm.Controls.NRadioButton			m_CustomRadioButton;
		private Nevron.UI.WinForm.Controls.NGroupBox			m_DashAndStyleGroupBox;
		private System.Windows.Forms.Label label4;
		private Nevron.UI.WinForm.Controls.NComboBox				m_LineJoinComboBox;
		private System.Windows.Forms.Label label6;
		private Nevron.UI.WinForm.Controls.NComboBox				m_DashCapComboBox;
		private NLengthEditorUC					m_LengthEditorUC;
		private Nevron.UI.WinForm.Controls.NGroupBox			m_AppearanceGroupBox;
		private Nevron.UI.WinForm.Controls.NGroupBox			m_CapAndJoinGroupBox;
		private NDashStyleButton				m_PredefinedDashStyleButton;
		/// <summary>
		/// Holds the last style built from the controls whose pen was created without an exception.
		/// The getter falls back to it and only ever hands out clones of it.
		/// </summary>
		private Nevron.GraphicsCore.NStrokeStyle				m_StrokeStyle;
		/// <summary>
		/// Sets a fixed 96 by 96 resolution, used only to create the test pen in the Style getter.
		/// </summary>
		private Nevron.GraphicsCore.NLengthConverter			m_LengthConverter;
		private NLinePatternImageSelector m_LinePatternImageSelector;
		
		#endregion

		#region Constructors

		public NStrokeStyleEditorUC()
		{
			InitializeComponent();

			// Init the dash cap combo box
			string[] dashCapNames = System.Enum.GetNames(typeof(DashCap));
			// The combo items are the enum names in Enum.GetNames order. The Style getter and
			// setter convert between these strings and values by name, so the items must stay
			// plain enum names.
			int i = 0;
			for (i = 0; i < dashCapNames.Length; i++)
			{
				m_DashCapComboBox.Items.Add(dashCapNames[i]);
			}
			
			// Init the line join combo box
			string[] lineJoinNames = System.Enum.GetNames(typeof(LineJoin));
			for (i = 0; i < lineJoinNames.Length; i++)
			{
				m_LineJoinComboBox.Items.Add(lineJoinNames[i]);
			}

			// Stops the width from going below zero.
			m_LengthEditorUC.LengthValueNumericUpDown.Minimum = 0;
			m_LengthEditorUC.LengthLabel.Text = "Width:";

			// Init the stroke style
			m_StrokeStyle = new NStrokeStyle();

			// Create a length coonverter
			m_LengthConverter = new NLengthConverter(new NResolution(96f, 96f));
		}

		#endregion

		#region Public Overridden Properties
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override Nevron.Utility.INAttribute Style
		{
			get
			{
				// A fresh style is built on every read, so reading Style always reflects what the
				// controls show at that moment.
				NStrokeStyle strokeStyle = new NStrokeStyle();

				// Update the style data
				strokeStyle.m_Color = m_ColorButton.Color;
				strokeStyle.m_Width = m_LengthEditorUC.Length;
				// The designer limits the factor to 1 through 256, so the cast to ushort cannot
				// lose digits.
				strokeStyle.m_lFactor = (ushort)m_FactorUpDown.Value;

				// Update the line join
				if (m_LineJoinComboBox.SelectedItem != null && ((string)m_LineJoinComboBox.SelectedItem).Length > 0)
				{
					// If nothing is selected, or the selection is empty, the join keeps the
					// default of a new NStrokeStyle; the dash cap below works the same way.
					strokeStyle.m_LineJoin = (LineJoin)NSystem.EnumStringToValue(typeof(LineJoin), (string)m_LineJoinComboBox.SelectedItem);
				}
				
				// Update the dash cap
				if (m_DashCapComboBox.SelectedItem != null && ((string)m_DashCapComboBox.SelectedItem).Length > 0)
				{
					strokeStyle.m_DashCap = (DashCap)NSystem.EnumStringToValue(typeof(DashCap), (string)m_DashCapComboBox.SelectedItem);
				}
				
				// The radio buttons decide which of the two pattern controls supplies the pattern;
				// the value in the other control is ignored.
				if (m_PredefinedRadioButton.Checked)
				{
					strokeStyle.m_lLinePattern = (int)m_PredefinedDashStyleButton.LinePattern;
				}
				else
				{
					strokeStyle.m_lLinePattern = m_LinePatternImageSelector.LinePattern;
				}

				// Try to configure the pen
				try
				{
					// The pen is created only to find out whether these settings produce a usable
					// pen, and it is disposed at once. On success the new style becomes the
					// fallback.
					Pen tempPen = strokeStyle.CreatePen(m_LengthConverter);
					if (tempPen != null)
						tempPen.Dispose();
					m_StrokeStyle = strokeStyle;
				}
				catch
				{
					// On failure, the last good style is written back into the controls, which
					// undoes the user's change. The getter then returns a clone of that older
					// style.
					this.Style = m_StrokeStyle;
				}				

				// A clone is returned so that a caller who changes the result cannot alter the
				// fallback style.
				return (NStrokeStyle)m_StrokeStyle.Clone();
			}
			set
			{
				// A value that is not an NStrokeStyle makes this cast throw. A null value passes
				// the cast and is replaced by a default style.
				NStrokeStyle strokeStyle = (NStrokeStyle)value;
				
				m_bUpdating = true;

				if (strokeStyle == null)
					strokeStyle = new NStrokeStyle();
				else
					strokeStyle = (NStrokeStyle)((NStrokeStyle)value).Clone();

				// Items are selected by their enum name string, which matches the items added in
				// the constructor.
				m_LineJoinComboBox.SelectedItem = NSystem.EnumValueToString(typeof(LineJoin), (int)strokeStyle.m_LineJoin);
				m_DashCapComboBox.SelectedItem = NSystem.EnumValueToString(typeof(DashCap), (int)strokeStyle.m_DashCap);
				
				m_ColorButton.Color = strokeStyle.m_Color;
				m_LengthEditorUC.Length = strokeStyle.m_Width;
				m_FactorUpDown.Value = strokeStyle.m_lFactor;
				m_LinePatternImageSelector.AllowMultipleSelection = true;

				// Check for predefined pattern
				bool isPredefinedValue = false;
				// This searches the public static fields of LinePattern, which are its named
				// values, to see whether the style's pattern equals one of them.
				FieldInfo[] myFieldInfo = typeof(LinePattern).GetFields(BindingFlags.Static | BindingFlags.Public);
				
				foreach (FieldInfo fi in myFieldInfo)
				{
					if ((int)fi.GetValue(null) == strokeStyle.m_lLinePattern)
					{
						isPredefinedValue = true;
						break;
					}
				}

				// The custom selector is always given the pattern, so the current pattern is
				// already shown if the user switches to Custom later.
				m_LinePatternImageSelector.LinePattern = (ushort)strokeStyle.m_lLinePattern;
				
				if (isPredefinedValue)
				{
					// Checking a radio button raises its CheckedChanged event. That handler
					// switches which dash control is enabled and calls OnStyleChanged.
					m_PredefinedRadioButton.Checked = true;
					m_PredefinedDashStyleButton.LinePattern = (LinePattern)strokeStyle.m_lLinePattern;
				}
				else
				{
					m_CustomRadioButton.Checked = true;
				}

				m_bUpdating = false;
			}
		}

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

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.m_ColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.m_FactorUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.m_PredefinedRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.m_CustomRadioButton = new Nevron.UI.WinForm.Controls.NRadioButton();
			this.m_LinePatternImageSelector = new NLinePatternImageSelector();
			this.m_DashAndStyleGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.m_PredefinedDashStyleButton = new NDashStyleButton();
			this.label4 = new System.Windows.Forms.Label();
			this.m_LineJoinComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.label6 = new System.Windows.Forms.Label();
			this.m_DashCapComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.m_AppearanceGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.m_LengthEditorUC = new NLengthEditorUC();
			this.m_CapAndJoinGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			((System.ComponentModel.ISupportInitialize)(this.m_FactorUpDown)).BeginInit();
			this.m_DashAndStyleGroupBox.SuspendLayout();
			this.m_AppearanceGroupBox.SuspendLayout();
			this.m_CapAndJoinGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 19);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(45, 23);
			this.label1.TabIndex = 0;
			this.label1.Text = "Color:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(7, 69);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(45, 20);
			this.label3.TabIndex = 4;
			this.label3.Text = "Factor:";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// m_ColorButton
			// 
			this.m_ColorButton.ArrowClickOptions = false;
			this.m_ColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_ColorButton.Location = new System.Drawing.Point(58, 19);
			this.m_ColorButton.Name = "ColorButton";
			this.m_ColorButton.Size = new System.Drawing.Size(118, 23);
			this.m_ColorButton.TabIndex = 1;
			this.m_ColorButton.ColorChanged += new System.EventHandler(this.m_ColorButton_ColorChanged);
			// 
			// m_FactorUpDown
			// 
			this.m_FactorUpDown.Location = new System.Drawing.Point(87, 69);
			this.m_FactorUpDown.Maximum = new decimal(new int[] {
																256,
																0,
																0,
																0});
			this.m_FactorUpDown.Minimum = new decimal(new int[] {
																1,
																0,
																0,
																0});
			this.m_FactorUpDown.Name = "FactorUpDown";
			this.m_FactorUpDown.Size = new System.Drawing.Size(70, 20);
			this.m_FactorUpDown.TabIndex = 5;
			this.m_FactorUpDown.Value = new decimal(new int[] {
															  1,
															  0,
															  0,
															  0});
			this.m_FactorUpDown.ValueChanged += new System.EventHandler(this.FactorUpDown_ValueChanged);
			// 
			// m_PredefinedRadioButton
			// 
			this.m_PredefinedRadioButton.Location = new System.Drawing.Point(8, 19);
			this.m_PredefinedRadioButton.Name = "PredefinedRadioButton";
			this.m_PredefinedRadioButton.Size = new System.Drawing.Size(77, 24);
			this.m_PredefinedRadioButton.TabIndex = 0;
			this.m_PredefinedRadioButton.Text = "Predefined";
			this.m_PredefinedRadioButton.CheckedChanged += new System.EventHandler(this.fillWithPredefinedDashStyleRadio_CheckedChanged);
			// 
			// m_CustomRadioButton
			// 
			this.m_CustomRadioButton.Location = new System.Drawing.Point(8, 43);
			this.m_CustomRadioButton.Name = "CustomRadioButton";
			this.m_CustomRadioButton.Size = new System.Drawing.Size(65, 24);
			this.m_CustomRadioButton.TabIndex = 2;
			this.m_CustomRadioButton.Text = "Custom";
			this.m_CustomRadioButton.CheckedChanged += new System.EventHandler(this.fillWithCustomColorRadio_CheckedChanged);
			// 
			// m_LinePatternImageSelector
			// 
			this.m_LinePatternImageSelector.AcceptDeleteButton = false;
			this.m_LinePatternImageSelector.AcceptEnterKey = false;
			this.m_LinePatternImageSelector.AllowMultipleSelection = false;
			this.m_LinePatternImageSelector.LayoutStrategy = LayoutStrategy.lsHorizontalOverflow;
			this.m_LinePatternImageSelector.Location = new System.Drawing.Point(73, 49);
			this.m_LinePatternImageSelector.LockInvalidate = false;
			this.m_LinePatternImageSelector.MaxColCount = 8;
			this.m_LinePatternImageSelector.MaxRowCount = 8;
			this.m_LinePatternImageSelector.Name = "nLinePatternImageSelector1";
			this.m_LinePatternImageSelector.PanelDistance = new System.Drawing.Size(1, 1);
			this.m_LinePatternImageSelector.PanelSize = new System.Drawing.Size(11, 11);
			this.m_LinePatternImageSelector.RespondToKeyboardEvents = true;
			this.m_LinePatternImageSelector.RespondToMouseEvents = true;
			this.m_LinePatternImageSelector.SelectedPanel = null;
			this.m_LinePatternImageSelector.SelectedPanelIndex = -1;
			this.m_LinePatternImageSelector.Size = new System.Drawing.Size(194, 11);
			this.m_LinePatternImageSelector.TabIndex = 3;
			this.m_LinePatternImageSelector.SelectedItemChanged += new System.EventHandler(this.PredefinedLinePatternImageSelector_SelectedItemChanged);
			// 
			// m_DashAndStyleGroupBox
			// 
			this.m_DashAndStyleGroupBox.Controls.Add(this.m_LinePatternImageSelector);
			this.m_DashAndStyleGroupBox.Controls.Add(this.m_CustomRadioButton);
			this.m_DashAndStyleGroupBox.Controls.Add(this.m_PredefinedRadioButton);
			this.m_DashAndStyleGroupBox.Controls.Add(this.label3);
			this.m_DashAndStyleGroupBox.Controls.Add(this.m_FactorUpDown);
			this.m_DashAndStyleGroupBox.Controls.Add(this.m_PredefinedDashStyleButton);
			this.m_DashAndStyleGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_DashAndStyleGroupBox.ImageIndex = 0;
			this.m_DashAndStyleGroupBox.Location = new System.Drawing.Point(0, 82);
			this.m_DashAndStyleGroupBox.Name = "DashAndStyleGroupBox";
			this.m_DashAndStyleGroupBox.Size = new System.Drawing.Size(272, 98);
			this.m_DashAndStyleGroupBox.TabIndex = 1;
			this.m_DashAndStyleGroupBox.TabStop = false;
			this.m_DashAndStyleGroupBox.Text = "Dash style";
			// 
			// m_PredefinedDashStyleButton
			// 
			this.m_PredefinedDashStyleButton.ArrowClickOptions = false;
			this.m_PredefinedDashStyleButton.LinePattern = (Nevron.GraphicsCore.LinePattern)0x3333;
			this.m_PredefinedDashStyleButton.Location = new System.Drawing.Point(87, 20);
			this.m_PredefinedDashStyleButton.Name = "PredefinedDashStyleButton";
			this.m_PredefinedDashStyleButton.Size = new System.Drawing.Size(177, 23);
			this.m_PredefinedDashStyleButton.TabIndex = 1;
			this.m_PredefinedDashStyleButton.LinePatternChanged += new System.EventHandler(this.m_PredefinedDashStyleButton_LinePatternChanged);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(8, 48);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(65, 17);
			this.label4.TabIndex = 2;
			this.label4.Text = "Line join:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// m_LineJoinComboBox
			// 
			this.m_LineJoinComboBox.Location = new System.Drawing.Point(87, 44);
			this.m_LineJoinComboBox.Name = "LineJoinComboBox";
			this.m_LineJoinComboBox.Size = new System.Drawing.Size(114, 21);
			this.m_LineJoinComboBox.TabIndex = 3;
			this.m_LineJoinComboBox.SelectedIndexChanged += new System.EventHandler(this.m_LineJoinComboBox_LineJoinChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 22);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(65, 19);
			this.label6.TabIndex = 0;
			this.label6.Text = "Dash cap:";
			// 
			// m_DashCapComboBox
			// 
			this.m_DashCapComboBox.Location = new System.Drawing.Point(87, 18);
			this.m_DashCapComboBox.Name = "DashCapComboBox";
			this.m_DashCapComboBox.Size = new System.Drawing.Size(114, 21);
			this.m_DashCapComboBox.TabIndex = 1;
			this.m_DashCapComboBox.SelectedIndexChanged += new System.EventHandler(this.dashCapComboBox_DashCapChanged);
			// 
			// m_AppearanceGroupBox
			// 
			this.m_AppearanceGroupBox.Controls.Add(this.m_LengthEditorUC);
			this.m_AppearanceGroupBox.Controls.Add(this.m_ColorButton);
			this.m_AppearanceGroupBox.Controls.Add(this.label1);
			this.m_AppearanceGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_AppearanceGroupBox.ImageIndex = 0;
			this.m_AppearanceGroupBox.Location = new System.Drawing.Point(0, 0);
			this.m_AppearanceGroupBox.Name = "AppearanceGroupBox";
			this.m_AppearanceGroupBox.Size = new System.Drawing.Size(272, 82);
			this.m_AppearanceGroupBox.TabIndex = 0;
			this.m_AppearanceGroupBox.TabStop = false;
			this.m_AppearanceGroupBox.Text = "Appearance";
			// 
			// m_LengthEditorUC
			// 
			this.m_LengthEditorUC.Location = new System.Drawing.Point(8, 52);
			this.m_LengthEditorUC.Name = "LengthEditorUC";
			this.m_LengthEditorUC.Size = new System.Drawing.Size(256, 24);
			this.m_LengthEditorUC.TabIndex = 2;
			// 
			// m_CapAndJoinGroupBox
			// 
			this.m_CapAndJoinGroupBox.Controls.Add(this.label4);
			this.m_CapAndJoinGroupBox.Controls.Add(this.m_DashCapComboBox);
			this.m_CapAndJoinGroupBox.Controls.Add(this.m_LineJoinComboBox);
			this.m_CapAndJoinGroupBox.Controls.Add(this.label6);
			this.m_CapAndJoinGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_CapAndJoinGroupBox.ImageIndex = 0;
			this.m_CapAndJoinGroupBox.Location = new System.Drawing.Point(0, 180);
			this.m_CapAndJoinGroupBox.Name = "CapAndJoinGroupBox";
			this.m_CapAndJoinGroupBox.Size = new System.Drawing.Size(272, 76);
			this.m_CapAndJoinGroupBox.TabIndex = 2;
			this.m_CapAndJoinGroupBox.TabStop = false;
			this.m_CapAndJoinGroupBox.Text = "Cap and Join";
			// 
			// NStrokeStyleEditorUC
			// 
			this.Controls.Add(this.m_CapAndJoinGroupBox);
			this.Controls.Add(this.m_DashAndStyleGroupBox);
			this.Controls.Add(this.m_AppearanceGroupBox);
			this.Name = "NStrokeStyleEditorUC";
			this.Size = new System.Drawing.Size(272, 256);
			this.Load += new System.EventHandler(this.NStrokeStyleEditorUC_Load);
			((System.ComponentModel.ISupportInitialize)(this.m_FactorUpDown)).EndInit();
			this.m_DashAndStyleGroupBox.ResumeLayout(false);
			this.m_AppearanceGroupBox.ResumeLayout(false);
			this.m_CapAndJoinGroupBox.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		#region Private Methods

		/// <summary>
		/// Enables or disables the user interface.
		/// </summary>
		/// <param name="enabled">true to enable the predefined dash style button, false to enable the custom pattern selector</param>
		private void SetDashStyleUIEnabled(bool enabled)
		{
			// Exactly one of the two pattern controls is enabled at any time.
			m_PredefinedDashStyleButton.Enabled = enabled;
			m_LinePatternImageSelector.Enabled = !enabled;
		}

		#endregion

		#region Event Handlers

		private void m_ColorButton_ColorChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void m_LengthEditorUC_LengthChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void PredefinedLinePatternImageSelector_SelectedItemChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void m_LineJoinComboBox_LineJoinChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void fillWithPredefinedDashStyleRadio_CheckedChanged(object sender, System.EventArgs e)
		{	
			bool isPredefined = true;
			// Because isPredefined is always true, this simply passes whether the Predefined
			// button is checked.
			this.SetDashStyleUIEnabled(m_PredefinedRadioButton.Checked == isPredefined);
			OnStyleChanged(sender, e);
		}

		private void fillWithCustomColorRadio_CheckedChanged(object sender, System.EventArgs e)
		{
			// Checking Custom disables the predefined button and enables the pattern selector.
			this.SetDashStyleUIEnabled(!m_CustomRadioButton.Checked);	
			OnStyleChanged(sender, e);
		}

		private void NStrokeStyleEditorUC_Load(object sender, System.EventArgs e)
		{
			NUIManager.ApplyPalette(this);
			// Width changes reach OnStyleChanged only through this subscription.
			m_LengthEditorUC.LengthChanged += new EventHandler(OnStyleChanged);
		}

		private void dashCapComboBox_DashCapChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);	
		}

		private void FactorUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void m_PredefinedDashStyleButton_LinePatternChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		#endregion
	}
}
