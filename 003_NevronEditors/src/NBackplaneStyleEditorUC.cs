/*
 * Edits a backplane style through a visibility check box, a shape combo filled from the
 * BackplaneShape names, an edge percent box and an inflate size editor. Reading Style copies the
 * controls into a new NBackplaneStyle, and setting it writes the style's values back into the
 * controls while m_bUpdating is set. Every control change ends in OnStyleChanged. The Visible
 * check box also enables or disables the Shape and Inflate groups. The inflate editor's change
 * event is hooked only when the control loads.
 */
namespace Nevron.Editors
{
	#region Using Directives

	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	using Nevron.UI.WinForm.Controls;
	using Nevron.GraphicsCore;
	using Nevron.Utility;

	#endregion

	/// <summary>
	/// Summary description for NBackplaneStyleEditorUC.
	/// </summary>
	public class NBackplaneStyleEditorUC : NCompositeStyleEditorUC
	{
		#region Private Members

		private NCheckBox VisibleCheckBox;
		private Label label1;
		private NNumericUpDown EdgePercentNumericUpDown;
		private Label label4;
		private NComboBox StyleComboBox;
		private NGroupBox ShapeGroupBox;
		private NGroupBox InflateGroupBox;
		private NSizeEditorUC InflateSizeEditorUC;
		private NTabPage AppearanceTabPage;
		private Container components = null;

		#endregion

		#region Constructors/Destructor

		public NBackplaneStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// Add the initial items
			Array shapes = Enum.GetNames(typeof(BackplaneShape));
			// Enum.GetNames lists names ordered by underlying value, so item i matches value i
			// only when the values run 0, 1, 2 without gaps; the casts between SelectedIndex and
			// BackplaneShape in Style depend on that.
			for (int i = 0; i < shapes.Length; i++)
				StyleComboBox.Items.Add((string)shapes.GetValue(i));
		}
		#endregion

