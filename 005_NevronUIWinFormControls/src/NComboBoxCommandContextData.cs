using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Serialization data of a combo box context: adds the edit mode, the preferred size and the
	/// item texts of the master combo box.
	/// </summary>
	[Serializable]
	public class NComboBoxCommandContextData : NCommandContextData
	{
		public override void SaveData()
		{
			base.SaveData();
			NComboBoxCommandContext context = m_Context as NComboBoxCommandContext;
			if(context == null)
				return;

			m_bEditable = context.m_ComboBox.m_bEditable;
			m_iPrefWidth = context.m_iPrefWidth;
			m_iPrefHeight = context.m_iPrefHeight;
			m_Items = new ArrayList();
			foreach(NListBoxItem item in context.m_ComboBox.Items)
				m_Items.Add(item.ToString());
		}
		public override void LoadData()
		{
			base.LoadData();
			NComboBoxCommandContext context = m_Context as NComboBoxCommandContext;
			if(context == null || m_Items == null)
				return;

			context.Editable = m_bEditable;
			context.m_iPrefWidth = m_iPrefWidth;
			context.m_iPrefHeight = m_iPrefHeight;
			context.m_ComboBox.Items.Clear();
			foreach(string text in m_Items)
				context.m_ComboBox.Items.Add(text);
		}

		#region Fields
		internal ArrayList m_Items;
		internal int m_iPrefWidth;
		internal int m_iPrefHeight;
		internal bool m_bEditable;
		#endregion
	}
}
