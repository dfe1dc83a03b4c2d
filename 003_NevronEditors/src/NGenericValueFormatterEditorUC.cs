/*
 * Edits a culture and a format specifier for value formatters: the constructor builds the controls
 * and fills a culture list, and derived editors load or read that pair through the internal Int*
 * methods. FillCalendars must run before any culture lookup, since it fills m_Cultures and the
 * combo box together. It adds a leading "(Default)" entry, so combo position i+1 always matches
 * m_Cultures[i].
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;

using Nevron.UI.WinForm.Controls;
using Nevron.Utility;

namespace Nevron.Editors
{
	public class NGenericValueFormatterEditorUC : NStyleEditorUC
	{
		#region Constructors

		public NGenericValueFormatterEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			this.InitializeComponent();

			// Needs the combo box created above, and must come before IntSetCulture or
			// IntGetCulture, which index into m_Cultures.
			this.FillCalendars();
		}

		#endregion

		#region Design Property

		// Empty, derivers must implement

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
			this.label1 = new System.Windows.Forms.Label();
			this.FormatClendarComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.FormatSpecifierTextBox = new Nevron.UI.WinForm.Controls.NTextBox();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(7, 10);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(77, 21);
			this.label1.TabIndex = 2;
			this.label1.Text = "Culture Info:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// FormatClendarComboBox
			// 
			this.FormatClendarComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.FormatClendarComboBox.Location = new System.Drawing.Point(102, 10);
			this.FormatClendarComboBox.Name = "FormatClendarComboBox";
			this.FormatClendarComboBox.Size = new System.Drawing.Size(207, 21);
			this.FormatClendarComboBox.TabIndex = 3;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(7, 43);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(90, 21);
			this.label2.TabIndex = 4;
			this.label2.Text = "Format Specifier:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// FormatSpecifierTextBox
			// 
			this.FormatSpecifierTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.FormatSpecifierTextBox.ErrorMessage = null;
			this.FormatSpecifierTextBox.Location = new System.Drawing.Point(102, 45);
			this.FormatSpecifierTextBox.Name = "FormatSpecifierTextBox";
			this.FormatSpecifierTextBox.Size = new System.Drawing.Size(207, 20);
			this.FormatSpecifierTextBox.TabIndex = 6;
			this.FormatSpecifierTextBox.Text = "";
			// 
			// NGenericValueFormatterEditorUC
			// 
			this.Controls.Add(this.FormatSpecifierTextBox);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.FormatClendarComboBox);
			this.Name = "NGenericValueFormatterEditorUC";
			this.Size = new System.Drawing.Size(318, 77);
			this.ResumeLayout(false);

		}
		#endregion

		internal void IntSetCulture(System.Globalization.CultureInfo culture)
		{
			// A culture that is not found gives -1 and selects position 0, the "(Default)" entry;
			// a culture at m_Cultures[3] selects position 4.
			int index = this.IntIndexOf(culture);

			int selectedIndex = index + 1;
			this.FormatClendarComboBox.SelectedIndex = selectedIndex;
		}
		internal System.Globalization.CultureInfo IntGetCulture()
		{
			int selectedIndex = this.FormatClendarComboBox.SelectedIndex;
			// No selection (-1) and "(Default)" (0) both give a negative index and fall back to
			// the thread's current culture.
			int index = selectedIndex - 1;
			if(index < 0)
				return System.Globalization.CultureInfo.CurrentCulture;

			return m_Cultures[index];
		}
		internal void FillCalendars()
		{
			// Get the cultures only
			m_Cultures = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.SpecificCultures |
				System.Globalization.CultureTypes.NeutralCultures |
				System.Globalization.CultureTypes.InstalledWin32Cultures);

			// Sort the cultures alphabetically
			Array.Sort((Array)m_Cultures, new NNamesComparser());

			// Insert them in the combo box
			int count = m_Cultures.GetLength(0);
			// Clearing first keeps combo positions aligned with the newly sorted array if this
			// runs again.
			this.FormatClendarComboBox.Items.Clear();
			this.FormatClendarComboBox.Items.Add("(Default)");
			for(int i = 0; i < count; i++)
			{
				this.FormatClendarComboBox.Items.Add(m_Cultures[i].DisplayName);
			}
		}
		internal int IntIndexOf(System.Globalization.CultureInfo culture)
		{
			int count = m_Cultures.GetLength(0);
			for(int i = 0; i < count; i++)
			{
				// Matching is by LCID, so the first culture with that identifier wins; the
				// argument must not be null.
				if(m_Cultures[i].LCID == culture.LCID)
					return i; 
			}
			return -1;
		}
		internal string IntGetFormatSpecifier()
		{
			return this.FormatSpecifierTextBox.Text;
		}
		internal void IntSetFormatSpecifier(string formatSpecifier)
		{
			this.FormatSpecifierTextBox.Text = formatSpecifier;
		}


		// Private Members
		System.Globalization.CultureInfo[] m_Cultures;
		private System.Windows.Forms.Label label1;
		private Nevron.UI.WinForm.Controls.NComboBox FormatClendarComboBox;
		private System.Windows.Forms.Label label2;
		private Nevron.UI.WinForm.Controls.NTextBox FormatSpecifierTextBox;
		private System.ComponentModel.Container components = null;
		#endregion
	}

	#region Utility Classes

	/// <summary>
	/// Orders CultureInfo objects by DisplayName using the current culture's string comparison,
	/// with nulls placed first.
	/// </summary>
	class NNamesComparser : IComparer 
	{
		#region Constructors

		public NNamesComparser()
		{
		}
		#endregion

		#region Implementation
		/// <summary>
		/// IComparer methods
		/// </summary>
		
		public int Compare( Object item1, Object item2 )
		{
			if(item1 == null)
			{
				if(item2 == null)
					return 0;
				else
					return -1;
			}
			else if(item2 == null)
				return 1;

			string name1 = ((System.Globalization.CultureInfo)item1).DisplayName;
			string name2 = ((System.Globalization.CultureInfo)item2).DisplayName;
			return System.Globalization.CultureInfo.CurrentCulture.CompareInfo.Compare(name1, name2, System.Globalization.CompareOptions.StringSort);
		}
		#endregion
	}
	#endregion
}
