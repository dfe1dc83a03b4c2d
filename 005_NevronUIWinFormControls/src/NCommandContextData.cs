using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Serialization data of a command context: its type, properties, range, tooltip and the
	/// data of its nested contexts.
	/// </summary>
	[Serializable]
	public class NCommandContextData : NCommandBarsData
	{
		#region Overrides
		public override void SaveData()
		{
			if(m_Context == null)
				return;

			m_Type = m_Context.GetType();
			m_Properties = new NCommandProperties();
			m_Properties.Copy(m_Context.m_Properties);
			m_iRangeID = m_Context.m_iRangeID;
			m_sTooltip = m_Context.m_sTooltip;
			m_bEditorBrowsable = m_Context.m_bEditorBrowsable;

			m_NestedData = new NCommandContextData[m_Context.m_arrContexts.Count];
			for(int i = 0; i < m_NestedData.Length; i++)
			{
				m_NestedData[i] = (NCommandContextData)m_Context.m_arrContexts[i].GetSerializationData();
				m_NestedData[i].m_Owner = m_Owner;
				m_NestedData[i].SaveData();
			}
		}
		public override void LoadData()
		{
			if(m_Context == null || m_Properties == null)
				return;

			// The image list is not serialized; the context keeps the one it has.
			m_Properties.m_ImageList = m_Context.m_Properties.m_ImageList;
			m_Context.m_Properties.Copy(m_Properties);
			m_Context.m_iRangeID = m_iRangeID;
			m_Context.m_sTooltip = m_sTooltip;
			m_Context.m_bEditorBrowsable = m_bEditorBrowsable;

			if(m_NestedData == null)
				return;
			// Nested contexts that exist take their data; missing ones are created.
			for(int i = 0; i < m_NestedData.Length; i++)
			{
				NCommandContextData data = m_NestedData[i];
				data.m_Owner = m_Owner;
				if(i < m_Context.m_arrContexts.Count)
				{
					data.m_Context = m_Context.m_arrContexts[i];
					data.LoadData();
				}
				else
					m_Context.m_arrContexts.Add((NCommandContext)data.CreateObject());
			}
		}
		public override object CreateObject()
		{
			if(m_Type == null)
				return null;

			m_Context = (NCommandContext)Activator.CreateInstance(m_Type, true);
			LoadData();
			return m_Context;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the context the data is saved from and loaded into.
		/// </summary>
		public NCommandContext Context
		{
			get
			{
				return m_Context;
			}
			set
			{
				m_Context = value;
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal NCommandContext m_Context;
		internal NCommandProperties m_Properties;
		internal NCommandContextData[] m_NestedData;
		internal int m_iRangeID;
		internal string m_sTooltip;
		internal bool m_bEditorBrowsable;
		#endregion
	}
}
