using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The customize form's page of command contexts: it lists the manager's contexts, and the selected one is
	/// shown in the form's property editor.
	/// </summary>
	[System.ComponentModel.ToolboxItem(false)]
	internal class E_CommandContextsManagerPage : NPropertyPage
	{
		internal E_CommandContextsManagerPage(NCommandBarsManager manager)
		{
			m_Manager = manager;
			m_sDescription = "Commands";
			m_ContextsList = new ListBox();
			m_ContextsList.Dock = DockStyle.Fill;
			m_ContextsList.IntegralHeight = false;
			m_ContextsList.SelectedIndexChanged += new EventHandler(OnContextsListSelectedIndexChanged);
			Controls.Add(m_ContextsList);
			foreach (NCommandContext context in manager.Contexts)
				m_ContextsList.Items.Add(context);
		}

		void OnContextsListSelectedIndexChanged(object sender, EventArgs e)
		{
			NCommandBarsCustomizeForm form = FindForm() as NCommandBarsCustomizeForm;
			if (form != null)
				form.m_PropertyEditor.EditObject(m_ContextsList.SelectedItem);
		}

		internal NCommandBarsManager m_Manager;
		internal ListBox m_ContextsList;
	}
}
