using System;
using System.CodeDom;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections;
using System.Globalization;

namespace Nevron.UI.WinForm.Controls
{
	#region NDataGridComboBoxColumnStyle	
	/// <summary>
	/// The class represents a combobox based "in-cell" edityable data grid column style
	/// </summary>
	[ToolboxItem(false)]
	public class NDataGridComboBoxColumnStyle : NDataGridTextControlColumnStyleBase
	{
		#region Fields
		private bool m_bStoreIndex;
		#endregion
		
		#region Construction
		/// <summary>
		/// Another class constructor
		/// </summary>
		public NDataGridComboBoxColumnStyle(ArrayList arrOptions, bool bStoreIndex)
		{					
			// bStoreIndex chooses whether the cell stores the selected index or the selected item.
			m_bStoreIndex = bStoreIndex;
			// Create the combo box
			m_Control = new ComboBox();
			m_Control.Visible = false;
			// Every option must be a string; the foreach cast throws InvalidCastException
			// otherwise.
			foreach (string option in arrOptions)
			{
				((ComboBox)m_Control).Items.Add(option);
			}
			((ComboBox)m_Control).SelectedIndexChanged += new EventHandler(OnEditedObjectChanged);
			((ComboBox)m_Control).DropDownStyle = ComboBoxStyle.DropDownList;
			((ComboBox)m_Control).Sorted = false;
		}
		#endregion
				
		#region Methods
		/// <summary>
		/// Gets the control object
		/// </summary>
		/// <returns>Current object</returns>
		public override object GetControlObject()
		{			
			int nIndex = ((ComboBox)m_Control).SelectedIndex;
			// In index mode an empty selection yields -1.
			if (m_bStoreIndex)			
				return nIndex;
			else
			{
				if (nIndex < 0 || nIndex >= ((ComboBox)m_Control).Items.Count)
					return null;				
				else
					return ((ComboBox)m_Control).Items[nIndex];
			}		
		}

		/// <summary>
		/// Sets the control object to the given value
		/// </summary>
		/// <param name="obj">New value</param>
		public override void SetControlObject(object obj)
		{			
			// Values that are not IConvertible, such as null, leave the selection as it is.
			if (obj is IConvertible )
			{	
				if (m_bStoreIndex)
					((ComboBox)m_Control).SelectedIndex = (obj is DBNull) ? -1 : ((IConvertible)obj).ToInt32(CultureInfo.CurrentCulture);				
				else
				{
					// FindString matches the first item that starts with the text, ignoring case.
					// No match gives -1, which clears the selection.
					string sSel = ((IConvertible)obj).ToString(CultureInfo.CurrentCulture);
					((ComboBox)m_Control).SelectedIndex = ((ComboBox)m_Control).FindString(sSel);
				}
			}
		}

		protected override int GetMinimumHeight()
		{
			// The row must fit the combo box plus the top and bottom margins.
			return ((ComboBox)m_Control).PreferredHeight + m_nYMargin * 2;
		}

		#endregion
	}
	#endregion
}
