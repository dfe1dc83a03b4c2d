/*
 * A WinForms control for editing a standard frame style: an inner and an outer bevel (style,
 * width, light and dark color) and an inner and an outer border (width, color), laid out on a
 * Bevels tab and a Borders tab. The Style getter builds a new NStandardFrameStyle from the current
 * control values on each call, and the setter copies a style's values back into the controls while
 * the base class's m_bUpdating flag is raised. Every control change handler ends by calling the
 * base class's OnStyleChanged. Choosing the first entry in a bevel style combo box disables that
 * bevel's width and color controls.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

using Nevron.GraphicsCore;
using Nevron.Utility;
using Nevron.UI;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Editor for NStandardFrameStyle.
	/// </summary>
	public class NStandardFrameStyleEditorUC : NStyleEditorUC
	{   
        #region Constructors

        /// <summary>
        /// Default constructor
        /// </summary>
        public NStandardFrameStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// Init the bevel style combo boxes
			Array lnames = Enum.GetNames(typeof(FrameBevelStyle));

			// Both combo boxes get the enum names in the order Enum.GetNames returns them, sorted
			// by underlying value, so item i names the i-th member; the casts in Style treat that
			// index as the enum value, which matches only when the members' values run 0, 1, 2 and
			// so on.
			for (int i = 0; i < lnames.Length; i++)
			{
				InnerBevelStyleComboBox.Items.Add((string)lnames.GetValue(i));
				OuterBevelStyleComboBox.Items.Add((string)lnames.GetValue(i));
			}   

			// Init the NLengthEditorUCs - don't allow for negative border widths
			( (NumericUpDown)OuterBevelLengthEditorUC.LengthValueNumericUpDown).Minimum = 0;
			( (NumericUpDown)InnerBevelLengthEditorUC.LengthValueNumericUpDown).Minimum = 0;
			( (NumericUpDown)OuterBorderLengthEditorUC.LengthValueNumericUpDown).Minimum = 0;
			( (NumericUpDown)InnerBorderLengthEditorUC.LengthValueNumericUpDown).Minimum = 0;
		}

        #endregion

        #region Style Property

        /// <summary>
        /// StandardFrameStyle property.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override INAttribute Style
		{
			get
			{   
				// A new object is built on every read, so a caller can change the returned style
				// without touching the controls, and two reads give two separate instances.
				NStandardFrameStyle lStandardFrameStyle = new NStandardFrameStyle();

				// Outer bevel
				lStandardFrameStyle.OuterBevelStyle = (FrameBevelStyle)OuterBevelStyleComboBox.SelectedIndex;
				// The widths come from the length editors, whose spin boxes the constructor
				// floored at zero, so typing below zero is not possible there.
				lStandardFrameStyle.OuterBevelWidth = OuterBevelLengthEditorUC.Length;
				lStandardFrameStyle.OuterBevelColorLight = OuterBevelLightColorButton.Color;
				lStandardFrameStyle.OuterBevelColorDark = OuterBevelDarkColorButton.Color;

				// Inner bevel
				lStandardFrameStyle.InnerBevelStyle = (FrameBevelStyle)InnerBevelStyleComboBox.SelectedIndex;
				lStandardFrameStyle.InnerBevelWidth = InnerBevelLengthEditorUC.Length;
				lStandardFrameStyle.InnerBevelColorLight = InnerBevelLightColorButton.Color;
				lStandardFrameStyle.InnerBevelColorDark = InnerBevelDarkColorButton.Color;

				// Outer border
				lStandardFrameStyle.OuterBorderWidth = OuterBorderLengthEditorUC.Length;
				lStandardFrameStyle.OuterBorderColor = OuterBorderColorButton.Color;

				// Inner border
				lStandardFrameStyle.InnerBorderWidth = InnerBorderLengthEditorUC.Length;
				lStandardFrameStyle.InnerBorderColor = InnerBorderColorButton.Color;

				// Every field of the returned style comes from the controls; nothing is kept from
				// the last style passed to the setter.
				return lStandardFrameStyle;
			}
			set
			{
				// The flag stays raised while all eleven values are pushed into the controls and
				// is cleared once the last one is set.
				m_bUpdating = true;

				NStandardFrameStyle lStandardFrameStyle;

				// A null value fills the controls with a default NStandardFrameStyle; any other
				// type fails the explicit cast below with an InvalidCastException.
				if (value == null)
					lStandardFrameStyle = new NStandardFrameStyle();
				else
					lStandardFrameStyle = (NStandardFrameStyle)value;

				// Outer bevel
				OuterBevelStyleComboBox.SelectedIndex = (int)lStandardFrameStyle.OuterBevelStyle;
				// The bevel style goes in first as an integer index, the reverse of the cast done
				// in the getter.
				OuterBevelLengthEditorUC.Length = lStandardFrameStyle.OuterBevelWidth;
				OuterBevelLightColorButton.Color = lStandardFrameStyle.OuterBevelColorLight;
				OuterBevelDarkColorButton.Color = lStandardFrameStyle.OuterBevelColorDark;

				// Inner bevel
				InnerBevelStyleComboBox.SelectedIndex = (int)lStandardFrameStyle.InnerBevelStyle;
				InnerBevelLengthEditorUC.Length = lStandardFrameStyle.InnerBevelWidth;
				InnerBevelLightColorButton.Color = lStandardFrameStyle.InnerBevelColorLight;
				InnerBevelDarkColorButton.Color = lStandardFrameStyle.InnerBevelColorDark;

				// Outer border
				OuterBorderLengthEditorUC.Length = lStandardFrameStyle.OuterBorderWidth;
				OuterBorderColorButton.Color = lStandardFrameStyle.OuterBorderColor;

				// Inner border
				InnerBorderLengthEditorUC.Length = lStandardFrameStyle.InnerBorderWidth;
				InnerBorderColorButton.Color = lStandardFrameStyle.InnerBorderColor;

				// Cleared only after both bevels and both borders have been written.
				m_bUpdating = false;

			}
		}

		#endregion

		#region Protected Overrides

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Designer components are released only on an explicit Dispose, not on finalization.
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			// The base class is disposed last, whichever path was taken above.
			base.Dispose( disposing );
        }

        #endregion

        #region Private Implementation

        #region Windows Form Designer generated code
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
		{
            this.StandardFramePropertiesTabControl = new Nevron.UI.WinForm.Controls.NTabControl();
            this.BevelsTabPage = new Nevron.UI.WinForm.Controls.NTabPage();
            this.OuterBevelPropertiesGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
            this.OuterBevelStyleComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.OuterBevelLengthEditorUC = new Nevron.Editors.NLengthEditorUC();
            this.label1 = new System.Windows.Forms.Label();
            this.OuterBevelLightColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
            this.OuterBevelDarkColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
            this.InnerBevelPropertiesGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
            this.InnerBevelStyleComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.InnerBevelLengthEditorUC = new Nevron.Editors.NLengthEditorUC();
            this.label6 = new System.Windows.Forms.Label();
            this.InnerBevelDarkColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
            this.InnerBevelLightColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
            this.BordersTabPage = new Nevron.UI.WinForm.Controls.NTabPage();
            this.OuterBorderPropertiesGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
            this.OuterBorderLengthEditorUC = new Nevron.Editors.NLengthEditorUC();
            this.label7 = new System.Windows.Forms.Label();
            this.OuterBorderColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
            this.InnerBorderPropertiesGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
            this.InnerBorderLengthEditorUC = new Nevron.Editors.NLengthEditorUC();
            this.label8 = new System.Windows.Forms.Label();
            this.InnerBorderColorButton = new Nevron.UI.WinForm.Controls.NColorButton();
            this.nTabPage1 = new Nevron.UI.WinForm.Controls.NTabPage();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.StandardFramePropertiesTabControl.SuspendLayout();
            this.BevelsTabPage.SuspendLayout();
            this.OuterBevelPropertiesGroupBox.SuspendLayout();
            this.InnerBevelPropertiesGroupBox.SuspendLayout();
            this.BordersTabPage.SuspendLayout();
            this.OuterBorderPropertiesGroupBox.SuspendLayout();
            this.InnerBorderPropertiesGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // StandardFramePropertiesTabControl
            // 
            this.StandardFramePropertiesTabControl.Controls.Add(this.BevelsTabPage);
            this.StandardFramePropertiesTabControl.Controls.Add(this.BordersTabPage);
            this.StandardFramePropertiesTabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.StandardFramePropertiesTabControl.Location = new System.Drawing.Point(0, 0);
            this.StandardFramePropertiesTabControl.Name = "StandardFramePropertiesTabControl";
            this.StandardFramePropertiesTabControl.SelectedIndex = 0;
            this.StandardFramePropertiesTabControl.Size = new System.Drawing.Size(280, 328);
            this.StandardFramePropertiesTabControl.TabIndex = 1;
            // 
            // BevelsTabPage
            // 
            this.BevelsTabPage.Controls.Add(this.OuterBevelPropertiesGroupBox);
            this.BevelsTabPage.Controls.Add(this.InnerBevelPropertiesGroupBox);
            this.BevelsTabPage.Name = "BevelsTabPage";
            this.BevelsTabPage.TabIndex = 1;
            this.BevelsTabPage.Text = "Bevels";
            // 
            // OuterBevelPropertiesGroupBox
            // 
            this.OuterBevelPropertiesGroupBox.Controls.Add(this.OuterBevelStyleComboBox);
            this.OuterBevelPropertiesGroupBox.Controls.Add(this.label3);
            this.OuterBevelPropertiesGroupBox.Controls.Add(this.label2);
            this.OuterBevelPropertiesGroupBox.Controls.Add(this.OuterBevelLengthEditorUC);
            this.OuterBevelPropertiesGroupBox.Controls.Add(this.label1);
            this.OuterBevelPropertiesGroupBox.Controls.Add(this.OuterBevelLightColorButton);
            this.OuterBevelPropertiesGroupBox.Controls.Add(this.OuterBevelDarkColorButton);
            this.OuterBevelPropertiesGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.OuterBevelPropertiesGroupBox.ImageIndex = 0;
            this.OuterBevelPropertiesGroupBox.Location = new System.Drawing.Point(0, 144);
            this.OuterBevelPropertiesGroupBox.Name = "nGroupBox1";
            this.OuterBevelPropertiesGroupBox.Size = new System.Drawing.Size(268, 144);
            this.OuterBevelPropertiesGroupBox.TabIndex = 0;
            this.OuterBevelPropertiesGroupBox.TabStop = false;
            this.OuterBevelPropertiesGroupBox.Text = "Outer bevel";
            // 
            // OuterBevelStyleComboBox
            // 
            this.OuterBevelStyleComboBox.Location = new System.Drawing.Point(56, 16);
            this.OuterBevelStyleComboBox.Name = "OuterBevelStyleComboBox";
            this.OuterBevelStyleComboBox.Size = new System.Drawing.Size(121, 21);
            this.OuterBevelStyleComboBox.TabIndex = 1;
            this.OuterBevelStyleComboBox.SelectedIndexChanged += new System.EventHandler(this.OuterBevelStyleComboBox_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(8, 112);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(64, 23);
            this.label3.TabIndex = 5;
            this.label3.Text = "Dark color:";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 80);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(64, 23);
            this.label2.TabIndex = 3;
            this.label2.Text = "Light color:";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // OuterBevelLengthEditorUC
            // 
            this.OuterBevelLengthEditorUC.Location = new System.Drawing.Point(8, 48);
            this.OuterBevelLengthEditorUC.Name = "OuterBevelLengthEditorUC";
            this.OuterBevelLengthEditorUC.Size = new System.Drawing.Size(256, 24);
            this.OuterBevelLengthEditorUC.TabIndex = 2;
            this.OuterBevelLengthEditorUC.LengthChanged += new System.EventHandler(this.OuterBevelLengthEditorUC_LengthChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 16);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 21);
            this.label1.TabIndex = 0;
            this.label1.Text = "Style:";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // OuterBevelLightColorButton
            // 
            this.OuterBevelLightColorButton.ArrowClickOptions = false;
            this.OuterBevelLightColorButton.Color = System.Drawing.Color.White;
            this.OuterBevelLightColorButton.Location = new System.Drawing.Point(80, 80);
            this.OuterBevelLightColorButton.Name = "OuterBevelLightColorButton";
            this.OuterBevelLightColorButton.Size = new System.Drawing.Size(104, 23);
            this.OuterBevelLightColorButton.TabIndex = 4;
            this.OuterBevelLightColorButton.ColorChanged += new System.EventHandler(this.OuterBevelLightColorButton_ColorChanged);
            // 
            // OuterBevelDarkColorButton
            // 
            this.OuterBevelDarkColorButton.ArrowClickOptions = false;
            this.OuterBevelDarkColorButton.Color = System.Drawing.Color.White;
            this.OuterBevelDarkColorButton.Location = new System.Drawing.Point(80, 112);
            this.OuterBevelDarkColorButton.Name = "OuterBevelDarkColorButton";
            this.OuterBevelDarkColorButton.Size = new System.Drawing.Size(104, 23);
            this.OuterBevelDarkColorButton.TabIndex = 6;
            this.OuterBevelDarkColorButton.ColorChanged += new System.EventHandler(this.OuterBevelDarkColorButton_ColorChanged);
            // 
            // InnerBevelPropertiesGroupBox
            // 
            this.InnerBevelPropertiesGroupBox.Controls.Add(this.InnerBevelStyleComboBox);
            this.InnerBevelPropertiesGroupBox.Controls.Add(this.label4);
            this.InnerBevelPropertiesGroupBox.Controls.Add(this.label5);
            this.InnerBevelPropertiesGroupBox.Controls.Add(this.InnerBevelLengthEditorUC);
            this.InnerBevelPropertiesGroupBox.Controls.Add(this.label6);
            this.InnerBevelPropertiesGroupBox.Controls.Add(this.InnerBevelDarkColorButton);
            this.InnerBevelPropertiesGroupBox.Controls.Add(this.InnerBevelLightColorButton);
            this.InnerBevelPropertiesGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.InnerBevelPropertiesGroupBox.ImageIndex = 0;
            this.InnerBevelPropertiesGroupBox.Location = new System.Drawing.Point(0, 0);
            this.InnerBevelPropertiesGroupBox.Name = "nGroupBox2";
            this.InnerBevelPropertiesGroupBox.Size = new System.Drawing.Size(268, 144);
            this.InnerBevelPropertiesGroupBox.TabIndex = 0;
            this.InnerBevelPropertiesGroupBox.TabStop = false;
            this.InnerBevelPropertiesGroupBox.Text = "Inner bevel";
            // 
            // InnerBevelStyleComboBox
            // 
            this.InnerBevelStyleComboBox.Location = new System.Drawing.Point(56, 16);
            this.InnerBevelStyleComboBox.Name = "InnerBevelStyleComboBox";
            this.InnerBevelStyleComboBox.Size = new System.Drawing.Size(121, 21);
            this.InnerBevelStyleComboBox.TabIndex = 1;
            this.InnerBevelStyleComboBox.SelectedIndexChanged += new System.EventHandler(this.InnerBevelStyleComboBox_SelectedIndexChanged);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(8, 112);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(64, 23);
            this.label4.TabIndex = 5;
            this.label4.Text = "Dark color:";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(8, 80);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(64, 23);
            this.label5.TabIndex = 3;
            this.label5.Text = "Light color:";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // InnerBevelLengthEditorUC
            // 
            this.InnerBevelLengthEditorUC.Location = new System.Drawing.Point(8, 48);
            this.InnerBevelLengthEditorUC.Name = "InnerBevelLengthEditorUC";
            this.InnerBevelLengthEditorUC.Size = new System.Drawing.Size(256, 20);
            this.InnerBevelLengthEditorUC.TabIndex = 2;
            this.InnerBevelLengthEditorUC.LengthChanged += new System.EventHandler(this.InnerBevelLengthEditorUC_LengthChanged);
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(8, 16);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(48, 21);
            this.label6.TabIndex = 0;
            this.label6.Text = "Style:";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // InnerBevelDarkColorButton
            // 
            this.InnerBevelDarkColorButton.ArrowClickOptions = false;
            this.InnerBevelDarkColorButton.Color = System.Drawing.Color.White;
            this.InnerBevelDarkColorButton.Location = new System.Drawing.Point(80, 112);
            this.InnerBevelDarkColorButton.Name = "InnerBevelDarkColorButton";
            this.InnerBevelDarkColorButton.Size = new System.Drawing.Size(104, 23);
            this.InnerBevelDarkColorButton.TabIndex = 6;
            this.InnerBevelDarkColorButton.ColorChanged += new System.EventHandler(this.InnerBevelDarkColorButton_ColorChanged);
            // 
            // InnerBevelLightColorButton
            // 
            this.InnerBevelLightColorButton.ArrowClickOptions = false;
            this.InnerBevelLightColorButton.Color = System.Drawing.Color.White;
            this.InnerBevelLightColorButton.Location = new System.Drawing.Point(80, 80);
            this.InnerBevelLightColorButton.Name = "InnerBevelLightColorButton";
            this.InnerBevelLightColorButton.Size = new System.Drawing.Size(104, 23);
            this.InnerBevelLightColorButton.TabIndex = 4;
            this.InnerBevelLightColorButton.ColorChanged += new System.EventHandler(this.InnerBevelLightColorButton_ColorChanged);
            // 
            // BordersTabPage
            // 
            this.BordersTabPage.Controls.Add(this.OuterBorderPropertiesGroupBox);
            this.BordersTabPage.Controls.Add(this.InnerBorderPropertiesGroupBox);
            this.BordersTabPage.Name = "BordersTabPage";
            this.BordersTabPage.TabIndex = 0;
            this.BordersTabPage.Text = "Borders";
            // 
            // OuterBorderPropertiesGroupBox
            // 
            this.OuterBorderPropertiesGroupBox.Controls.Add(this.OuterBorderLengthEditorUC);
            this.OuterBorderPropertiesGroupBox.Controls.Add(this.label7);
            this.OuterBorderPropertiesGroupBox.Controls.Add(this.OuterBorderColorButton);
            this.OuterBorderPropertiesGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.OuterBorderPropertiesGroupBox.ImageIndex = 0;
            this.OuterBorderPropertiesGroupBox.Location = new System.Drawing.Point(0, 136);
            this.OuterBorderPropertiesGroupBox.Name = "nGroupBox3";
            this.OuterBorderPropertiesGroupBox.Size = new System.Drawing.Size(268, 136);
            this.OuterBorderPropertiesGroupBox.TabIndex = 0;
            this.OuterBorderPropertiesGroupBox.TabStop = false;
            this.OuterBorderPropertiesGroupBox.Text = "Outer border";
            // 
            // OuterBorderLengthEditorUC
            // 
            this.OuterBorderLengthEditorUC.Location = new System.Drawing.Point(8, 48);
            this.OuterBorderLengthEditorUC.Name = "OuterBorderLengthEditorUC";
            this.OuterBorderLengthEditorUC.Size = new System.Drawing.Size(256, 24);
            this.OuterBorderLengthEditorUC.TabIndex = 2;
            this.OuterBorderLengthEditorUC.LengthChanged += new System.EventHandler(this.OuterBorderLengthEditorUC_LengthChanged);
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(8, 16);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(40, 23);
            this.label7.TabIndex = 0;
            this.label7.Text = "Color:";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // OuterBorderColorButton
            // 
            this.OuterBorderColorButton.ArrowClickOptions = false;
            this.OuterBorderColorButton.Color = System.Drawing.Color.White;
            this.OuterBorderColorButton.Location = new System.Drawing.Point(56, 16);
            this.OuterBorderColorButton.Name = "OuterBorderColorButton";
            this.OuterBorderColorButton.Size = new System.Drawing.Size(112, 23);
            this.OuterBorderColorButton.TabIndex = 1;
            this.OuterBorderColorButton.ColorChanged += new System.EventHandler(this.OuterBorderColorButton_ColorChanged);
            // 
            // InnerBorderPropertiesGroupBox
            // 
            this.InnerBorderPropertiesGroupBox.Controls.Add(this.InnerBorderLengthEditorUC);
            this.InnerBorderPropertiesGroupBox.Controls.Add(this.label8);
            this.InnerBorderPropertiesGroupBox.Controls.Add(this.InnerBorderColorButton);
            this.InnerBorderPropertiesGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.InnerBorderPropertiesGroupBox.ImageIndex = 0;
            this.InnerBorderPropertiesGroupBox.Location = new System.Drawing.Point(0, 0);
            this.InnerBorderPropertiesGroupBox.Name = "nGroupBox4";
            this.InnerBorderPropertiesGroupBox.Size = new System.Drawing.Size(268, 136);
            this.InnerBorderPropertiesGroupBox.TabIndex = 1;
            this.InnerBorderPropertiesGroupBox.TabStop = false;
            this.InnerBorderPropertiesGroupBox.Text = "Inner border";
            // 
            // InnerBorderLengthEditorUC
            // 
            this.InnerBorderLengthEditorUC.Location = new System.Drawing.Point(8, 48);
            this.InnerBorderLengthEditorUC.Name = "InnerBorderLengthEditorUC";
            this.InnerBorderLengthEditorUC.Size = new System.Drawing.Size(256, 24);
            this.InnerBorderLengthEditorUC.TabIndex = 2;
            this.InnerBorderLengthEditorUC.LengthChanged += new System.EventHandler(this.InnerBorderLengthEditorUC_LengthChanged);
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(8, 16);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(40, 23);
            this.label8.TabIndex = 0;
            this.label8.Text = "Color:";
            this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // InnerBorderColorButton
            // 
            this.InnerBorderColorButton.ArrowClickOptions = false;
            this.InnerBorderColorButton.Color = System.Drawing.Color.White;
            this.InnerBorderColorButton.Location = new System.Drawing.Point(56, 16);
            this.InnerBorderColorButton.Name = "InnerBorderColorButton";
            this.InnerBorderColorButton.Size = new System.Drawing.Size(112, 23);
            this.InnerBorderColorButton.TabIndex = 1;
            this.InnerBorderColorButton.ColorChanged += new System.EventHandler(this.InnerBorderColorButton_ColorChanged);
            // 
            // nTabPage1
            // 
            this.nTabPage1.Name = "nTabPage1";
            this.nTabPage1.TabIndex = 1;
            this.nTabPage1.Text = "NTabPage";
            // 
            // groupBox1
            // 
            this.groupBox1.Location = new System.Drawing.Point(80, 56);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "groupBox1";
            // 
            // NStandardFrameStyleEditorUC
            // 
            this.Controls.Add(this.StandardFramePropertiesTabControl);
            this.Name = "NStandardFrameStyleEditorUC";
            this.Size = new System.Drawing.Size(280, 328);
            this.StandardFramePropertiesTabControl.ResumeLayout(false);
            this.BevelsTabPage.ResumeLayout(false);
            this.OuterBevelPropertiesGroupBox.ResumeLayout(false);
            this.InnerBevelPropertiesGroupBox.ResumeLayout(false);
            this.BordersTabPage.ResumeLayout(false);
            this.OuterBorderPropertiesGroupBox.ResumeLayout(false);
            this.InnerBorderPropertiesGroupBox.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

        #region Event Handlers

        /// <summary>
        /// Handles OuterBevelStyleComboBox SelectedIndexChanged event
        /// </summary>
        private void OuterBevelStyleComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Only index 0, the enum member with the lowest value, disables the bevel; for
            // example, index 2 enables it, and so does -1 when nothing is selected.
            bool lbEnabled = (OuterBevelStyleComboBox.SelectedIndex == 0) ? false : true;

            OuterBevelLengthEditorUC.Enabled = lbEnabled;
            OuterBevelLightColorButton.Enabled = lbEnabled;
            OuterBevelDarkColorButton.Enabled = lbEnabled;

            // The change is reported after the enabled states are updated, so listeners see the
            // controls already matching the new style.
            OnStyleChanged(sender, e);
        }
		
        /// <summary>
        /// Handles OuterBevelLightColorButton ColorChanged event.
        /// </summary>
        private void OuterBevelLightColorButton_ColorChanged(object sender, System.EventArgs e)
        {
            // Color and width handlers do nothing but pass the event on, so any edit of this bevel
            // or border counts as a style change.
            OnStyleChanged(sender, e);
        }

        /// <summary>
        /// Handles InnerBevelStyleComboBox SelectedIndexChanged event
        /// </summary>
        private void InnerBevelStyleComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Same rule as the outer bevel: index 0 disables the inner bevel's width and both its
            // colors.
            bool lbEnabled = (InnerBevelStyleComboBox.SelectedIndex == 0) ? false : true;

            InnerBevelLengthEditorUC.Enabled = lbEnabled;
            InnerBevelLightColorButton.Enabled = lbEnabled;
            InnerBevelDarkColorButton.Enabled = lbEnabled;

            OnStyleChanged(sender, e);
        }

        /// <summary>
        /// Handles OuterBevelLengthEditorUC LengthChanged event.
        /// </summary>
        private void OuterBevelLengthEditorUC_LengthChanged(object sender, EventArgs e)
        {
            // Width edits are reported with the length editor as sender, so a listener can tell
            // which editor changed.
            OnStyleChanged(sender, e);
        }

        /// <summary>
        /// Handles InnerBevelLengthEditorUC LengthChanged event.
        /// </summary>
        private void InnerBevelLengthEditorUC_LengthChanged(object sender, EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        /// <summary>
        /// Handles OuterBorderLengthEditorUC LengthChanged event.
        /// </summary>
        private void OuterBorderLengthEditorUC_LengthChanged(object sender, EventArgs e)
        {
            OnStyleChanged(sender, e);
        }
		
        /// <summary>
        /// Handles InnerBorderLengthEditorUC LengthChanged event.
        /// </summary>
        private void InnerBorderLengthEditorUC_LengthChanged(object sender, EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        /// <summary>
        /// Handles InnerBevelDarkColorButton ColorChanged event.
        /// </summary>
        private void InnerBevelDarkColorButton_ColorChanged(object sender, EventArgs e)
        {
            // Inner bevel colors report the change even when the combo box has disabled their
            // buttons, if the color is set in code.
            OnStyleChanged(sender, e);
        }
		
        /// <summary>
        /// Handles InnerBevelLightColorButton ColorChanged event.
        /// </summary>
        private void InnerBevelLightColorButton_ColorChanged(object sender, EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        /// <summary>
        /// Handles OuterBevelDarkColorButton ColorChanged event.
        /// </summary>
        private void OuterBevelDarkColorButton_ColorChanged(object sender, EventArgs e)
        {
            OnStyleChanged(sender, e);
        }
		
        /// <summary>
        /// Handles OuterBorderColorButton ColorChanged event.
        /// </summary>
        private void OuterBorderColorButton_ColorChanged(object sender, EventArgs e)
        {
            OnStyleChanged(sender, e);
        }
		
        /// <summary>
        /// Handles InnerBorderColorButton ColorChanged event.
        /// </summary>
        private void InnerBorderColorButton_ColorChanged(object sender, EventArgs e)
        {
            OnStyleChanged(sender, e);
        }
        #endregion

        /// <summary>
        /// These fields are created and parented in InitializeComponent; the Style property reads
        /// and writes the combo boxes, length editors and color buttons directly.
        /// </summary>
        private Nevron.UI.WinForm.Controls.NTabControl StandardFramePropertiesTabControl;
        private Nevron.UI.WinForm.Controls.NGroupBox OuterBevelPropertiesGroupBox;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private Nevron.UI.WinForm.Controls.NGroupBox InnerBevelPropertiesGroupBox;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private Nevron.UI.WinForm.Controls.NTabPage BordersTabPage;
        private Nevron.UI.WinForm.Controls.NTabPage BevelsTabPage;
        private Nevron.UI.WinForm.Controls.NComboBox OuterBevelStyleComboBox;
        private Nevron.UI.WinForm.Controls.NComboBox InnerBevelStyleComboBox;
        /// <summary>
        /// The four length editors share one setup: the constructor sets each spin box minimum to
        /// zero before any style is loaded.
        /// </summary>
        private NLengthEditorUC OuterBevelLengthEditorUC;
        private NLengthEditorUC InnerBevelLengthEditorUC;
        private Nevron.UI.WinForm.Controls.NGroupBox OuterBorderPropertiesGroupBox;
        private System.Windows.Forms.Label label7;
        private Nevron.UI.WinForm.Controls.NGroupBox InnerBorderPropertiesGroupBox;
        private System.Windows.Forms.Label label8;
        private NLengthEditorUC OuterBorderLengthEditorUC;
        private Nevron.UI.WinForm.Controls.NColorButton OuterBevelLightColorButton;
        private Nevron.UI.WinForm.Controls.NColorButton InnerBevelDarkColorButton;
        private NLengthEditorUC InnerBorderLengthEditorUC;
        private Nevron.UI.WinForm.Controls.NTabPage nTabPage1;
        private System.Windows.Forms.GroupBox groupBox1;
        private Nevron.UI.WinForm.Controls.NColorButton InnerBevelLightColorButton;
        private Nevron.UI.WinForm.Controls.NColorButton OuterBorderColorButton;
        private Nevron.UI.WinForm.Controls.NColorButton InnerBorderColorButton;
        private Nevron.UI.WinForm.Controls.NColorButton OuterBevelDarkColorButton;
        #endregion
    }
}
