/*
 * Edits an image frame style through the Style property. The setter copies each setting of a given
 * style, or of a new default style when null, into its child control. The getter builds a new
 * style from the controls' current values. Every child control's change event is forwarded
 * unchanged to OnStyleChanged. The type combo box index is cast straight to and from
 * ImageFrameType, so its items must stay in the order the constructor adds them.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using Nevron.GraphicsCore;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// User control that edits an image frame style.
	/// </summary>
	public class NImageFrameStyleEditorUC : NCompositeStyleEditorUC
	{	
		private Nevron.UI.WinForm.Controls.NTabPage AppearanceTabPage;
		private System.Windows.Forms.Label label4;
		private Nevron.UI.WinForm.Controls.NColorButton BackgroundColorButton;
		private Nevron.UI.WinForm.Controls.NTabPage TubesTabPage;
		private NMarginsEditorUC TubeMarginsEditorUC;
		private System.Windows.Forms.Label label1;
		private Nevron.UI.WinForm.Controls.NComboBox TypeComboBox;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private Nevron.UI.WinForm.Controls.NNumericUpDown OuterEdgePercentNumericUpDown;
		private Nevron.UI.WinForm.Controls.NNumericUpDown InnerEdgePercentNumericUpDown;
		private Nevron.UI.WinForm.Controls.NGroupBox nGroupBox1;
		private Nevron.UI.WinForm.Controls.NGroupBox nGroupBox3;
		private Nevron.UI.WinForm.Controls.NGroupBox nGroupBox4;
		private NMarginsEditorUC CornerMarginsEditorUC;
		private System.Windows.Forms.GroupBox LightEffectGroupBox;
		private NLengthEditorUC LightEffectLengthEditorUC;
		private System.Windows.Forms.Label label7;
		private Nevron.UI.WinForm.Controls.NColorButton LightColorButton;
		private System.Windows.Forms.Label label6;
		private Nevron.UI.WinForm.Controls.NColorButton ShadowColorButton;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public NImageFrameStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// add the image frame types to the type combo box
			Array lvNames = System.Enum.GetNames(typeof(ImageFrameType));
			// Enum.GetNames returns the names sorted by value, so item i is the i-th smallest
			// value. The casts in Style only hold while the enum values run 0, 1, 2 and so on. For
			// example, with three values the indexes 0 to 2 map onto them directly.
			for(int i = 0; i < lvNames.Length; i ++)
			{
				TypeComboBox.Items.Add( (string)lvNames.GetValue(i) );
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are disposed only on an explicit Dispose, not when called from a
			// finalizer.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Gets or sets the style that is currently being edited.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			// Each read returns a new style object, so changing the returned object never changes
			// the controls. Two reads give equal but separate styles.
			get
			{
				NImageFrameStyle lvStyle = new NImageFrameStyle();
				lvStyle.Type				= (ImageFrameType)TypeComboBox.SelectedIndex;
				lvStyle.OuterEdgePercent	= (float)OuterEdgePercentNumericUpDown.Value;
				lvStyle.InnerEdgePercent	= (float)InnerEdgePercentNumericUpDown.Value;
				lvStyle.BackgroundColor		= BackgroundColorButton.Color;
				lvStyle.CornerMargins		= CornerMarginsEditorUC.Margins;
				lvStyle.TubeMargins			= TubeMarginsEditorUC.Margins;
				lvStyle.LightEffectSize     = LightEffectLengthEditorUC.Length;
				lvStyle.LightColor			= LightColorButton.Color;
				lvStyle.ShadowColor         = ShadowColorButton.Color;
				
				UpdateStyle(lvStyle);

				return lvStyle;
			}
			set			
			{
				// Set before any control is touched, because each assignment below can raise its
				// change event and so reach OnStyleChanged. Those calls then run while the flag is
				// true.
				m_bUpdating = true;

				// 1) figure out what to edit
				NImageFrameStyle lvStyle;
				// A null value loads the defaults of a new NImageFrameStyle. Any other type fails
				// the cast with an InvalidCastException before any control changes.
				if(value == null)
					lvStyle = new NImageFrameStyle();
				else
					lvStyle = (NImageFrameStyle)value;

				// 2) update the controlas appropriately
				TypeComboBox.SelectedIndex				= (int)lvStyle.Type;
				// The float percent is converted to decimal, and the getter converts it back to
				// float.
				OuterEdgePercentNumericUpDown.Value		= (decimal)lvStyle.OuterEdgePercent;
				InnerEdgePercentNumericUpDown.Value		= (decimal)lvStyle.InnerEdgePercent;
				BackgroundColorButton.Color				= lvStyle.BackgroundColor;
				TubeMarginsEditorUC.Margins				= lvStyle.TubeMargins;
				CornerMarginsEditorUC.Margins			= lvStyle.CornerMargins;
				LightEffectLengthEditorUC.Length		= lvStyle.LightEffectSize;
				LightColorButton.Color					= lvStyle.LightColor;
				ShadowColorButton.Color					= lvStyle.ShadowColor;

				// Runs only after every control holds the new values.
				CheckAndAssignStyle(lvStyle);
			
				// Cleared last so later user edits run with the flag false.
				m_bUpdating = false;
			}
		}
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.AppearanceTabPage = new Nevron.UI.WinForm.Controls.NTabPage();
			this.LightEffectGroupBox = new System.Windows.Forms.GroupBox();
			this.LightColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.LightEffectLengthEditorUC = new Nevron.Editors.NLengthEditorUC();
			this.label6 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.ShadowColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.nGroupBox1 = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.label1 = new System.Windows.Forms.Label();
			this.TypeComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.OuterEdgePercentNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.InnerEdgePercentNumericUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.BackgroundColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
			this.label4 = new System.Windows.Forms.Label();
			this.TubesTabPage = new Nevron.UI.WinForm.Controls.NTabPage();
			this.nGroupBox4 = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.CornerMarginsEditorUC = new Nevron.Editors.NMarginsEditorUC();
			this.nGroupBox3 = new Nevron.UI.WinForm.Controls.NGroupBox();
			this.TubeMarginsEditorUC = new Nevron.Editors.NMarginsEditorUC();
			this.StylePropertiesTabControl.SuspendLayout();
			this.AppearanceTabPage.SuspendLayout();
			this.LightEffectGroupBox.SuspendLayout();
			this.nGroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.OuterEdgePercentNumericUpDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.InnerEdgePercentNumericUpDown)).BeginInit();
			this.TubesTabPage.SuspendLayout();
			this.nGroupBox4.SuspendLayout();
			this.nGroupBox3.SuspendLayout();
			// 
			// StylePropertiesTabControl
			// 
			this.StylePropertiesTabControl.Controls.Add(this.AppearanceTabPage);
			this.StylePropertiesTabControl.Controls.Add(this.TubesTabPage);
			this.StylePropertiesTabControl.Name = "StylePropertiesTabControl";
			this.StylePropertiesTabControl.SelectedIndex = 0;
			this.StylePropertiesTabControl.Size = new System.Drawing.Size(280, 328);
			// 
			// AppearanceTabPage
			// 
			this.AppearanceTabPage.Controls.Add(this.LightEffectGroupBox);
			this.AppearanceTabPage.Controls.Add(this.nGroupBox1);
			this.AppearanceTabPage.Controls.Add(this.BackgroundColorButton);
			this.AppearanceTabPage.Controls.Add(this.label4);
			this.AppearanceTabPage.Name = "AppearanceTabPage";
			this.AppearanceTabPage.TabIndex = 0;
			this.AppearanceTabPage.Text = "Appearance";
			// 
			// LightEffectGroupBox
			// 
			this.LightEffectGroupBox.Controls.Add(this.LightColorButton);
			this.LightEffectGroupBox.Controls.Add(this.LightEffectLengthEditorUC);
			this.LightEffectGroupBox.Controls.Add(this.label6);
			this.LightEffectGroupBox.Controls.Add(this.label7);
			this.LightEffectGroupBox.Controls.Add(this.ShadowColorButton);
			this.LightEffectGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.LightEffectGroupBox.Location = new System.Drawing.Point(0, 100);
			this.LightEffectGroupBox.Name = "LightEffectGroupBox";
			this.LightEffectGroupBox.Size = new System.Drawing.Size(268, 116);
			this.LightEffectGroupBox.TabIndex = 1;
			this.LightEffectGroupBox.TabStop = false;
			this.LightEffectGroupBox.Text = "Light effect";
			// 
			// LightColorButton
			// 
			this.LightColorButton.ArrowClickOptions = false;
			this.LightColorButton.Location = new System.Drawing.Point(128, 48);
			this.LightColorButton.Name = "LightColorButton";
			this.LightColorButton.Size = new System.Drawing.Size(128, 23);
			this.LightColorButton.TabIndex = 2;
			this.LightColorButton.ColorChanged += new System.EventHandler(this.LightColorButton_ColorChanged);
			// 
			// LightEffectLengthEditorUC
			// 
			this.LightEffectLengthEditorUC.Location = new System.Drawing.Point(8, 16);
			this.LightEffectLengthEditorUC.Name = "LightEffectLengthEditorUC";
			this.LightEffectLengthEditorUC.Size = new System.Drawing.Size(256, 24);
			this.LightEffectLengthEditorUC.TabIndex = 0;
			this.LightEffectLengthEditorUC.LengthChanged += new System.EventHandler(this.LightEffectLengthEditorUC_LengthChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 48);
			this.label6.Name = "label6";
			this.label6.TabIndex = 1;
			this.label6.Text = "Light color:";
			this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(8, 80);
			this.label7.Name = "label7";
			this.label7.TabIndex = 3;
			this.label7.Text = "Shadow color:";
			this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// ShadowColorButton
			// 
			this.ShadowColorButton.ArrowClickOptions = false;
			this.ShadowColorButton.Location = new System.Drawing.Point(128, 80);
			this.ShadowColorButton.Name = "ShadowColorButton";
			this.ShadowColorButton.Size = new System.Drawing.Size(128, 23);
			this.ShadowColorButton.TabIndex = 4;
			this.ShadowColorButton.ColorChanged += new System.EventHandler(this.ShadowColorButton_ColorChanged);
			// 
			// nGroupBox1
			// 
			this.nGroupBox1.Controls.Add(this.label1);
			this.nGroupBox1.Controls.Add(this.TypeComboBox);
			this.nGroupBox1.Controls.Add(this.label2);
			this.nGroupBox1.Controls.Add(this.label3);
			this.nGroupBox1.Controls.Add(this.OuterEdgePercentNumericUpDown);
			this.nGroupBox1.Controls.Add(this.InnerEdgePercentNumericUpDown);
			this.nGroupBox1.Dock = System.Windows.Forms.DockStyle.Top;
			this.nGroupBox1.ImageIndex = 0;
			this.nGroupBox1.Location = new System.Drawing.Point(0, 0);
			this.nGroupBox1.Name = "nGroupBox1";
			this.nGroupBox1.Size = new System.Drawing.Size(268, 100);
			this.nGroupBox1.TabIndex = 0;
			this.nGroupBox1.TabStop = false;
			this.nGroupBox1.Text = "Shape";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(100, 21);
			this.label1.TabIndex = 0;
			this.label1.Text = "Type:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// TypeComboBox
			// 
			this.TypeComboBox.Location = new System.Drawing.Point(120, 16);
			this.TypeComboBox.Name = "TypeComboBox";
			this.TypeComboBox.Size = new System.Drawing.Size(136, 21);
			this.TypeComboBox.TabIndex = 1;
			this.TypeComboBox.SelectedIndexChanged += new System.EventHandler(this.TypeComboBox_SelectedIndexChanged);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 48);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(112, 20);
			this.label2.TabIndex = 2;
			this.label2.Text = "Outer edge percent:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(8, 72);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(104, 20);
			this.label3.TabIndex = 4;
			this.label3.Text = "Inner edge percent:";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// OuterEdgePercentNumericUpDown
			// 
			this.OuterEdgePercentNumericUpDown.Location = new System.Drawing.Point(120, 48);
			this.OuterEdgePercentNumericUpDown.Name = "OuterEdgePercentNumericUpDown";
			this.OuterEdgePercentNumericUpDown.Size = new System.Drawing.Size(56, 20);
			this.OuterEdgePercentNumericUpDown.TabIndex = 3;
			this.OuterEdgePercentNumericUpDown.ValueChanged += new System.EventHandler(this.OuterEdgePercentNumericUpDown_ValueChanged);
			// 
			// InnerEdgePercentNumericUpDown
			// 
			this.InnerEdgePercentNumericUpDown.Location = new System.Drawing.Point(120, 72);
			this.InnerEdgePercentNumericUpDown.Name = "InnerEdgePercentNumericUpDown";
			this.InnerEdgePercentNumericUpDown.Size = new System.Drawing.Size(56, 20);
			this.InnerEdgePercentNumericUpDown.TabIndex = 5;
			this.InnerEdgePercentNumericUpDown.ValueChanged += new System.EventHandler(this.InnerEdgePercentNumericUpDown_ValueChanged);
			// 
			// BackgroundColorButton
			// 
			this.BackgroundColorButton.ArrowClickOptions = false;
			this.BackgroundColorButton.Location = new System.Drawing.Point(128, 224);
			this.BackgroundColorButton.Name = "BackgroundColorButton";
			this.BackgroundColorButton.Size = new System.Drawing.Size(128, 23);
			this.BackgroundColorButton.TabIndex = 3;
			this.BackgroundColorButton.ColorChanged += new System.EventHandler(this.BackgroundColorButton_ColorChanged);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(8, 224);
			this.label4.Name = "label4";
			this.label4.TabIndex = 2;
			this.label4.Text = "Background color:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// TubesTabPage
			// 
			this.TubesTabPage.Controls.Add(this.nGroupBox4);
			this.TubesTabPage.Controls.Add(this.nGroupBox3);
			this.TubesTabPage.Name = "TubesTabPage";
			this.TubesTabPage.TabIndex = 0;
			this.TubesTabPage.Text = "Size";
			// 
			// nGroupBox4
			// 
			this.nGroupBox4.Controls.Add(this.CornerMarginsEditorUC);
			this.nGroupBox4.Dock = System.Windows.Forms.DockStyle.Top;
			this.nGroupBox4.ImageIndex = 0;
			this.nGroupBox4.Location = new System.Drawing.Point(0, 120);
			this.nGroupBox4.Name = "nGroupBox4";
			this.nGroupBox4.Size = new System.Drawing.Size(268, 120);
			this.nGroupBox4.TabIndex = 1;
			this.nGroupBox4.TabStop = false;
			this.nGroupBox4.Text = "Corners";
			// 
			// CornerMarginsEditorUC
			// 
			this.CornerMarginsEditorUC.Location = new System.Drawing.Point(8, 16);
			this.CornerMarginsEditorUC.Name = "CornerMarginsEditorUC";
			this.CornerMarginsEditorUC.Size = new System.Drawing.Size(256, 96);
			this.CornerMarginsEditorUC.TabIndex = 0;
			this.CornerMarginsEditorUC.MarginsChanged += new System.EventHandler(this.CornerMarginsEditorUC_MarginsChanged);
			// 
			// nGroupBox3
			// 
			this.nGroupBox3.Controls.Add(this.TubeMarginsEditorUC);
			this.nGroupBox3.Dock = System.Windows.Forms.DockStyle.Top;
			this.nGroupBox3.ImageIndex = 0;
			this.nGroupBox3.Location = new System.Drawing.Point(0, 0);
			this.nGroupBox3.Name = "nGroupBox3";
			this.nGroupBox3.Size = new System.Drawing.Size(268, 120);
			this.nGroupBox3.TabIndex = 0;
			this.nGroupBox3.TabStop = false;
			this.nGroupBox3.Text = "Tubes";
			// 
			// TubeMarginsEditorUC
			// 
			this.TubeMarginsEditorUC.Location = new System.Drawing.Point(8, 16);
			this.TubeMarginsEditorUC.Name = "TubeMarginsEditorUC";
			this.TubeMarginsEditorUC.Size = new System.Drawing.Size(256, 96);
			this.TubeMarginsEditorUC.TabIndex = 0;
			this.TubeMarginsEditorUC.MarginsChanged += new System.EventHandler(this.TubeMarginsEditorUC_MarginsChanged);
			// 
			// NImageFrameStyleEditorUC
			// 
			this.Name = "NImageFrameStyleEditorUC";
			this.Size = new System.Drawing.Size(280, 328);
			this.StylePropertiesTabControl.ResumeLayout(false);
			this.AppearanceTabPage.ResumeLayout(false);
			this.LightEffectGroupBox.ResumeLayout(false);
			this.nGroupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.OuterEdgePercentNumericUpDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.InnerEdgePercentNumericUpDown)).EndInit();
			this.TubesTabPage.ResumeLayout(false);
			this.nGroupBox4.ResumeLayout(false);
			this.nGroupBox3.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// Each handler passes its own sender and arguments on, so listeners can tell which control
		/// changed.
		/// </summary>
		private void TypeComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void OuterEdgePercentNumericUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void ShadowColorButton_ColorChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void LightEffectLengthEditorUC_LengthChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void InnerEdgePercentNumericUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void BackgroundColorButton_ColorChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void LightColorButton_ColorChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void TubeMarginsEditorUC_MarginsChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}

		private void CornerMarginsEditorUC_MarginsChanged(object sender, System.EventArgs e)
		{
			OnStyleChanged(sender, e);
		}		
	}
}
