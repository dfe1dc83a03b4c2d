/*
 * Edits an NPalette through a property page. Every public property of the palette whose type is
 * Color is listed by reflection, and the page offers scheme, 3D-style and theme controls plus a
 * picker whose colour is written back into the selected property. LoadContent must run first: it
 * fills the lists, copies the palette state into the controls and only then attaches the handlers,
 * so the initial filling makes no edits. A shared counter, m_iSupressUpdateCount, is raised around
 * code-driven control changes so the list and combo handlers return early. After each palette
 * edit, SetPaletteHelper is handed the palette.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.Drawing.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NPalettePropertyPage.
	/// </summary>
	internal class NPalettePropertyPage : NPropertyPage
	{
		/// <summary>
		/// The palette that every handler reads and writes; only the constructor taking a palette
		/// sets it.
		/// </summary>
		[NonSerialized()]
		internal  NPalette	m_Palette;

		private NColorListBox					lbColorTable;
		private NComboBox						cmbSchemes;
		private NCheckBox						chUseThemes;
		private NColorPicker					colorPicker;
		private NButton					        btnApply;
		private System.Windows.Forms.Label		label1;
		private System.Windows.Forms.Panel		panel;
		private NComboBox						cmb3DStyles;
		private System.Windows.Forms.Label      label2;
		private NLineControl					nLineControl1;
		/// <summary>
		/// A nesting count rather than a flag, so FillColorListBox can raise and lower it inside a
		/// handler that has already raised it. While it is nonzero, the scheme, 3D-style and
		/// colour-list handlers return at once.
		/// </summary>
		internal int	m_iSupressUpdateCount = 0;

		internal NPalettePropertyPage(NPalette palette):this()
		{
			m_Palette				= palette;
			m_sDescription			= "Edit Palette";
		}

		public NPalettePropertyPage()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				OnDisposed();
			}
			base.Dispose( disposing );
		}

		#region NPropertyPage Overrides
		protected internal override NPalette GetPalette()
		{
			return m_Palette;
		}

		protected internal override void LoadContent()
		{
			this.lbColorTable.TabIndex = 0;
			cmbSchemes.m_List.Sorted = true;
			cmbSchemes.FillFromEnum(typeof(ColorScheme), true);
			cmb3DStyles.FillFromEnum(typeof(Style3D), true);
			// Sorted, so entries appear alphabetically by property name rather than in reflection
			// order, and index 0 is the alphabetically first colour property.
			this.lbColorTable.Sorted = true;

			FillColorListBox();

			this.colorPicker.ColorPane.CommandSize = new Size(26, 26);

			InitializeFromPalette();

			// Handlers are attached last so the changes made while filling and initialising never
			// reach the palette; calling LoadContent again would attach them a second time.
			InitializeEventHandling();
		}

		public override void SetDefaults()
		{
			m_Palette.Reset();
			FillColorListBox();
			InitializeFromPalette();
			SetPaletteHelper(m_Palette);
		}

		protected internal override bool ShowSaveButton()
		{
			return true;
		}
		
		protected internal override bool ShowLoadButton()
		{
			return true;
		}

		public override void OnSaveButton()
		{
			m_Palette.Save();
		}

		protected internal override void LoadFromFile()
		{
			m_Palette.Load();
			// Kept raised across the whole refresh, including SetPaletteHelper, so no handler
			// reapplies a scheme or style over the freshly loaded values.
			m_iSupressUpdateCount++;
			FillColorListBox();
			InitializeFromPalette();
			SetPaletteHelper(m_Palette);
			m_iSupressUpdateCount--;
		}
		#endregion

		#region Implementation
		internal void FillColorListBox()
		{
			// Clearing the list loses the selection, so its index is kept and restored. It points
			// at the same property only while the set of Color properties is unchanged; -1
			// restores no selection.
			int iSelected = this.lbColorTable.SelectedIndex;
			this.lbColorTable.Items.Clear();
			this.lbColorTable.BeginUpdate();
			PropertyInfo[] properties = m_Palette.GetType().GetProperties();
			foreach (PropertyInfo property in properties)
			{
				// Only properties of exactly type Color are listed. The item text is the property
				// name, which ApplyColorToElement uses to find the property again.
				if (property.PropertyType == typeof(Color))
				{
					Color color = (Color)property.GetValue(m_Palette, null);
					NListBoxItem item = new NListBoxItem(color);
					item.m_sText = property.Name;
					this.lbColorTable.Items.Add(item);
				}
			}
			this.lbColorTable.EndUpdate();

			m_iSupressUpdateCount++;
			// Restoring the index with the counter raised keeps OnColorTableSelectedIndexChanged
			// from overwriting the picker and preview panel.
			this.lbColorTable.SelectedIndex = iSelected;
			m_iSupressUpdateCount--;
		}

		internal void InitializeEventHandling()
		{
			this.lbColorTable.SelectedIndexChanged += new EventHandler(OnColorTableSelectedIndexChanged);
			this.cmbSchemes.SelectedIndexChanged += new EventHandler(OnSchemeSelectedIndexChanged);
			this.cmb3DStyles.SelectedIndexChanged += new EventHandler(On3DStyleSelectedIndexChanged);
			this.chUseThemes.CheckedChanged += new EventHandler(OnUseThemesCheckChanged);
			this.btnApply.Click += new EventHandler(ApplyColorToElement);
			this.colorPicker.ColorChanged += new EventHandler(OncolorPickerColorChanged);
		}

		internal void OnDisposed()
		{
			
		}

		internal void InitializeFromPalette()
		{
			m_iSupressUpdateCount++;

			// Controls are filled from the palette with the counter raised, so their change
			// handlers leave the palette untouched; the first list entry (Border) and its colour
			// are shown in the picker.
			this.chUseThemes.Checked	= m_Palette.m_UseThemes;
			// Theming can only be toggled under the WindowsDefault scheme; the scheme handler
			// applies the same rule.
			this.chUseThemes.Enabled	= m_Palette.m_Scheme == ColorScheme.WindowsDefault;
			this.cmbSchemes.SelectedItem= m_Palette.m_Scheme;
			this.cmb3DStyles.SelectedItem = m_Palette.m_Style3D;
			this.lbColorTable.SelectedIndex		= 0;
			this.colorPicker.SetColor(m_Palette.m_ColorTable.m_Border.Color);
			this.panel.BackColor		= m_Palette.m_ColorTable.m_Border.Color;

			m_iSupressUpdateCount--;
		}

		private void OnSchemeSelectedIndexChanged (object sender, EventArgs e)
		{
			if(m_iSupressUpdateCount != 0) return;
			NListBoxItem item = cmbSchemes.SelectedListBoxItem;
			if(item == null) return;

			m_iSupressUpdateCount++;

			ColorScheme eScheme = (ColorScheme)item.ItemData;
			this.chUseThemes.Enabled = (eScheme == ColorScheme.WindowsDefault);
			m_Palette.Scheme = eScheme;
			SetPaletteHelper(m_Palette);
			int selIndex = this.lbColorTable.SelectedIndex;
			// Refilled because the listed colours are read from the palette and may differ under
			// the new scheme.
			FillColorListBox();
			this.lbColorTable.SelectedIndex = selIndex;
			
			m_iSupressUpdateCount--;
		}

		private void On3DStyleSelectedIndexChanged (object sender, EventArgs e)
		{
			if(m_iSupressUpdateCount != 0) return;
			NListBoxItem item = cmb3DStyles.SelectedListBoxItem;
			if(item == null) return;

			Style3D eStyle = (Style3D)item.ItemData;
			m_Palette.Style3D = eStyle;

			SetPaletteHelper(m_Palette);
		}

		private void OnUseThemesCheckChanged (object sender, EventArgs e)
		{	
			m_Palette.UseThemes = this.chUseThemes.Checked;
			SetPaletteHelper(m_Palette);
		}

		private void OnColorTableSelectedIndexChanged (object sender, EventArgs e)
		{
			if(m_iSupressUpdateCount != 0) return;
			NListBoxItem item = this.lbColorTable.SelectedItem as NListBoxItem;			
			Color color = (Color)item.ItemData;

			// Only the preview panel and picker change here; the palette is untouched until Apply.
			this.panel.BackColor = color;
			this.colorPicker.SetColor(color);
		}

		private void OncolorPickerColorChanged(object sender, EventArgs e)
		{
			// Picker changes update only the preview panel; nothing is written to the palette.
			panel.BackColor = this.colorPicker.m_Color;
		}

		private void ApplyColorToElement(object sender, EventArgs e)
		{
			NListBoxItem item = this.lbColorTable.SelectedItem as NListBoxItem;
			if(item == null) return;
			m_iSupressUpdateCount++;

			string sProperty = item.ToString();
			Type paletteType = m_Palette.GetType();
			PropertyInfo property = paletteType.GetProperty(sProperty);
			Color color = this.colorPicker.m_Color;
			Color propColor = (Color)property.GetValue(m_Palette, null);

			// If the picked colour already matches the property, this returns early, first
			// lowering the counter so it stays balanced.
			if( NColorHelper.AreEqual(color, propColor, false))
			{
				m_iSupressUpdateCount --;
				return;
			}

			property.SetValue(m_Palette, color, null);
			// The scheme combo is re-synced from the palette while the counter is raised, so this
			// selection does not trigger the scheme handler.
			this.cmbSchemes.SelectedItem = m_Palette.m_Scheme;
			int iSelected = this.lbColorTable.SelectedIndex;
			FillColorListBox();
			this.lbColorTable.SelectedIndex = iSelected;
			SetPaletteHelper(m_Palette);
			
			m_iSupressUpdateCount--;

		}

			

		#endregion		

		#region Windows Form Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.lbColorTable = new NColorListBox();
			this.colorPicker = new NColorPicker();
			this.cmbSchemes = new NComboBox();
			this.chUseThemes = new NCheckBox();
			this.btnApply = new NButton();
			this.label1 = new System.Windows.Forms.Label();
			this.panel = new System.Windows.Forms.Panel();
			this.cmb3DStyles = new Nevron.UI.WinForm.Controls.NComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.nLineControl1 = new Nevron.UI.WinForm.Controls.NLineControl();
			this.SuspendLayout();
			// 
			// lbColorTable
			// 
			this.lbColorTable.Location = new System.Drawing.Point(2, 28);
			this.lbColorTable.Name = "lbColorTable";
			this.lbColorTable.Size = new System.Drawing.Size(168, 164);
			this.lbColorTable.TabIndex = 1;
			// 
			// colorPicker
			// 
			this.colorPicker.CanEditAlpha = false;
			this.colorPicker.Location = new System.Drawing.Point(173, 1);
			this.colorPicker.Name = "nColorPicker1";
			this.colorPicker.Size = new System.Drawing.Size(321, 349);
			this.colorPicker.TabIndex = 5;
			// 
			// cmbSchemes
			// 
			this.cmbSchemes.ListProperties.ColumnOnLeft = false;
			this.cmbSchemes.Location = new System.Drawing.Point(2, 2);
			this.cmbSchemes.Name = "cmbSchemes";
			this.cmbSchemes.Size = new System.Drawing.Size(168, 22);
			this.cmbSchemes.TabIndex = 0;
			// 
			// chUseThemes
			// 
			this.chUseThemes.Location = new System.Drawing.Point(2, 196);
			this.chUseThemes.Name = "chUseThemes";
			this.chUseThemes.Size = new System.Drawing.Size(161, 24);
			this.chUseThemes.TabIndex = 2;
			this.chUseThemes.Text = "&Use Themes";
			// 
			// btnApply
			// 
			this.btnApply.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.btnApply.Location = new System.Drawing.Point(83, 326);
			this.btnApply.Name = "btnApply";
			this.btnApply.Size = new System.Drawing.Size(87, 24);
			this.btnApply.TabIndex = 4;
			this.btnApply.Text = "&Apply Color";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(11, 276);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(69, 23);
			this.label1.TabIndex = 5;
			this.label1.Text = "New Color:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// panel
			// 
			this.panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panel.Location = new System.Drawing.Point(83, 277);
			this.panel.Name = "panel1";
			this.panel.Size = new System.Drawing.Size(87, 45);
			this.panel.TabIndex = 7;
			// 
			// cmb3DStyles
			// 
			this.cmb3DStyles.ListProperties.ColumnOnLeft = false;
			this.cmb3DStyles.Location = new System.Drawing.Point(2, 241);
			this.cmb3DStyles.Name = "cmb3DStyles";
			this.cmb3DStyles.Size = new System.Drawing.Size(168, 22);
			this.cmb3DStyles.TabIndex = 3;
			this.cmb3DStyles.Text = "nComboBox1";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(1, 221);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(59, 19);
			this.label2.TabIndex = 9;
			this.label2.Text = "3DStyle:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// nLineControl1
			// 
			this.nLineControl1.Location = new System.Drawing.Point(3, 272);
			this.nLineControl1.Name = "nLineControl1";
			this.nLineControl1.Size = new System.Drawing.Size(168, 2);
			this.nLineControl1.Text = "nLineControl1";
			// 
			// NPalettePropertyPage
			// 
			this.Controls.Add(this.nLineControl1);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.cmb3DStyles);
			this.Controls.Add(this.panel);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.btnApply);
			this.Controls.Add(this.chUseThemes);
			this.Controls.Add(this.cmbSchemes);
			this.Controls.Add(this.colorPicker);
			this.Controls.Add(this.lbColorTable);
			this.DockPadding.All = 2;
			this.Name = "NPalettePropertyPage";
			this.Size = new System.Drawing.Size(497, 357);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