		#region Public Properties

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				NBackplaneStyle style = new NBackplaneStyle();
				style.Visible = VisibleCheckBox.Checked;
				// With nothing selected, SelectedIndex is -1 and the cast yields a BackplaneShape
				// of -1 that has no name.
				style.Shape = (BackplaneShape)StyleComboBox.SelectedIndex;
				// The decimal is cut toward zero by the int cast, so 12.7 becomes 12.
				style.EdgePercent = (int)EdgePercentNumericUpDown.Value;
				style.Inflate = InflateSizeEditorUC.NSize;
				UpdateStyle(style);
				return style;
			}
			set
			{
				m_bUpdating = true;

				NBackplaneStyle style;

				// A null value loads a default style. Any value of another type fails the cast
				// with InvalidCastException.
				if(value == null)
					style = new NBackplaneStyle();
				else
					style = (NBackplaneStyle)value;

				VisibleCheckBox.Checked = style.Visible;
				StyleComboBox.SelectedIndex = (int)style.Shape;
				EdgePercentNumericUpDown.Value = style.EdgePercent;
				InflateSizeEditorUC.NSize = style.Inflate;
				// Runs after all four controls are filled and before the flag is cleared.
				CheckAndAssignStyle(style);
				m_bUpdating = false;
			}
		}
		#endregion

		#region Overridden Methods

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}
		private void InitializeComponent()
		{
			this.VisibleCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
			this.label1 = new System.Windows.Forms.Label();
			this.EdgePercentNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.label4 = new System.Windows.Forms.Label();
			this.StyleComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.InflateSizeEditorUC = new Nevron.Editors.NSizeEditorUC();
			this.ShapeGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.InflateGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.AppearanceTabPage = new Nevron.UI.WinForm.Controls.NTabPage();
			this.StylePropertiesTabControl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.EdgePercentNumericUpDown)).BeginInit();
			this.ShapeGroupBox.SuspendLayout();
			this.InflateGroupBox.SuspendLayout();
			this.AppearanceTabPage.SuspendLayout();
			this.SuspendLayout();
			// 
			// StylePropertiesTabControl
			// 
			this.StylePropertiesTabControl.Controls.Add(this.AppearanceTabPage);
			this.StylePropertiesTabControl.Location = new System.Drawing.Point(0, 16);
			this.StylePropertiesTabControl.Name = "StylePropertiesTabControl";
			this.StylePropertiesTabControl.SelectedIndex = 0;
			this.StylePropertiesTabControl.Size = new System.Drawing.Size(280, 192);
			// 
			// VisibleCheckBox
			// 
			this.VisibleCheckBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.VisibleCheckBox.Location = new System.Drawing.Point(0, 0);
			this.VisibleCheckBox.Name = "VisibleCheckBox";
			this.VisibleCheckBox.Size = new System.Drawing.Size(280, 16);
			this.VisibleCheckBox.TabIndex = 0;
			this.VisibleCheckBox.Text = "Visible";
			this.VisibleCheckBox.CheckedChanged += new System.EventHandler(this.VisibleCheckBox_CheckedChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 40);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(80, 23);
			this.label1.TabIndex = 2;
			this.label1.Text = "Edge percent:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// EdgePercentNumericUpDown
			// 
			this.EdgePercentNumericUpDown.Location = new System.Drawing.Point(88, 40);
			this.EdgePercentNumericUpDown.Name = "EdgePercentNumericUpDown";
			this.EdgePercentNumericUpDown.Size = new System.Drawing.Size(64, 20);
			this.EdgePercentNumericUpDown.TabIndex = 3;
			this.EdgePercentNumericUpDown.Value = new System.Decimal(new int[] {
																				   1,
																				   0,
																				   0,
																				   0});
			this.EdgePercentNumericUpDown.ValueChanged += new System.EventHandler(this.EdgePercentNumericUpDown_ValueChanged);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(8, 16);
			this.label4.Name = "label5";
			this.label4.Size = new System.Drawing.Size(72, 23);
			this.label4.TabIndex = 0;
			this.label4.Text = "Style:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// StyleComboBox
			// 
			this.StyleComboBox.Location = new System.Drawing.Point(88, 16);
			this.StyleComboBox.Name = "StyleComboBox";
			this.StyleComboBox.Size = new System.Drawing.Size(152, 21);
			this.StyleComboBox.TabIndex = 1;
			this.StyleComboBox.SelectedIndexChanged += new System.EventHandler(this.StyleComboBox_SelectedIndexChanged);
			// 
			// InflateSizeEditorUC
			// 
			this.InflateSizeEditorUC.Location = new System.Drawing.Point(7, 16);
			this.InflateSizeEditorUC.Name = "InflateSizeEditorUC";
			this.InflateSizeEditorUC.Size = new System.Drawing.Size(251, 44);
			this.InflateSizeEditorUC.TabIndex = 0;
			// 
			// ShapeGroupBox
			// 
			this.ShapeGroupBox.Controls.Add(this.label4);
			this.ShapeGroupBox.Controls.Add(this.StyleComboBox);
			this.ShapeGroupBox.Controls.Add(this.label1);
			this.ShapeGroupBox.Controls.Add(this.EdgePercentNumericUpDown);
			this.ShapeGroupBox.ImageIndex = 0;
			this.ShapeGroupBox.Location = new System.Drawing.Point(0, 8);
			this.ShapeGroupBox.Name = "ShapeGroupBox";
			this.ShapeGroupBox.Size = new System.Drawing.Size(272, 72);
			this.ShapeGroupBox.TabIndex = 1;
			this.ShapeGroupBox.TabStop = false;
			this.ShapeGroupBox.Text = "Shape";
			// 
			// InflateGroupBox
			// 
			this.InflateGroupBox.Controls.Add(this.InflateSizeEditorUC);
			this.InflateGroupBox.ImageIndex = 0;
			this.InflateGroupBox.Location = new System.Drawing.Point(0, 88);
			this.InflateGroupBox.Name = "InflateGroupBox";
			this.InflateGroupBox.Size = new System.Drawing.Size(272, 72);
			this.InflateGroupBox.TabIndex = 2;
			this.InflateGroupBox.TabStop = false;
			this.InflateGroupBox.Text = "Inflate";
			// 
			// AppearanceTabPage
			// 
			this.AppearanceTabPage.Controls.Add(this.ShapeGroupBox);
			this.AppearanceTabPage.Controls.Add(this.InflateGroupBox);
			this.AppearanceTabPage.Name = "AppearanceTabPage";
			this.AppearanceTabPage.TabIndex = 0;
			this.AppearanceTabPage.Text = "Appearance";
			// 
			// NBackplaneStyleEditorUC
			// 
			this.Controls.Add(this.VisibleCheckBox);
			this.Name = "NBackplaneStyleEditorUC";
			this.Size = new System.Drawing.Size(280, 208);
			this.Load += new System.EventHandler(this.NBackplaneStyleEditorUC_Load);
			this.Controls.SetChildIndex(this.VisibleCheckBox, 0);
			this.Controls.SetChildIndex(this.StylePropertiesTabControl, 0);
			this.StylePropertiesTabControl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.EdgePercentNumericUpDown)).EndInit();
			this.ShapeGroupBox.ResumeLayout(false);
			this.InflateGroupBox.ResumeLayout(false);
			this.AppearanceTabPage.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		/// <summary>
		/// Overridden filter style
		/// </summary>
		/// <param name="styleInfo"></param>
		/// <returns></returns>
		public override bool FilterStyleInfo(NStyleInfo styleInfo)
		{
			// Only the frame and image frame editor types are accepted; every other style info
			// gives false.
			if(styleInfo.UserControlType == typeof(NFrameStyleEditorUC))
				return true;

			if(styleInfo.UserControlType == typeof(NImageFrameStyleEditorUC))
				return true;

			return false;
		}
		#endregion

		#region Event Handling

		private void EdgingStyleEditUC_StyleChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		private void PreviewControl_AppearanceStyleChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		private void PositionChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		private void StyleComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		private void EdgePercentNumericUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		private void NBackplaneStyleEditorUC_Load(object sender, System.EventArgs e)
		{
			// Hooked here rather than in the constructor, so inflate size changes made before
			// Load, such as by the Style setter, do not reach OnStyleChanged.
			InflateSizeEditorUC.NSizeChanged += new EventHandler(InflateSizeEditor_NSizeChanged);

			// The initial enabled state follows the check box, so an unchecked Visible disables
			// both groups.
			ShapeGroupBox.Enabled = VisibleCheckBox.Checked;
			InflateGroupBox.Enabled = VisibleCheckBox.Checked;
		}
		private void InflateSizeEditor_NSizeChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		private void VisibleCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			// When the backplane is hidden, its shape and inflate settings cannot be edited. The
			// change is still reported after the groups are updated.
			ShapeGroupBox.Enabled = VisibleCheckBox.Checked;
			InflateGroupBox.Enabled = VisibleCheckBox.Checked;
			OnStyleChanged(sender, e);
		}
		#endregion
	}
}
