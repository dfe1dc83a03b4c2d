/*
 * Edits the horizontal and vertical text alignment through two combo boxes filled from the
 * HorzAlign and VertAlign enums. The getter builds a new style from the selected indexes, so it
 * relies on each combo's index equalling the enum value.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Editor for NStringFormatStyle: the horizontal and vertical alignment of text.
	/// </summary>
	public class NStringFormatStyleEditorUC : NStyleEditorUC
	{
		#region Constructors
		public NStringFormatStyleEditorUC()
		{
			InitializeComponent();
			HorzAlignComboBox.FillFromEnum(typeof(HorzAlign), true);
			VertAlignComboBox.FillFromEnum(typeof(VertAlign), true);
			// A null style stands for a default NStringFormatStyle, so this selects the default
			// alignments.
			Style = null;
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				NStringFormatStyle style = new NStringFormatStyle();
				style.HorzAlign = (HorzAlign)HorzAlignComboBox.SelectedIndex;
				style.VertAlign = (VertAlign)VertAlignComboBox.SelectedIndex;
				return style;
			}
			set
			{
				// The flag stays set while both indexes are assigned, since each assignment can
				// raise SelectedIndexChanged and so OnStyleChanged.
				m_bUpdating = true;
				NStringFormatStyle style = value == null ? new NStringFormatStyle() : (NStringFormatStyle)value;
				HorzAlignComboBox.SelectedIndex = (int)style.HorzAlign;
				VertAlignComboBox.SelectedIndex = (int)style.VertAlign;
				m_bUpdating = false;
			}
		}
		#endregion

		#region Implementation
		private void InitializeComponent()
		{
			this.HorzAlignLabel = new Label();
			this.HorzAlignComboBox = new NComboBox();
			this.VertAlignLabel = new Label();
			this.VertAlignComboBox = new NComboBox();
			this.SuspendLayout();
			this.HorzAlignLabel.Location = new System.Drawing.Point(8, 8);
			this.HorzAlignLabel.Name = "HorzAlignLabel";
			this.HorzAlignLabel.Size = new System.Drawing.Size(120, 20);
			this.HorzAlignLabel.Text = "Horizontal alignment:";
			this.HorzAlignLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.HorzAlignComboBox.Location = new System.Drawing.Point(132, 8);
			this.HorzAlignComboBox.Name = "HorzAlignComboBox";
			this.HorzAlignComboBox.Size = new System.Drawing.Size(140, 20);
			this.HorzAlignComboBox.TabIndex = 0;
			this.HorzAlignComboBox.SelectedIndexChanged += new EventHandler(this.OnStyleChanged);
			this.VertAlignLabel.Location = new System.Drawing.Point(8, 36);
			this.VertAlignLabel.Name = "VertAlignLabel";
			this.VertAlignLabel.Size = new System.Drawing.Size(120, 20);
			this.VertAlignLabel.Text = "Vertical alignment:";
			this.VertAlignLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.VertAlignComboBox.Location = new System.Drawing.Point(132, 36);
			this.VertAlignComboBox.Name = "VertAlignComboBox";
			this.VertAlignComboBox.Size = new System.Drawing.Size(140, 20);
			this.VertAlignComboBox.TabIndex = 1;
			this.VertAlignComboBox.SelectedIndexChanged += new EventHandler(this.OnStyleChanged);
			this.Controls.Add(this.HorzAlignLabel);
			this.Controls.Add(this.HorzAlignComboBox);
			this.Controls.Add(this.VertAlignLabel);
			this.Controls.Add(this.VertAlignComboBox);
			this.Name = "NStringFormatStyleEditorUC";
			this.Size = new System.Drawing.Size(284, 64);
			this.ResumeLayout(false);
		}
		#endregion

		#region Fields
		private Label HorzAlignLabel;
		private NComboBox HorzAlignComboBox;
		private Label VertAlignLabel;
		private NComboBox VertAlignComboBox;
		#endregion
	}
}
