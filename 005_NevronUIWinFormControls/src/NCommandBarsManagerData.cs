using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Serialization data of a command bars manager: the data of its toolbars (placement, text,
	/// commands) and of its top-level command contexts. Loading applies them to the manager's
	/// toolbars and contexts in the same order.
	/// </summary>
	[Serializable]
	public class NCommandBarsManagerData : NCommandBarsData
	{
		#region Overrides
		public override void SaveData()
		{
			if(m_Owner == null)
				return;

			m_Type = m_Owner.GetType();
			m_Toolbars = new ArrayList();
			for(int i = 0; i < m_Owner.m_arrToolbars.Count; i++)
			{
				NDockingToolbarData data = (NDockingToolbarData)m_Owner.m_arrToolbars[i].GetSerializationData();
				data.m_Owner = m_Owner;
				data.SaveData();
				m_Toolbars.Add(data);
			}

			m_Contexts = new ArrayList();
			foreach(NCommandContext context in m_Owner.m_CommandManager.m_arrContexts)
			{
				NCommandContextData data = (NCommandContextData)context.GetSerializationData();
				data.m_Owner = m_Owner;
				data.SaveData();
				m_Contexts.Add(data);
			}
		}
		public override void LoadData()
		{
			if(m_Owner == null || m_Toolbars == null)
				return;

			NCommandContextCollection contexts = m_Owner.m_CommandManager.m_arrContexts;
			for(int i = 0; i < m_Contexts.Count && i < contexts.Count; i++)
			{
				NCommandContextData data = (NCommandContextData)m_Contexts[i];
				data.m_Owner = m_Owner;
				data.m_Context = contexts[i];
				data.LoadData();
			}
			for(int i = 0; i < m_Toolbars.Count && i < m_Owner.m_arrToolbars.Count; i++)
			{
				NDockingToolbarData data = (NDockingToolbarData)m_Toolbars[i];
				data.m_Owner = m_Owner;
				data.m_Tb = m_Owner.m_arrToolbars[i];
				data.LoadData();
			}
		}
		/// <summary>
		/// A manager is not created from data; the data is loaded into the manager it is set to,
		/// which is returned.
		/// </summary>
		public override object CreateObject()
		{
			LoadData();
			return m_Owner;
		}
		#endregion

		#region Fields
		internal ArrayList m_Toolbars;
		internal ArrayList m_Contexts;
		#endregion
	}
}
