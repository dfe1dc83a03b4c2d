/*
 * Lets the user edit an NControlBorder's style, base color and interactive flag. LoadContent fills
 * the style list with every BorderStyle3D value and shows the border's current settings.
 * SetDefaults resets both the controls and the border. The change handlers write back to the
 * border only while m_nUpdating is zero, which keeps the page's own writes from echoing back. The
 * palette comes from the border's parent when that parent provides one.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NControlBorderPropertyPage

    internal class NControlBorderPropertyPage : Nevron.UI.WinForm.Controls.NPropertyPage
	{
		#region Constructors and Destructor

		internal NControlBorderPropertyPage() : base()
		{
			InitializeComponent();

			m_sDescription = "Edit Control Border";
		}

		/// <summary>
		/// Chaining to this() runs InitializeComponent and sets the description before the border
		/// is stored.
		/// </summary>
		internal NControlBorderPropertyPage(NControlBorder border) : this()
		{
			m_Border = border;
		}

		Container components = null;

		protected override void Dispose(bool disposing)
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}

			base.Dispose(disposing);
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Does nothing without a border. Otherwise the controls are filled under the updating
		/// counter.
		/// </summary>
		protected internal override void LoadContent()
		{
			if(m_Border == null)
				return;

			m_nUpdating ++;

			// The list is sorted, so positions don't follow the enum. Selection and OnStyleChanged
			// therefore go by item value, not index.
			styleCombo.Items.Clear();
			foreach(BorderStyle3D style in Enum.GetValues(typeof(BorderStyle3D)))
				styleCombo.Items.Add(style);
	
			styleCombo.SelectedItem = m_Border.Style;
			interactiveCheckBox.Checked = m_Border.InteractiveBorder;
			baseColorButton.Color = m_Border.BaseColor;

			m_nUpdating --;
		}

		/// <summary>
		/// Handlers are suppressed here, so each default is written to both the control and the
		/// border explicitly.
		/// </summary>
		public override void SetDefaults()
		{
			m_nUpdating ++;
			
			styleCombo.SelectedItem = BorderStyle3D.Default;
			m_Border.Style = BorderStyle3D.Default;
	
			interactiveCheckBox.Checked = false;
			m_Border.InteractiveBorder = false;
			m_Border.BaseColor = Color.Empty;
			baseColorButton.Color = m_Border.BaseColor;

			m_nUpdating --;
		}

		protected internal override NPalette GetPalette()
		{
			// Uses the border's parent palette when the parent implements INPaletteProvider,
			// otherwise falls back to the base page's palette.
			if(m_Border.m_Parent is INPaletteProvider)
				return ((INPaletteProvider)m_Border.m_Parent).Palette;
			else
				return base.GetPalette();
		}
		#endregion

		#region Event Handlers
		private void OnStyleChanged(object sender, System.EventArgs e)
		{
			if(m_nUpdating != 0)
				return;

			BorderStyle3D style = (BorderStyle3D)styleCombo.SelectedItem;
			m_Border.Style = style;	
		}
		
		private void OnInteractiveChanged(object sender, System.EventArgs e)
		{
			if(m_nUpdating != 0)
				return;

			m_Border.InteractiveBorder = interactiveCheckBox.Checked;
		}
		
		private void OnBaseColorChanged(object sender, System.EventArgs e)
		{
			if(m_nUpdating != 0)
				return;

			m_Border.BaseColor = baseColorButton.Color;
		}
		#endregion

		#region Windows Form Code

		internal NControlBorder m_Border;
		internal int m_nUpdating;

		private void InitializeComponent()
		{
			System.Resources.ResourceManager res = new System.Resources.ResourceManager(typeof(NControlBorderPropertyPage));

			styleCombo = new NComboBox();
			label1 = new System.Windows.Forms.Label();
			interactiveCheckBox = new NCheckBox();
			baseColorButton = new NColorButton();
			label2 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// styleCombo
			// 
			this.styleCombo.ListProperties.ColumnOnLeft = false;
			this.styleCombo.ListProperties.Sorted = true;
			this.styleCombo.Location = new System.Drawing.Point(80, 8);
			this.styleCombo.Name = "styleCombo";
			this.styleCombo.Size = new System.Drawing.Size(168, 22);
			this.styleCombo.TabIndex = 1;
			this.styleCombo.SelectedIndexChanged += new System.EventHandler(this.OnStyleChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(0, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(72, 23);
			this.label1.TabIndex = 2;
			this.label1.Text = "Style:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// interactiveCheckBox
			// 
			this.interactiveCheckBox.Location = new System.Drawing.Point(80, 72);
			this.interactiveCheckBox.Name = "interactiveCheckBox";
			this.interactiveCheckBox.Size = new System.Drawing.Size(88, 24);
			this.interactiveCheckBox.TabIndex = 22;
			this.interactiveCheckBox.Text = "Interactive";
			this.interactiveCheckBox.CheckedChanged += new System.EventHandler(this.OnInteractiveChanged);
			// 
			// baseColorButton
			// 
			this.baseColorButton.ArrowClickOptions = false;
			this.baseColorButton.Color = System.Drawing.Color.White;
			this.baseColorButton.Location = new System.Drawing.Point(80, 40);
			this.baseColorButton.Mode = Nevron.UI.WinForm.Controls.OptionButtonMode.Modal;
			this.baseColorButton.Name = "baseColorButton";
			this.baseColorButton.Size = new System.Drawing.Size(104, 23);
			this.baseColorButton.TabIndex = 23;
			this.baseColorButton.ColorChanged += new System.EventHandler(this.OnBaseColorChanged);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 40);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 23);
			this.label2.TabIndex = 24;
			this.label2.Text = "Base Color:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// NControlBorderPropertyPage
			// 
			this.Controls.Add(this.label2);
			this.Controls.Add(this.baseColorButton);
			this.Controls.Add(this.interactiveCheckBox);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.styleCombo);
			this.Name = "NControlBorderPropertyPage";
			this.Size = new System.Drawing.Size(264, 104);
			this.ResumeLayout(false);
		}

		private Nevron.UI.WinForm.Controls.NComboBox styleCombo;
		private System.Windows.Forms.Label label1;
		private Nevron.UI.WinForm.Controls.NCheckBox interactiveCheckBox;
		private Nevron.UI.WinForm.Controls.NColorButton baseColorButton;
		private System.Windows.Forms.Label label2;
		#endregion
	}
	#endregion

}
