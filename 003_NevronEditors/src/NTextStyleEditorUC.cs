/*
 * Provides a tabbed editor for text styles. The Text page combines a nested font style editor with
 * text format and tab options, and the Position page combines a nested string format editor with
 * an offset and an orientation. The Style setter loads the controls from an NTextStyle, and the
 * getter builds a new one from them. Changes from the nested editors, the offset and the
 * orientation are forwarded through OnStyleChanged. NTextStyleTypeEditor paints a preview of a
 * text style and opens the editing dialog, and its NoAutomatic subclass turns off automatic
 * styles.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Nevron.UI.WinForm.Controls;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Editors
{
	public class NTextStyleEditorUC : NCompositeStyleEditorUC
	{
		#region Constructors
		public NTextStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			this.InitializeComponent();

			// The combo lists TextFormat names in enum order, and Style reads and writes its
			// SelectedIndex as the enum value, so positions must line up with that cast.
			Array values = Enum.GetNames(typeof(TextFormat));
			for(int i = 0; i < values.Length; i++)
			{
				this.TextFormatComboBox.Items.Add((string)values.GetValue(i));
			}
		}

		#endregion

		#region Design Property

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style 
		{
			get
			{
				NTextStyle textStyle = new NTextStyle();
				textStyle.FontStyle = (NFontStyle)this.FontStyleEditorUC.Style;
				textStyle.StringFormatStyle = (NStringFormatStyle)this.StringFormatStyleEditorUC.Style;
				textStyle.Orientation = (float)this.OrientationNumericUpDown.Value;
				textStyle.Offset = this.OffsetEditorUC.Point;
				textStyle.TextFormat = (TextFormat)this.TextFormatComboBox.SelectedIndex;
				textStyle.ReplaceTabsWithSpaces = this.ReplaceTabsWithSpacesCheckBox.Checked;
				textStyle.TabSizeInSpaces = (int)this.TabSizeInSpacesNumericUpDown.Value;
        
				// A new NTextStyle is built on each get, so callers never receive an instance held
				// by this editor.
				this.UpdateStyle(textStyle);
        
				return textStyle;
			}
			set
			{
				// m_bUpdating stays true while the controls are loaded and is cleared only after
				// CheckAndAssignStyle.
				m_bUpdating = true;

				// A null value loads the defaults of a new NTextStyle; any other value must be an
				// NTextStyle for the cast to succeed.
				NTextStyle textStyle = (value == null) ? new NTextStyle() : (NTextStyle)value;

				this.FontStyleEditorUC.Style = textStyle.FontStyle;
				this.StringFormatStyleEditorUC.Style = textStyle.StringFormatStyle;
				this.OffsetEditorUC.Point = textStyle.Offset;
				this.OrientationNumericUpDown.Value = (decimal)textStyle.Orientation;
				this.TextFormatComboBox.SelectedIndex = (int)textStyle.TextFormat;
				this.ReplaceTabsWithSpacesCheckBox.Checked = textStyle.ReplaceTabsWithSpaces;
				this.TabSizeInSpacesNumericUpDown.Value = (decimal)textStyle.TabSizeInSpaces;
        
				this.CheckAndAssignStyle(textStyle);

				m_bUpdating = false;
			}
		}
		
		#endregion

		#region Implementation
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

		#region Component Designer generated code
		private void InitializeComponent()
		{
			this.TextTabPage = new Nevron.UI.WinForm.Controls.NTabPage();
			this.FormattingGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.TextFormatComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.TabSizeInSpacesNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.label12 = new System.Windows.Forms.Label();
			this.ReplaceTabsWithSpacesCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
			this.label11 = new System.Windows.Forms.Label();
			this.FontStyleEditorUC = new Nevron.Editors.NFontStyleEditorUC();
			this.PositionTabPage = new Nevron.UI.WinForm.Controls.NTabPage();
			this.StringFormatStyleEditorUC = new Nevron.Editors.NStringFormatStyleEditorUC();
			this.groupBox3 = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.OffsetEditorUC = new Nevron.Editors.NPointEditorUC();
			this.OrientationNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.label6 = new System.Windows.Forms.Label();
			this.StylePropertiesTabControl.SuspendLayout();
			this.TextTabPage.SuspendLayout();
			this.FormattingGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.TabSizeInSpacesNumericUpDown)).BeginInit();
			this.PositionTabPage.SuspendLayout();
			this.groupBox3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.OrientationNumericUpDown)).BeginInit();
			// 
			// StylePropertiesTabControl
			// 
			this.StylePropertiesTabControl.Controls.Add(this.TextTabPage);
			this.StylePropertiesTabControl.Controls.Add(this.PositionTabPage);
			this.StylePropertiesTabControl.Name = "StylePropertiesTabControl";
			this.StylePropertiesTabControl.SelectedIndex = 0;
			this.StylePropertiesTabControl.Size = new System.Drawing.Size(296, 320);
			// 
			// TextTabPage
			// 
			this.TextTabPage.Controls.Add(this.FormattingGroupBox);
			this.TextTabPage.Controls.Add(this.FontStyleEditorUC);
			this.TextTabPage.Name = "TextTabPage";
			this.TextTabPage.TabIndex = 0;
			this.TextTabPage.Text = "Text";
			// 
			// FormattingGroupBox
			// 
			this.FormattingGroupBox.Controls.Add(this.TextFormatComboBox);
			this.FormattingGroupBox.Controls.Add(this.TabSizeInSpacesNumericUpDown);
			this.FormattingGroupBox.Controls.Add(this.label12);
			this.FormattingGroupBox.Controls.Add(this.ReplaceTabsWithSpacesCheckBox);
			this.FormattingGroupBox.Controls.Add(this.label11);
			this.FormattingGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.FormattingGroupBox.ImageIndex = 0;
			this.FormattingGroupBox.Location = new System.Drawing.Point(0, 152);
			this.FormattingGroupBox.Name = "FormattingGroupBox";
			this.FormattingGroupBox.Size = new System.Drawing.Size(284, 104);
			this.FormattingGroupBox.TabIndex = 1;
			this.FormattingGroupBox.TabStop = false;
			this.FormattingGroupBox.Text = "Formatting";
			// 
			// TextFormatComboBox
			// 
			this.TextFormatComboBox.Location = new System.Drawing.Point(144, 16);
			this.TextFormatComboBox.Name = "TextFormatComboBox";
			this.TextFormatComboBox.Size = new System.Drawing.Size(121, 21);
			this.TextFormatComboBox.TabIndex = 1;
			// 
			// TabSizeInSpacesNumericUpDown
			// 
			this.TabSizeInSpacesNumericUpDown.Location = new System.Drawing.Point(144, 72);
			this.TabSizeInSpacesNumericUpDown.Name = "TabSizeInSpacesNumericUpDown";
			this.TabSizeInSpacesNumericUpDown.Size = new System.Drawing.Size(64, 20);
			this.TabSizeInSpacesNumericUpDown.TabIndex = 4;
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(16, 72);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(104, 23);
			this.label12.TabIndex = 3;
			this.label12.Text = "Tab size in spaces:";
			this.label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// ReplaceTabsWithSpacesCheckBox
			// 
			this.ReplaceTabsWithSpacesCheckBox.Location = new System.Drawing.Point(16, 48);
			this.ReplaceTabsWithSpacesCheckBox.Name = "ReplaceTabsWithSpacesCheckBox";
			this.ReplaceTabsWithSpacesCheckBox.Size = new System.Drawing.Size(176, 24);
			this.ReplaceTabsWithSpacesCheckBox.TabIndex = 2;
			this.ReplaceTabsWithSpacesCheckBox.Text = "Replace tabs with spaces";
			this.ReplaceTabsWithSpacesCheckBox.CheckedChanged += new EventHandler(this.ReplaceTabsWithSpacesCheckBox_CheckedChanged);
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(16, 21);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(72, 16);
			this.label11.TabIndex = 0;
			this.label11.Text = "Text format:";
			this.label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// FontStyleEditorUC
			// 
			this.FontStyleEditorUC.Dock = System.Windows.Forms.DockStyle.Top;
			this.FontStyleEditorUC.Location = new System.Drawing.Point(0, 0);
			this.FontStyleEditorUC.Name = "FontStyleEditorUC";
			this.FontStyleEditorUC.Size = new System.Drawing.Size(284, 152);
			this.FontStyleEditorUC.TabIndex = 0;
			this.FontStyleEditorUC.StyleChanged += new EventHandler(this.FontStyleEditorUC_StyleChanged);
			// 
			// PositionTabPage
			// 
			this.PositionTabPage.Controls.Add(this.StringFormatStyleEditorUC);
			this.PositionTabPage.Controls.Add(this.groupBox3);
			this.PositionTabPage.Controls.Add(this.OrientationNumericUpDown);
			this.PositionTabPage.Controls.Add(this.label6);
			this.PositionTabPage.Name = "PositionTabPage";
			this.PositionTabPage.TabIndex = 0;
			this.PositionTabPage.Text = "Position";
			// 
			// StringFormatStyleEditorUC
			// 
			this.StringFormatStyleEditorUC.Dock = System.Windows.Forms.DockStyle.Top;
			this.StringFormatStyleEditorUC.Location = new System.Drawing.Point(0, 72);
			this.StringFormatStyleEditorUC.Name = "StringFormatStyleEditorUC";
			this.StringFormatStyleEditorUC.Size = new System.Drawing.Size(284, 128);
			this.StringFormatStyleEditorUC.TabIndex = 1;
			this.StringFormatStyleEditorUC.StyleChanged += new EventHandler(this.StringFormatStyleEditorUC_StyleChanged);
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.OffsetEditorUC);
			this.groupBox3.Dock = System.Windows.Forms.DockStyle.Top;
			this.groupBox3.ImageIndex = 0;
			this.groupBox3.Location = new System.Drawing.Point(0, 0);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(284, 72);
			this.groupBox3.TabIndex = 0;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "Offset";
			// 
			// OffsetEditorUC
			// 
			this.OffsetEditorUC.Location = new System.Drawing.Point(8, 16);
			this.OffsetEditorUC.Name = "OffsetEditorUC";
			this.OffsetEditorUC.Size = new System.Drawing.Size(256, 48);
			this.OffsetEditorUC.TabIndex = 0;
			// 
			// OrientationNumericUpDown
			// 
			this.OrientationNumericUpDown.Location = new System.Drawing.Point(80, 208);
			this.OrientationNumericUpDown.Maximum = new System.Decimal(new int[] {
																									 1000,
																									 0,
																									 0,
																									 0});
			this.OrientationNumericUpDown.Minimum = new System.Decimal(new int[] {
																									 1000,
																									 0,
																									 0,
																									 -2147483648});
			this.OrientationNumericUpDown.Name = "OrientationNumericUpDown";
			this.OrientationNumericUpDown.Size = new System.Drawing.Size(64, 20);
			this.OrientationNumericUpDown.TabIndex = 3;
			this.OrientationNumericUpDown.ValueChanged += new EventHandler(this.OrientationNumericUpDown_ValueChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 208);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(72, 23);
			this.label6.TabIndex = 2;
			this.label6.Text = "Orientation:";
			this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// NTextStyleEditorUC
			// 
			this.Name = "NTextStyleEditorUC";
			this.Size = new System.Drawing.Size(296, 320);
			this.Load += new EventHandler(this.NTextStyleEditorUC_Load);
			this.StylePropertiesTabControl.ResumeLayout(false);
			this.TextTabPage.ResumeLayout(false);
			this.FormattingGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.TabSizeInSpacesNumericUpDown)).EndInit();
			this.PositionTabPage.ResumeLayout(false);
			this.groupBox3.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.OrientationNumericUpDown)).EndInit();

		}
		#endregion
		/// <summary>
		/// Accepts only the style types handled by the two nested editors.
		/// </summary>
		internal override bool IsCompatibleStyle(INAttribute style)
		{
			if(style is NFontStyle)
				return true;
			if(style is NStringFormatStyle)
				return true;
			return false;
		}

		// Private Members
		private System.ComponentModel.Container components = null;
		#region Event Handlers
		private void FontStyleEditorUC_StyleChanged(object sender, EventArgs e)
		{
			this.OnStyleChanged(sender, e);
		}
		private void StringFormatStyleEditorUC_StyleChanged(object sender, EventArgs e)
		{
			this.OnStyleChanged(sender, e);
		}
		private void NTextStyleEditorUC_Load(object sender, EventArgs e)
		{
			NUIManager.ApplyPalette(this);
			// Offset point changes now report a style change, like the nested editors and the
			// orientation.
			this.OffsetEditorUC.PointChanged += new EventHandler(OnStyleChanged);
		}
		private void ReplaceTabsWithSpacesCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			// Tab size can be edited only while tabs are replaced with spaces; loading Style also
			// updates this when it changes the check state.
			this.TabSizeInSpacesNumericUpDown.Enabled = this.ReplaceTabsWithSpacesCheckBox.Checked; 
		}
		private void OrientationNumericUpDown_ValueChanged(object sender, EventArgs e)
		{
			this.OnStyleChanged(sender, e);		
		}
		private Nevron.UI.WinForm.Controls.NTabPage TextTabPage;
		private Nevron.UI.WinForm.Controls.NGroupBox FormattingGroupBox;
		private Nevron.UI.WinForm.Controls.NComboBox TextFormatComboBox;
		private Nevron.UI.WinForm.Controls.NNumericUpDown TabSizeInSpacesNumericUpDown;
		private System.Windows.Forms.Label label12;
		private Nevron.UI.WinForm.Controls.NCheckBox ReplaceTabsWithSpacesCheckBox;
		private Nevron.UI.WinForm.Controls.NTabPage PositionTabPage;
		private Nevron.UI.WinForm.Controls.NGroupBox groupBox3;
		private Nevron.UI.WinForm.Controls.NNumericUpDown OrientationNumericUpDown;
		private System.Windows.Forms.Label label6;
		private Nevron.Editors.NPointEditorUC OffsetEditorUC;
		private System.Windows.Forms.Label label11;
		private Nevron.Editors.NFontStyleEditorUC FontStyleEditorUC;
		private Nevron.Editors.NStringFormatStyleEditorUC StringFormatStyleEditorUC;

		#endregion

		#endregion
	}

	/// <summary>
	/// UITypeEditor used for text styles 
	/// </summary>
	public class NTextStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors
		public NTextStyleTypeEditor() : base(typeof(NTextStyle))
		{
		}
		#endregion

		#region PaintValue
		public override void PaintValue(System.Drawing.Design.PaintValueEventArgs e)
		{
			// get the textStyle
			NTextStyle textStyle = e.Value as NTextStyle;

			// Values that are not text styles, including null, are painted by the base editor.
			if(textStyle == null)
			{
				base.PaintValue (e);
				return;
			}
	    
			// Create a preview 
			Bitmap preview = null;
	    
			// The preview shows the style's fill at the cell size, and it is disposed after
			// drawing even if DrawImage throws.
			preview = ((NAppearanceStyle)textStyle.m_FillStyle).CreatePreview(e.Bounds.Size, 
				System.Drawing.Color.Black,
				0);
	    
			// Draw the preview 
			try
			{
				e.Graphics.DrawImage(preview, e.Bounds);
			}
			finally
			{
				if(preview != null)
					preview.Dispose();
			}
		}
		#endregion

		#region Public Static Methods

		
		public static bool Edit(NTextStyle textStyle, out NTextStyle textStyleResult)
		{
			object result = null;
			// The two overloads differ in argument order and in whether automaticStyle is passed;
			// this one always passes false.
			bool bResult = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NTextStyle), false, textStyle, out result);
			textStyleResult = (NTextStyle)result;
			return bResult;
		}
		public static bool Edit(NTextStyle textStyle, bool automaticStyle, out NTextStyle textStyleResult)
		{
			object result;
			// Passes the caller's automaticStyle flag instead of a fixed false.
			bool bResult = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NTextStyle), textStyle, automaticStyle, out result);
			textStyleResult = (NTextStyle)result;
			return bResult;
		}
		#endregion
	}

	#region NTextStyleTypeEditorNoAutomatic

	public class NTextStyleTypeEditorNoAutomatic : NTextStyleTypeEditor
	{
		#region Public Properties
		/// <summary>
		/// Turns off automatic text styles for properties that use this editor.
		/// </summary>
		public override bool AllowAutomatic 
		{ 
			get
			{ 
				return false; 
			}
		}
		#endregion

		#region Constructors
		public NTextStyleTypeEditorNoAutomatic()
		{
		}
		#endregion
	}
	#endregion
}
