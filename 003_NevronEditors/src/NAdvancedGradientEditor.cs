/*
 * Edits the points of an advanced gradient fill style in a dialog and lists saved gradients kept
 * in the registry. The caller sets AdvancedGradientDescription, Alias and StoreInGallery before
 * showing the form. OnLoad reads the description's points, so it must already be set by then.
 * Every control change goes through UpdatePreview, which writes all point controls into the editor
 * control's active point and redraws. Selecting, adding or deleting a point reads that point back
 * into the controls. m_bUpdating is shared by both directions so the ValueChanged events raised by
 * these writes do not feed back. NAdvancedGradientGallery reuses the registry-backed list and only
 * changes the item type it creates.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Win32;
using Nevron.UI;
using Nevron.UI.WinForm.Controls;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	#region NAdvancedGradientEditor
	internal class NAdvancedGradientEditor : System.Windows.Forms.Form
	{
		private Nevron.UI.WinForm.Controls.NButton ButtonOK;
		private Nevron.UI.WinForm.Controls.NButton ButtonCancel;
		private Nevron.UI.WinForm.Controls.NGroupBox groupBox1;
		private Nevron.UI.WinForm.Controls.NGroupBox PointPropertiesGroupBox;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label6;
		private Nevron.UI.WinForm.Controls.NComboBox PointStyleComboBox;
		private Nevron.UI.WinForm.Controls.NGroupBox CurrentPointGroupBox;
		private Nevron.UI.WinForm.Controls.NButton AddButton;
		private Nevron.UI.WinForm.Controls.NButton DeleteButton;
		private System.Windows.Forms.Label label8;
		private Nevron.UI.WinForm.Controls.NNumericUpDown PointAngleNumericUpDown;
		private Nevron.UI.WinForm.Controls.NNumericUpDown PointXNumericUpDown;
		private Nevron.UI.WinForm.Controls.NNumericUpDown PointYNumericUpDown;
		
		/// <summary>
		/// The object being edited; the editor control holds this same reference.
		/// </summary>
		private Nevron.GraphicsCore.NAdvancedGradientFillStyle m_AdvancedGradientDescription;
		private NAGEditorUC nAGEditorUC;
		private Nevron.UI.WinForm.Controls.NNumericUpDown CurrentPointNumericUpDown;
		private Nevron.UI.WinForm.Controls.NNumericUpDown IntensityNumericUpDown;
		/// <summary>
		/// Set only while UpdatePointProperties copies values. While it is true,
		/// UpdatePointProperties returns at once and UpdatePreview skips the redraw.
		/// </summary>
		private bool m_bUpdating;
		private Nevron.UI.WinForm.Controls.NTextBox AliasTextBox;
		private System.Windows.Forms.Label label9;
		private Nevron.UI.WinForm.Controls.NCheckBox StoreInGalleryCheckBox;
		/// <summary>
		/// Holds the caller's alias between the property and AliasTextBox. It moves into the text
		/// box in OnLoad and back out only in OnOKButtonClick.
		/// </summary>
		private string m_sAlias;
		private Nevron.UI.WinForm.Controls.NColorButton nBackgroundColorButton;
		private Nevron.UI.WinForm.Controls.NColorButton nPointColorButton;
		private bool m_bStoreInGallery;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// The designer leaves the editor control's description null, so
		/// AdvancedGradientDescription has to be assigned before the form is shown.
		/// </summary>
		internal NAdvancedGradientEditor()
		{
			InitializeComponent();

			m_bUpdating = false;
		}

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
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad (e);
			foreach(object shape in Enum.GetValues(typeof(Nevron.GraphicsCore.AGPointShape)))
			{
				PointStyleComboBox.Items.Add(shape);
			}

			// The last point starts active; with no points this is -1, which disables deletion and
			// point selection below.
			nAGEditorUC.ActivePointIndex			= nAGEditorUC.AdvancedGradientDescription.Points.Count - 1;
			// With no points the maximum stays 0 here.
			CurrentPointNumericUpDown.Maximum		= Math.Max(0, nAGEditorUC.AdvancedGradientDescription.Points.Count - 1);
			// Minimum is assigned after Maximum, the same order the add and delete handlers use.
			CurrentPointNumericUpDown.Minimum		= 0;
			if(nAGEditorUC.ActivePointIndex != -1)
				CurrentPointNumericUpDown.Value		= nAGEditorUC.ActivePointIndex;

			// Loads the active point into the controls before the preview is drawn.
			UpdatePointProperties(false);			
			if(nAGEditorUC.ActivePointIndex == -1)
			{
				DeleteButton.Enabled = false;
				CurrentPointNumericUpDown.Enabled = false;
			}

			nBackgroundColorButton.Color			= nAGEditorUC.AdvancedGradientDescription.BackgroundColor;

			// UpdatePreview first applies the controls to the active point. So just loading the
			// form rewrites that point with whole-number X, Y and Intensity: an X of 12.7 becomes
			// 12.
			UpdatePreview();

			// The alias and gallery flag are copied into the controls only at load; they are read
			// back only on OK, so Cancel leaves the properties as the caller set them.
			StoreInGalleryCheckBox.Checked			= m_bStoreInGallery;
			AliasTextBox.Text						= m_sAlias;
		}
		/// <summary>
		/// Read by the caller after the dialog closes. It reflects the text box only if OK was
		/// pressed.
		/// </summary>
		public string Alias
		{
			get
			{
				return m_sAlias;
			}
			set
			{
				m_sAlias = value;
			}
		}
		public bool StoreInGallery
		{
			get
			{
				return m_bStoreInGallery;
			}
			set
			{
				m_bStoreInGallery = value;
			}
		}
		public Nevron.GraphicsCore.NAdvancedGradientFillStyle AdvancedGradientDescription
		{
			get
			{
				return m_AdvancedGradientDescription;
			}
			set
			{
				// The same instance is handed to the editor control, so edits there change this
				// object directly.
				m_AdvancedGradientDescription			= value;
				nAGEditorUC.AdvancedGradientDescription	= m_AdvancedGradientDescription;
			}
		}

		/// <summary>
		/// While a load into the controls is running, both the apply step and the redraw are
		/// skipped. Each ValueChanged raised by that load costs nothing.
		/// </summary>
		private void UpdatePreview()
		{
			// Control values are pushed into the active point first, so the preview draws the
			// values just edited.
			UpdatePointProperties(true);
			if(!m_bUpdating)
				nAGEditorUC.UpdatePreview();
		}
		/// <summary>
		/// Both directions share m_bUpdating: when true, writes are pushed from the controls into
		/// the active point; when false, the point's values are loaded into the controls. The flag
		/// is held true while copying so the ValueChanged handlers fired by these writes return at
		/// once instead of re-entering.
		/// </summary>
		private void UpdatePointProperties(bool bApplyToPoint)
		{
			if(m_bUpdating)
				return;

			Nevron.GraphicsCore.NAdvancedGradientPoint point = nAGEditorUC.ActivePoint;
			bool bHasPoint = point != null;

			nPointColorButton.Enabled				= bHasPoint;
			PointStyleComboBox.Enabled				= bHasPoint;
			PointAngleNumericUpDown.Enabled			= bHasPoint;
			PointXNumericUpDown.Enabled				= bHasPoint;
			PointYNumericUpDown.Enabled				= bHasPoint;
			IntensityNumericUpDown.Enabled			= bHasPoint;

			// With no active point, the property controls are disabled and nothing is copied, so
			// m_bUpdating is never raised.
			if(!bHasPoint)
				return;

			m_bUpdating								= true;

			if(bApplyToPoint)
			{
				point.Color							= nPointColorButton.Color;
				// The combo box is filled in enum order in OnLoad, so the selected index is cast
				// straight back to the shape value; reordering the items would map indices to the
				// wrong shapes.
				point.Shape							= (Nevron.GraphicsCore.AGPointShape)PointStyleComboBox.SelectedIndex;
				point.Angle							= (float)PointAngleNumericUpDown.Value;
				// X, Y and Intensity are cut to whole numbers before storing, so a spinner value
				// of 12.7 is stored as 12.
				point.X								= (float)(int)PointXNumericUpDown.Value;
				point.Y								= (float)(int)PointYNumericUpDown.Value;
				point.Intensity						= (float)(int)IntensityNumericUpDown.Value;
			}
			else
			{
				nPointColorButton.Color				= point.Color;
				// Reading back uses the shape's numeric value as the combo index, the mirror of
				// the cast in the apply branch.
				PointStyleComboBox.SelectedIndex	= (int)point.Shape;
				PointAngleNumericUpDown.Value		= (decimal)point.Angle;
				PointXNumericUpDown.Value			= (decimal)point.X;
				PointYNumericUpDown.Value			= (decimal)point.Y;
				IntensityNumericUpDown.Value		= (decimal)point.Intensity;
			}

			m_bUpdating								= false;
		}
		#region Pressed Events
		private void OnDeleteButtonClick(object sender, System.EventArgs e)
		{
			// The selector's decimal value is cast to int, so the point deleted is the one whose
			// index the selector shows.
			int index = (int)CurrentPointNumericUpDown.Value;
			nAGEditorUC.DeletePoint(index);

			// After a delete the selector follows the index the editor control chose as active,
			// and its range shrinks to the remaining points.
			if(nAGEditorUC.AdvancedGradientDescription.Points.Count != 0)
			{
				CurrentPointNumericUpDown.Value = nAGEditorUC.ActivePointIndex;
				CurrentPointNumericUpDown.Maximum	= nAGEditorUC.AdvancedGradientDescription.Points.Count - 1;
			}
			else
			{
				// With no points left, Value and Maximum are both set to 0 so the selector stays
				// in a valid range while it is disabled below.
				CurrentPointNumericUpDown.Value = 0;
				CurrentPointNumericUpDown.Maximum = 0;
			}
			// Loads whichever point is now active. With none left, this disables the property
			// controls instead.
			UpdatePointProperties(false);

			if(nAGEditorUC.AdvancedGradientDescription.Points.Count == 0)
			{
				DeleteButton.Enabled = false;
				CurrentPointNumericUpDown.Enabled = false;
			}
			// Minimum is set after Maximum because a NumericUpDown keeps Minimum no greater than
			// Maximum.
			CurrentPointNumericUpDown.Minimum = 0;
		}

		private void OnAddButtonClick(object sender, System.EventArgs e)
		{
			// The editor control adds the point and picks the new active index. The selector range
			// and value then follow it.
			nAGEditorUC.AddPoint();
			// Maximum is raised before Value is assigned so the new point's index is not out of
			// range.
			CurrentPointNumericUpDown.Maximum		= nAGEditorUC.AdvancedGradientDescription.Points.Count - 1;
			CurrentPointNumericUpDown.Minimum		= 0;

			CurrentPointNumericUpDown.Value			= nAGEditorUC.ActivePointIndex;
			DeleteButton.Enabled					= true;
			CurrentPointNumericUpDown.Enabled		= true;

			// Fills the property controls from the newly active point, so the next edit applies to
			// it.
			UpdatePointProperties(false);
		}
		/// <summary>
		/// The style, color, angle, X and Y handlers all funnel into UpdatePreview. It writes every
		/// control value to the active point at once, not only the one that changed.
		/// </summary>
		private void OnPointStyleChanged(object sender, System.EventArgs e)
		{
			UpdatePreview();
		}
		private void OnBackgroundColorChanged(object sender, System.EventArgs e)
		{
			// The background color belongs to the description, not to a point, so it is stored
			// here directly before the redraw.
			nAGEditorUC.AdvancedGradientDescription.BackgroundColor = nBackgroundColorButton.Color;
			UpdatePreview();
		}
		private void OnPointColorChanged(object sender, System.EventArgs e)
		{
			UpdatePreview();
		}
		private void OnPointAngleChanged(object sender, System.EventArgs e)
		{
			UpdatePreview();
		}
		private void OnPointXChanged(object sender, System.EventArgs e)
		{
			UpdatePreview();
		}
		private void OnPointYChanged(object sender, System.EventArgs e)
		{
			UpdatePreview();
		}
		/// <summary>
		/// Alias and gallery choice are copied back only here.
		/// </summary>
		private void OnOKButtonClick(object sender, System.EventArgs e)
		{
			m_bStoreInGallery							= StoreInGalleryCheckBox.Checked;
			m_sAlias									= AliasTextBox.Text;
			
			// Setting DialogResult before Close makes ShowDialog return OK.
			this.DialogResult							= System.Windows.Forms.DialogResult.OK;
			this.Close();
		}
		/// <summary>
		/// Cancel only sets the result. Point edits already went straight into the shared
		/// description and are not undone here. Only the alias and gallery flag stay as they were.
		/// </summary>
		private void OnCancelButtonClick(object sender, System.EventArgs e)
		{
			this.DialogResult							= System.Windows.Forms.DialogResult.Cancel;
			this.Close();
		}
		#endregion
		#region Point Props Events

		private void OnIntensityChanged(object sender, System.EventArgs e)
		{
			// Intensity is written to the active point before UpdatePreview, which would also
			// write it as part of applying all control values.
			nAGEditorUC.ActivePoint.Intensity			= (float)(int)IntensityNumericUpDown.Value;
			UpdatePreview();
		}
		#endregion
		#region Select Point Event Handler
		/// <summary>
		/// Raised by the editor control when the user changes the gradient there, so the selector
		/// and property controls follow its active point.
		/// </summary>
		private void OnGradientChanged(object sender, System.EventArgs e)
		{
			CurrentPointNumericUpDown.Value = nAGEditorUC.ActivePointIndex;
			UpdatePointProperties(false);
		}
		/// <summary>
		/// Selecting another index loads that point's properties into the controls without changing
		/// the point.
		/// </summary>
		private void OnCurrentPointChanged(object sender, System.EventArgs e)
		{
			// Moves the editor control's active point to the chosen index. The following load only
			// reads from the point, so switching points changes none of them.
			nAGEditorUC.ActivePointIndex				= (int)CurrentPointNumericUpDown.Value;
			UpdatePointProperties(false);
		}
		#endregion

		#region Designer Code
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(NAdvancedGradientEditor));
			this.ButtonOK = new Nevron.UI.WinForm.Controls.NButton();
			this.ButtonCancel = new Nevron.UI.WinForm.Controls.NButton();
			this.groupBox1 = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.nBackgroundColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.nAGEditorUC = new Nevron.Editors.NAGEditorUC();
			this.label8 = new System.Windows.Forms.Label();
			this.PointPropertiesGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.nPointColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.IntensityNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.PointYNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.PointXNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.PointAngleNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.PointStyleComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.label6 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.CurrentPointGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.DeleteButton = new Nevron.UI.WinForm.Controls.NButton();
			this.AddButton = new Nevron.UI.WinForm.Controls.NButton();
			this.CurrentPointNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.AliasTextBox = new Nevron.UI.WinForm.Controls.NTextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.StoreInGalleryCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
			this.groupBox1.SuspendLayout();
			this.PointPropertiesGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.IntensityNumericUpDown).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.PointYNumericUpDown).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.PointXNumericUpDown).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.PointAngleNumericUpDown).BeginInit();
			this.CurrentPointGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.CurrentPointNumericUpDown).BeginInit();
			this.SuspendLayout();
			// 
			// ButtonOK
			// 
			this.ButtonOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.ButtonOK.Location = new System.Drawing.Point(286, 327);
			this.ButtonOK.Name = "ButtonOK";
			this.ButtonOK.TabIndex = 6;
			this.ButtonOK.Text = "OK";
			this.ButtonOK.Click += new System.EventHandler(this.OnOKButtonClick);
			// 
			// ButtonCancel
			// 
			this.ButtonCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.ButtonCancel.Location = new System.Drawing.Point(367, 327);
			this.ButtonCancel.Name = "ButtonCancel";
			this.ButtonCancel.TabIndex = 7;
			this.ButtonCancel.Text = "Cancel";
			this.ButtonCancel.Click += new System.EventHandler(this.OnCancelButtonClick);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.nBackgroundColorButton);
			this.groupBox1.Controls.Add(this.nAGEditorUC);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.ImageIndex = 0;
			this.groupBox1.Location = new System.Drawing.Point(5, 6);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(253, 287);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Preview";
			// 
			// nBackgroundColorButton
			// 
			this.nBackgroundColorButton.ArrowClickOptions = false;
			this.nBackgroundColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.nBackgroundColorButton.Location = new System.Drawing.Point(144, 259);
			this.nBackgroundColorButton.Name = "nBackgroundColorButton";
			this.nBackgroundColorButton.Size = new System.Drawing.Size(99, 23);
			this.nBackgroundColorButton.TabIndex = 2;
			this.nBackgroundColorButton.ColorChanged += new System.EventHandler(this.OnBackgroundColorChanged);
			// 
			// nAGEditorUC
			// 
			this.nAGEditorUC.ActivePointIndex = 0;
			nAGEditorUC.AdvancedGradientDescription = null;
			this.nAGEditorUC.Location = new System.Drawing.Point(11, 17);
			this.nAGEditorUC.Name = "nAGEditorUC";
			this.nAGEditorUC.Size = new System.Drawing.Size(234, 229);
			this.nAGEditorUC.TabIndex = 0;
			this.nAGEditorUC.GradientChanged += new System.EventHandler(this.OnGradientChanged);
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(43, 264);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(95, 18);
			this.label8.TabIndex = 1;
			this.label8.Text = "Background color:";
			// 
			// PointPropertiesGroupBox
			// 
			this.PointPropertiesGroupBox.Controls.Add(this.nPointColorButton);
			this.PointPropertiesGroupBox.Controls.Add(this.IntensityNumericUpDown);
			this.PointPropertiesGroupBox.Controls.Add(this.PointYNumericUpDown);
			this.PointPropertiesGroupBox.Controls.Add(this.PointXNumericUpDown);
			this.PointPropertiesGroupBox.Controls.Add(this.PointAngleNumericUpDown);
			this.PointPropertiesGroupBox.Controls.Add(this.PointStyleComboBox);
			this.PointPropertiesGroupBox.Controls.Add(this.label6);
			this.PointPropertiesGroupBox.Controls.Add(this.label5);
			this.PointPropertiesGroupBox.Controls.Add(this.label4);
			this.PointPropertiesGroupBox.Controls.Add(this.label3);
			this.PointPropertiesGroupBox.Controls.Add(this.label2);
			this.PointPropertiesGroupBox.Controls.Add(this.label1);
			this.PointPropertiesGroupBox.ImageIndex = 0;
			this.PointPropertiesGroupBox.Location = new System.Drawing.Point(267, 7);
			this.PointPropertiesGroupBox.Name = "PointPropertiesGroupBox";
			this.PointPropertiesGroupBox.Size = new System.Drawing.Size(181, 195);
			this.PointPropertiesGroupBox.TabIndex = 1;
			this.PointPropertiesGroupBox.TabStop = false;
			this.PointPropertiesGroupBox.Text = "Point properties";
			// 
			// nPointColorButton
			// 
			this.nPointColorButton.ArrowClickOptions = false;
			this.nPointColorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.nPointColorButton.Location = new System.Drawing.Point(64, 20);
			this.nPointColorButton.Name = "nPointColorButton";
			this.nPointColorButton.Size = new System.Drawing.Size(112, 23);
			this.nPointColorButton.TabIndex = 1;
			this.nPointColorButton.ColorChanged += new System.EventHandler(this.OnPointColorChanged);
			// 
			// IntensityNumericUpDown
			// 
			this.IntensityNumericUpDown.Location = new System.Drawing.Point(64, 160);
			this.IntensityNumericUpDown.Name = "IntensityNumericUpDown";
			this.IntensityNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.IntensityNumericUpDown.TabIndex = 11;
			this.IntensityNumericUpDown.ValueChanged += new System.EventHandler(this.OnIntensityChanged);
			// 
			// PointYNumericUpDown
			// 
			this.PointYNumericUpDown.Location = new System.Drawing.Point(64, 133);
			this.PointYNumericUpDown.Name = "PointYNumericUpDown";
			this.PointYNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.PointYNumericUpDown.TabIndex = 9;
			this.PointYNumericUpDown.ValueChanged += new System.EventHandler(this.OnPointYChanged);
			// 
			// PointXNumericUpDown
			// 
			this.PointXNumericUpDown.Location = new System.Drawing.Point(64, 104);
			this.PointXNumericUpDown.Name = "PointXNumericUpDown";
			this.PointXNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.PointXNumericUpDown.TabIndex = 7;
			this.PointXNumericUpDown.ValueChanged += new System.EventHandler(this.OnPointXChanged);
			// 
			// PointAngleNumericUpDown
			// 
			this.PointAngleNumericUpDown.Location = new System.Drawing.Point(64, 77);
			this.PointAngleNumericUpDown.Maximum = new System.Decimal(new int[] {
																	 360,
																	 0,
																	 0,
																	 0});
			this.PointAngleNumericUpDown.Name = "PointAngleNumericUpDown";
			this.PointAngleNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.PointAngleNumericUpDown.TabIndex = 5;
			this.PointAngleNumericUpDown.ValueChanged += new System.EventHandler(this.OnPointAngleChanged);
			// 
			// PointStyleComboBox
			// 
			this.PointStyleComboBox.Location = new System.Drawing.Point(64, 49);
			this.PointStyleComboBox.Name = "PointStyleComboBox";
			this.PointStyleComboBox.Size = new System.Drawing.Size(112, 21);
			this.PointStyleComboBox.TabIndex = 3;
			this.PointStyleComboBox.SelectedIndexChanged += new System.EventHandler(this.OnPointStyleChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(9, 162);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(47, 16);
			this.label6.TabIndex = 10;
			this.label6.Text = "Intensity:";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(9, 135);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(47, 16);
			this.label5.TabIndex = 8;
			this.label5.Text = "Y:";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(9, 108);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(47, 16);
			this.label4.TabIndex = 6;
			this.label4.Text = "X:";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(9, 81);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(47, 16);
			this.label3.TabIndex = 4;
			this.label3.Text = "Angle:";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(9, 54);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(47, 16);
			this.label2.TabIndex = 2;
			this.label2.Text = "Style:";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(9, 27);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(47, 16);
			this.label1.TabIndex = 0;
			this.label1.Text = "Color:";
			// 
			// CurrentPointGroupBox
			// 
			this.CurrentPointGroupBox.Controls.Add(this.DeleteButton);
			this.CurrentPointGroupBox.Controls.Add(this.AddButton);
			this.CurrentPointGroupBox.Controls.Add(this.CurrentPointNumericUpDown);
			this.CurrentPointGroupBox.ImageIndex = 0;
			this.CurrentPointGroupBox.Location = new System.Drawing.Point(267, 216);
			this.CurrentPointGroupBox.Name = "CurrentPointGroupBox";
			this.CurrentPointGroupBox.Size = new System.Drawing.Size(175, 80);
			this.CurrentPointGroupBox.TabIndex = 2;
			this.CurrentPointGroupBox.TabStop = false;
			this.CurrentPointGroupBox.Text = "Current point";
			// 
			// DeleteButton
			// 
			this.DeleteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.DeleteButton.Location = new System.Drawing.Point(88, 48);
			this.DeleteButton.Name = "DeleteButton";
			this.DeleteButton.TabIndex = 2;
			this.DeleteButton.Text = "Delete";
			this.DeleteButton.Click += new System.EventHandler(this.OnDeleteButtonClick);
			// 
			// AddButton
			// 
			this.AddButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.AddButton.Location = new System.Drawing.Point(8, 48);
			this.AddButton.Name = "AddButton";
			this.AddButton.TabIndex = 1;
			this.AddButton.Text = "Add";
			this.AddButton.Click += new System.EventHandler(this.OnAddButtonClick);
			// 
			// CurrentPointNumericUpDown
			// 
			this.CurrentPointNumericUpDown.Location = new System.Drawing.Point(8, 24);
			this.CurrentPointNumericUpDown.Name = "CurrrentPointNumericUpDown";
			this.CurrentPointNumericUpDown.Size = new System.Drawing.Size(128, 20);
			this.CurrentPointNumericUpDown.TabIndex = 0;
			this.CurrentPointNumericUpDown.ValueChanged += new System.EventHandler(this.OnCurrentPointChanged);
			// 
			// AliasTextBox
			// 
			this.AliasTextBox.ErrorMessage = null;
			this.AliasTextBox.Location = new System.Drawing.Point(56, 305);
			this.AliasTextBox.Name = "AliasTextBox";
			this.AliasTextBox.Size = new System.Drawing.Size(200, 22);
			this.AliasTextBox.TabIndex = 4;
			this.AliasTextBox.Text = "";
			// 
			// label9
			// 
            this.label9.Location = new System.Drawing.Point(10, 306);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(38, 18);
			this.label9.TabIndex = 3;
			this.label9.Text = "Alias:";
			this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// StoreInGalleryCheckBox
			// 
			this.StoreInGalleryCheckBox.Location = new System.Drawing.Point(56, 328);
			this.StoreInGalleryCheckBox.Name = "StoreInGalleryCheckBox";
			this.StoreInGalleryCheckBox.Size = new System.Drawing.Size(104, 21);
			this.StoreInGalleryCheckBox.TabIndex = 5;
			this.StoreInGalleryCheckBox.Text = "Store in gallery";
			// 
			// NAdvancedGradientEditor
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(452, 355);
			this.Controls.Add(this.StoreInGalleryCheckBox);
			this.Controls.Add(this.label9);
			this.Controls.Add(this.AliasTextBox);
			this.Controls.Add(this.CurrentPointGroupBox);
			this.Controls.Add(this.PointPropertiesGroupBox);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.ButtonCancel);
			this.Controls.Add(this.ButtonOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "NAdvancedGradientEditor";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Advanced Gradient Style Editor";
			this.Load += new System.EventHandler(this.OnFormLoad);
			this.groupBox1.ResumeLayout(false);
			this.PointPropertiesGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.IntensityNumericUpDown).EndInit();
			((System.ComponentModel.ISupportInitialize)this.PointYNumericUpDown).EndInit();
			((System.ComponentModel.ISupportInitialize)this.PointXNumericUpDown).EndInit();
			((System.ComponentModel.ISupportInitialize)this.PointAngleNumericUpDown).EndInit();
			this.CurrentPointGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.CurrentPointNumericUpDown).EndInit();
			this.ResumeLayout(false);

		}
		#endregion Designer Code

		/// <summary>
		/// Handles the Load event that base.OnLoad raises at the start of the OnLoad override. The
		/// palette is therefore applied before the combo box and point controls are filled.
		/// </summary>
		private void OnFormLoad(object sender, System.EventArgs e)
		{
			NUIManager.ApplyPalette(this);
		}
	}
	#endregion
	#region NAdvancedGradientGallery
	/// <summary>
	/// Gallery of saved advanced gradients, stored under the name "AdvancedGradientGallery".
	/// </summary>
	internal class NAdvancedGradientGallery : GalleryList
	{
		/// <summary>
		/// The base constructor builds the registry key from this list name and reads the stored
		/// items at once.
		/// </summary>
		public NAdvancedGradientGallery() : 
			base("AdvancedGradientGallery")
		{
		}

		/// <summary>
		/// Called from the base constructor while items are read, before this class's constructor
		/// body runs. Each stored value is handed to a new NAdvancedGradientGalleryItem's
		/// LoadFromString.
		/// </summary>
		protected override GalleryItem CreateNewGalleryItem()
		{
			return new NAdvancedGradientGalleryItem();
		}
	}
	#endregion
}
