/*
 * User control that edits a shadow style through a type combo box, a color button, an offset point
 * editor, a scale percent box and a fade length editor. Assigning Style fills the controls from a
 * copy of the style; reading Style builds a fresh style from the current control values, so no
 * style object is shared with the caller. Changes in any control call OnStyleChanged. The combo
 * box also enables only the controls that matter for the chosen shadow type. The length and point
 * editors are hooked up on Load, after the constructor has already filled the controls.
 */
using System; 
using System.Drawing; 
using System.ComponentModel; 
using System.Windows.Forms; 
using Nevron.UI.WinForm.Controls; 
using Nevron.GraphicsCore; 
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// User interface over an NShadowStyle.
	/// </summary>
	public class NShadowStyleEditorUC : NStyleEditorUC
	{
		#region NCs
		#region NControls

		#region ShadowTypeLabel
		private System.Windows.Forms.Label label1;
		#endregion

		#region ColorLabel
		private System.Windows.Forms.Label label2;
		#endregion

		#region TypeComboBox
		/// <summary>
		/// Its SelectedIndex is cast straight to ShadowType, so item positions must match the enum
		/// values.
		/// </summary>
		private Nevron.UI.WinForm.Controls.NComboBox TypeComboBox;
		#endregion

		#region ScalePercentNumericUpDown
		/// <summary>
		/// Holds the scale as a percentage; Style divides it by 100.
		/// </summary>
		private Nevron.UI.WinForm.Controls.NNumericUpDown ScalePercentNumericUpDown;
		#endregion

		#region label5
		private System.Windows.Forms.Label label5;
		#endregion

		#region ColorButton
		private Nevron.UI.WinForm.Controls.NColorButton ColorButton;
		#endregion

		#region FadeLengthEditorUC
		/// <summary>
		/// Fade length; enabled only for blur types, not for None or Solid.
		/// </summary>
		private NLengthEditorUC FadeLengthEditorUC;
		#endregion

		#region OffsetPointEditorUC
		private NPointEditorUC OffsetPointEditorUC;
		#endregion
		#endregion
		
		#region NGroupBoxes
		private Nevron.UI.WinForm.Controls.NGroupBox AppearanceGroupBox;
		private Nevron.UI.WinForm.Controls.NGroupBox OffsetAndScaleGroupBox;
		private Nevron.UI.WinForm.Controls.NGroupBox FadeAreaGroupBox;
		#endregion
		#endregion
		
		#region Fields
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		#endregion

		#region Constructors
		/// <summary>
		/// After the designer setup, the combo box items are added and a default style is loaded
		/// into the controls.
		/// </summary>
		public NShadowStyleEditorUC() 
		{
			// This call is required by the Windows Forms Designer.
			InitializeComponent();
			
			// Item order is what maps to ShadowType: index 0 is read back as the enum value 0, and
			// so on, so inserting or reordering items changes which type each entry produces.
			TypeComboBox.Items.Add(new NListBoxItem("None" ));
			TypeComboBox.Items.Add(new NListBoxItem("Solid" ));
			TypeComboBox.Items.Add(new NListBoxItem("Linear blur"));
			TypeComboBox.Items.Add(new NListBoxItem("Radial blur"));
			TypeComboBox.Items.Add(new NListBoxItem("Gaussian blur"));

			//init the fade length uc
			FadeLengthEditorUC.LengthValueNumericUpDown.Minimum = 0;
			// Sets the combo box selection and other control values; the combo's change handler
			// already runs here, so control enabling is set before the control is shown.
			Style = new NShadowStyle();
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				// The scale is a percent in the control: for example, 150 becomes 1.5f. Each read
				// returns a new object.
				return new NShadowStyle((ShadowType)TypeComboBox.SelectedIndex, ColorButton.Color, OffsetPointEditorUC.Point, 
					((float)ScalePercentNumericUpDown.Value / 100), FadeLengthEditorUC.Length);
			}
			set
			{
				// Stays true while the assignments below raise the controls' change events, and is
				// cleared when all fields are loaded.
				m_bUpdating = true;
				
				NShadowStyle style = (NShadowStyle)value;
				// A null value loads a default NShadowStyle instead of throwing.
				if(style == null)
				{
					style = new NShadowStyle();
				}
				else
				{
					// A clone is read, so nothing below can touch the caller's instance.
					style = (NShadowStyle)((NShadowStyle)value).Clone();
				}
				
				// Setting the index fires TypeComboBox_SelectedIndexChanged, which updates which
				// controls are enabled.
				TypeComboBox.SelectedIndex = (int)style.Type;
				ColorButton.Color = style.Color;
				OffsetPointEditorUC.Point = style.Offset;
				FadeLengthEditorUC.Length = style.FadeLength;
				// For example, a scale of 0.5 shows as 50. The designer limits the control to
				// -1000 through 1000 percent.
				ScalePercentNumericUpDown.Value = (decimal)(style.Scale * 100);

				m_bUpdating = false;
			}
		}
		#endregion
		#region Methods
		/// <summary>
		/// Disposes the designer component container when disposing is true, then lets the base
		/// release the control.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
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
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.AppearanceGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.ColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.TypeComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.OffsetAndScaleGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.OffsetPointEditorUC = new Nevron.Editors.NPointEditorUC();
			this.label5 = new System.Windows.Forms.Label();
			this.ScalePercentNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.FadeLengthEditorUC = new Nevron.Editors.NLengthEditorUC();
			this.FadeAreaGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.AppearanceGroupBox.SuspendLayout();
			this.OffsetAndScaleGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ScalePercentNumericUpDown)).BeginInit();
			this.FadeAreaGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(40, 21);
			this.label1.TabIndex = 0;
			this.label1.Text = "Type:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 41);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(40, 23);
			this.label2.TabIndex = 2;
			this.label2.Text = "Color:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// AppearanceGroupBox
			// 
			this.AppearanceGroupBox.Controls.AddRange(new System.Windows.Forms.Control[] {
																							  this.ColorButton,
																							  this.TypeComboBox,
																							  this.label1,
																							  this.label2});
			this.AppearanceGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.AppearanceGroupBox.ImageIndex = 0;
			this.AppearanceGroupBox.Location = new System.Drawing.Point(0, 0);
			this.AppearanceGroupBox.Name = "AppearanceGroupBox";
			this.AppearanceGroupBox.Size = new System.Drawing.Size(272, 72);
			this.AppearanceGroupBox.TabIndex = 0;
			this.AppearanceGroupBox.TabStop = false;
			this.AppearanceGroupBox.Text = "Appearance";
			// 
			// ColorButton
			// 
			this.ColorButton.ArrowClickOptions = false;
			this.ColorButton.Color = System.Drawing.Color.White;
			this.ColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.ColorButton.Location = new System.Drawing.Point(58, 41);
			this.ColorButton.Name = "ColorButton";
			this.ColorButton.Size = new System.Drawing.Size(126, 23);
			this.ColorButton.TabIndex = 3;
			this.ColorButton.ColorChanged += new System.EventHandler(this.ColorButton_ColorChanged);
			// 
			// TypeComboBox
			// 
			this.TypeComboBox.Location = new System.Drawing.Point(58, 16);
			this.TypeComboBox.Name = "TypeComboBox";
			this.TypeComboBox.Size = new System.Drawing.Size(126, 21);
			this.TypeComboBox.TabIndex = 1;
			this.TypeComboBox.SelectedIndexChanged += new System.EventHandler(this.TypeComboBox_SelectedIndexChanged);
			// 
			// OffsetAndScaleGroupBox
			// 
			this.OffsetAndScaleGroupBox.Controls.AddRange(new System.Windows.Forms.Control[] {
																								 this.OffsetPointEditorUC,
																								 this.label5,
																								 this.ScalePercentNumericUpDown});
			this.OffsetAndScaleGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.OffsetAndScaleGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.OffsetAndScaleGroupBox.ImageIndex = 0;
			this.OffsetAndScaleGroupBox.Location = new System.Drawing.Point(0, 120);
			this.OffsetAndScaleGroupBox.Name = "OffsetAndScaleGroupBox";
			this.OffsetAndScaleGroupBox.Size = new System.Drawing.Size(272, 96);
			this.OffsetAndScaleGroupBox.TabIndex = 2;
			this.OffsetAndScaleGroupBox.TabStop = false;
			this.OffsetAndScaleGroupBox.Text = "Offset and scale";
			// 
			// OffsetPointEditorUC
			// 
			this.OffsetPointEditorUC.Location = new System.Drawing.Point(8, 16);
			this.OffsetPointEditorUC.Name = "OffsetPointEditorUC";
			this.OffsetPointEditorUC.Size = new System.Drawing.Size(256, 48);
			this.OffsetPointEditorUC.TabIndex = 0;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(8, 64);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(48, 20);
			this.label5.TabIndex = 1;
			this.label5.Text = "Scale:";
			this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// ScalePercentNumericUpDown
			// 
			this.ScalePercentNumericUpDown.Location = new System.Drawing.Point(58, 64);
			this.ScalePercentNumericUpDown.Maximum = new System.Decimal(new int[] {
																					  1000,
																					  0,
																					  0,
																					  0});
			this.ScalePercentNumericUpDown.Minimum = new System.Decimal(new int[] {
																					  1000,
																					  0,
																					  0,
																					  -2147483648});
			this.ScalePercentNumericUpDown.Name = "ScalePercentNumericUpDown";
			this.ScalePercentNumericUpDown.Size = new System.Drawing.Size(64, 20);
			this.ScalePercentNumericUpDown.TabIndex = 2;
			this.ScalePercentNumericUpDown.ValueChanged += new System.EventHandler(this.ScalePercentNumericUpDown_ValueChanged);
			// 
			// FadeLengthEditorUC
			// 
			this.FadeLengthEditorUC.Location = new System.Drawing.Point(8, 16);
			this.FadeLengthEditorUC.Name = "FadeLengthEditorUC";
			this.FadeLengthEditorUC.Size = new System.Drawing.Size(256, 24);
			this.FadeLengthEditorUC.TabIndex = 0;
			// 
			// FadeAreaGroupBox
			// 
			this.FadeAreaGroupBox.Controls.AddRange(new System.Windows.Forms.Control[] {
																							this.FadeLengthEditorUC});
			this.FadeAreaGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.FadeAreaGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.FadeAreaGroupBox.ImageIndex = 0;
			this.FadeAreaGroupBox.Location = new System.Drawing.Point(0, 72);
			this.FadeAreaGroupBox.Name = "FadeAreaGroupBox";
			this.FadeAreaGroupBox.Size = new System.Drawing.Size(272, 48);
			this.FadeAreaGroupBox.TabIndex = 1;
			this.FadeAreaGroupBox.TabStop = false;
			this.FadeAreaGroupBox.Text = "Fade area";
			// 
			// NShadowStyleEditorUC
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.OffsetAndScaleGroupBox,
																		  this.FadeAreaGroupBox,
																		  this.AppearanceGroupBox});
			this.Name = "NShadowStyleEditorUC";
			this.Size = new System.Drawing.Size(272, 216);
			this.Load += new System.EventHandler(this.NShadowStyleEditorUC_Load);
			this.AppearanceGroupBox.ResumeLayout(false);
			this.OffsetAndScaleGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ScalePercentNumericUpDown)).EndInit();
			this.FadeAreaGroupBox.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
		#region EventHandlers
		/// <summary>
		/// Enables the controls that apply to the chosen type. None disables all of them. Solid
		/// enables color, offset and scale but not fade length. The blur types enable everything.
		/// It then reports a style change.
		/// </summary>
		private void TypeComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			ShadowType nType = (ShadowType)TypeComboBox.SelectedIndex;

			bool bEnableValues = (bool)(nType != ShadowType.None);
			// For example, Solid gives bEnableValues true but bEnableFadeLength false.
			bool bEnableFadeLength = (bool)(bEnableValues && (nType != ShadowType.Solid));

			ColorButton.Enabled = bEnableValues;
			OffsetPointEditorUC.Enabled = bEnableValues;
			FadeLengthEditorUC.Enabled = bEnableFadeLength;	
			ScalePercentNumericUpDown.Enabled = bEnableValues;
			
			OnStyleChanged(sender, e);
		}
		private void ScalePercentNumericUpDown_ValueChanged(object sender, EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		private void ColorButton_ColorChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}
		/// <summary>
		/// The palette is applied and the length and point change events are subscribed here. They
		/// are not subscribed in the constructor, so the Style assignment there does not raise
		/// them. A change is then reported once so listeners see the initial state.
		/// </summary>
		private void NShadowStyleEditorUC_Load(object sender, EventArgs e)
		{
			NUIManager.ApplyPalette(this);

			FadeLengthEditorUC.LengthChanged += new EventHandler(OnStyleChanged);
			OffsetPointEditorUC.PointChanged += new EventHandler(OnStyleChanged);
			OnStyleChanged(sender, e);
		}
		#endregion
		#endregion
	}
}
