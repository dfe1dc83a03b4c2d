/*
 * A user control that edits a font style: a font name picked from the installed families, a size
 * from a length editor, and four style check boxes. The Style getter builds a new NFontStyle from
 * the controls, and the setter loads a style back into them with the base class flag m_bUpdating
 * raised. All six change handlers pass their events to OnStyleChanged. Two type editor classes
 * open a preview editor for NFontStyle values, and the subclass turns automatic style off.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;

using Nevron.GraphicsCore;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	public class NFontStyleEditorUC : NStyleEditorUC
	{
		private NGroupBox		styleGroupBox;
		private NCheckBox		underlineCheckBox;
		private NCheckBox		strikeoutCheckBox;
		private NCheckBox		boldCheckBox;
		private NCheckBox		italicCheckBox;
		private NGroupBox		fontGroupBox;
		private NLengthEditorUC fontSizeEditorUC;
		private System.Windows.Forms.Label label1;
		private NComboBox fontNameComboBox;
		private System.ComponentModel.Container components = null;

		public NFontStyleEditorUC() :
            base()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// Only families that have a Regular style are listed, and each item is a family name,
			// so the Style setter can match a style's name against these items.
			foreach(System.Drawing.FontFamily FF in System.Drawing.FontFamily.Families)
				if (FF.IsStyleAvailable (FontStyle.Regular) )  
					fontNameComboBox.Items.Add (FF.Name);

            fontSizeEditorUC.LengthLabel.Text = "Size:";
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing)
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

        #region Properties
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override INAttribute Style
        {
            get
            {
                // Each read builds a new object, so changing the returned style does not change
                // the controls.
                NFontStyle style = new NFontStyle();

                int selIndex = fontNameComboBox.SelectedIndex;
                // With nothing selected the name falls back to "Arial".
                if (selIndex != -1)
                    style.Name = fontNameComboBox.Items[selIndex].Text;
                else
                    style.Name = "Arial";

                style.EmSize = fontSizeEditorUC.Length;

                // The flags are ORed onto Regular, so Bold and Underline checked together give
                // Bold | Underline.
                FontStyle fontStyle = FontStyle.Regular;

                if (italicCheckBox.Checked)
                    fontStyle |= FontStyle.Italic;
                if (boldCheckBox.Checked)
                    fontStyle |= FontStyle.Bold;
                if (strikeoutCheckBox.Checked)
                    fontStyle |= FontStyle.Strikeout;
                if (underlineCheckBox.Checked)
                    fontStyle |= FontStyle.Underline;

                style.Style = fontStyle;

                return style;
            }
            set
            {
                // The flag stays raised while the controls are written and is cleared only after
                // the last check box is set.
                m_bUpdating = true;

                NFontStyle style;
                // A null value loads the settings of a default NFontStyle into the controls.
                if (value == null)
                    style = new NFontStyle();
                else
                    style = (NFontStyle)value;

                NListBoxItemCollection items = fontNameComboBox.Items;

                // Selecting the right font: the family that the style's font name draws with, which for a
                // font that is not installed is the one the system puts in its place.
                string fontName;
                // The 9-point Font exists only to resolve the family name and is disposed at once.
                // Lowercasing both sides makes the match ignore case, so "arial" selects "Arial".
                using (Font font = new Font(style.Name, 9f))
                    fontName = font.FontFamily.Name.ToLower();

                string listBoxItem;
                int i = 0;
                // This is a linear search. After a break, i is below Count; if nothing matches,
                // the loop ends with i equal to Count.
                for (; i < items.Count; i++)
                {
                    listBoxItem = items[i].Text.ToLower();

                    if (listBoxItem == fontName)
                    {
                        // This can raise SelectedIndexChanged and so reach OnStyleChanged while
                        // m_bUpdating is still true.
                        fontNameComboBox.SelectedIndex = i;
                        break;
                    }
                }

                // When no item matches, including when the list is empty, the selection is
                // cleared, and a later read of Style then gives "Arial".
                if (i == items.Count)
                    fontNameComboBox.SelectedIndex = -1;

                fontSizeEditorUC.Length = style.EmSize;

                // Setting the right font style
                FontStyle fontStyle = style.Style;

                // A flag counts as set when its masked bit is nonzero, for example Bold | Italic
                // checks both Bold and Italic.
                italicCheckBox.Checked =  !((fontStyle & FontStyle.Italic) == 0);
                boldCheckBox.Checked = !((fontStyle & FontStyle.Bold) == 0);
                strikeoutCheckBox.Checked = !((fontStyle & FontStyle.Strikeout) == 0);
                underlineCheckBox.Checked = !((fontStyle & FontStyle.Underline) == 0);

                m_bUpdating = false;
            }
        }
        #endregion

        #region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.styleGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
            this.underlineCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
            this.strikeoutCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
            this.boldCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
            this.italicCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
            this.fontGroupBox = new Nevron.UI.WinForm.Controls.NGroupBox();
            this.fontSizeEditorUC = new Nevron.Editors.NLengthEditorUC();
            this.label1 = new System.Windows.Forms.Label();
            this.fontNameComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
            this.styleGroupBox.SuspendLayout();
            this.fontGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // styleGroupBox
            // 
            this.styleGroupBox.Controls.Add(this.underlineCheckBox);
            this.styleGroupBox.Controls.Add(this.strikeoutCheckBox);
            this.styleGroupBox.Controls.Add(this.boldCheckBox);
            this.styleGroupBox.Controls.Add(this.italicCheckBox);
            this.styleGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.styleGroupBox.ImageIndex = 0;
            this.styleGroupBox.Location = new System.Drawing.Point(0, 80);
            this.styleGroupBox.Name = "groupBox2";
            this.styleGroupBox.Size = new System.Drawing.Size(280, 72);
            this.styleGroupBox.TabIndex = 3;
            this.styleGroupBox.TabStop = false;
            this.styleGroupBox.Text = "Style";
            // 
            // underlineCheckBox
            // 
            this.underlineCheckBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Underline, GraphicsUnit.Point, ((Byte)(0)));
            this.underlineCheckBox.Location = new System.Drawing.Point(112, 40);
            this.underlineCheckBox.Name = "UnderlineCheckBox";
            this.underlineCheckBox.Size = new System.Drawing.Size(72, 24);
            this.underlineCheckBox.TabIndex = 3;
            this.underlineCheckBox.Text = "Underline";
            this.underlineCheckBox.CheckedChanged += new System.EventHandler(this.OnUnderlineCheckBoxCheckedChanged);
            // 
            // strikeoutCheckBox
            // 
            this.strikeoutCheckBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Strikeout, GraphicsUnit.Point, ((Byte)(0)));
            this.strikeoutCheckBox.Location = new System.Drawing.Point(14, 40);
            this.strikeoutCheckBox.Name = "StrikeoutCheckBox";
            this.strikeoutCheckBox.Size = new System.Drawing.Size(72, 24);
            this.strikeoutCheckBox.TabIndex = 2;
            this.strikeoutCheckBox.Text = "Strikeout";
            this.strikeoutCheckBox.CheckedChanged += new System.EventHandler(this.OnStrikeoutCheckBoxCheckedChanged);
            // 
            // boldCheckBox
            // 
            this.boldCheckBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((Byte)(0)));
            this.boldCheckBox.Location = new System.Drawing.Point(112, 16);
            this.boldCheckBox.Name = "BoldCheckBox";
            this.boldCheckBox.Size = new System.Drawing.Size(48, 24);
            this.boldCheckBox.TabIndex = 1;
            this.boldCheckBox.Text = "Bold";
            this.boldCheckBox.CheckedChanged += new System.EventHandler(this.OnBoldCheckBoxCheckedChanged);
            // 
            // italicCheckBox
            // 
            this.italicCheckBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, ((Byte)(0)));
            this.italicCheckBox.Location = new System.Drawing.Point(14, 16);
            this.italicCheckBox.Name = "ItalicCheckBox";
            this.italicCheckBox.Size = new System.Drawing.Size(56, 24);
            this.italicCheckBox.TabIndex = 0;
            this.italicCheckBox.Text = "Italic";
            this.italicCheckBox.CheckedChanged += new System.EventHandler(this.OnItalicCheckBoxCheckedChanged);
            // 
            // fontGroupBox
            // 
            this.fontGroupBox.Controls.Add(this.fontSizeEditorUC);
            this.fontGroupBox.Controls.Add(this.label1);
            this.fontGroupBox.Controls.Add(this.fontNameComboBox);
            this.fontGroupBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.fontGroupBox.ImageIndex = 0;
            this.fontGroupBox.Location = new System.Drawing.Point(0, 0);
            this.fontGroupBox.Name = "groupBox1";
            this.fontGroupBox.Size = new System.Drawing.Size(280, 80);
            this.fontGroupBox.TabIndex = 2;
            this.fontGroupBox.TabStop = false;
            this.fontGroupBox.Text = "Font";
            // 
            // fontSizeEditorUC
            // 
            this.fontSizeEditorUC.Location = new System.Drawing.Point(14, 48);
            this.fontSizeEditorUC.Name = "FontSizeEditorUC";
            this.fontSizeEditorUC.Size = new System.Drawing.Size(256, 24);
            this.fontSizeEditorUC.TabIndex = 2;
            this.fontSizeEditorUC.LengthChanged += new System.EventHandler(this.OnFontSizeEditorLengthChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(14, 21);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 16);
            this.label1.TabIndex = 0;
            this.label1.Text = "Name:";
            // 
            // fontNameComboBox
            // 
            this.fontNameComboBox.Location = new System.Drawing.Point(64, 16);
            this.fontNameComboBox.Name = "FontNameComboBox";
            this.fontNameComboBox.Size = new System.Drawing.Size(200, 21);
            this.fontNameComboBox.TabIndex = 1;
            this.fontNameComboBox.SelectedIndexChanged += new System.EventHandler(this.OnFontNameComboBoxSelectedIndexChanged);
            // 
            // NFontStyleEditorUC
            // 
            this.Controls.Add(this.styleGroupBox);
            this.Controls.Add(this.fontGroupBox);
            this.Name = "NFontStyleEditorUC";
            this.Size = new System.Drawing.Size(280, 152);
            this.styleGroupBox.ResumeLayout(false);
            this.fontGroupBox.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        #region Event handlers

        /// <summary>
        /// Each handler forwards its sender and arguments unchanged, so every kind of edit reaches
        /// the same notification.
        /// </summary>
        private void OnFontNameComboBoxSelectedIndexChanged(object sender, System.EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        private void OnFontSizeEditorLengthChanged(object sender, System.EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        private void OnItalicCheckBoxCheckedChanged(object sender, System.EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        private void OnUnderlineCheckBoxCheckedChanged(object sender, System.EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        private void OnBoldCheckBoxCheckedChanged(object sender, System.EventArgs e)
        {
            OnStyleChanged(sender, e);
        }

        private void OnStrikeoutCheckBoxCheckedChanged(object sender, System.EventArgs e)
        {
            OnStyleChanged(sender, e);
        }
        #endregion
    }

	#region NFontStyleTypeEditor
	public class NFontStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors
		public NFontStyleTypeEditor () : base (typeof(NFontStyle))
		{
		}
		#endregion
		
		#region Public
		/// <summary>
		/// The shared editor's result is cast to NFontStyle, so a null result gives a null
		/// fontStyleResult; the return value is the editor's bool.
		/// </summary>
		public static bool Edit (NFontStyle fontStyle, out NFontStyle fontStyleResult)
		{
            object result = null;
            bool bOK = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NFontStyle), false, fontStyle, out result);
            fontStyleResult = (NFontStyle)result;
            return bOK;
		}
		/// <summary>
		/// Unlike the overload above, this one passes the style before the automaticStyle flag
		/// instead of a fixed false.
		/// </summary>
		public static bool Edit (NFontStyle fontStyle, bool automaticStyle, out NFontStyle fontStyleResult)
		{
            object result = null;
            bool bOK = NAttributeTypeEditor.Edit(typeof(NStylePreviewEditor), typeof(NFontStyle), fontStyle, automaticStyle, out result);
            fontStyleResult = (NFontStyle)result;
            return bOK;
		}
		#endregion
	}
	#endregion
	
	#region NFontStyleTypeEditorNoAutomatic
	/// <summary>
	/// AllowAutomatic always returns false here, so this editor never offers automatic style.
	/// </summary>
	public class NFontStyleTypeEditorNoAutomatic : NFontStyleTypeEditor
	{
		public override bool AllowAutomatic
		{
			get
			{
				return false;
			}
		}
	}
	#endregion
}
