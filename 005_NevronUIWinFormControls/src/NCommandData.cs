using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Serialization data of a command: its type, properties, state, the id of its context and
	/// the data of its child commands.
	/// </summary>
	[Serializable]
	public class NCommandData : NCommandBarsData
	{
		#region Constructors
		public NCommandData()
		{
			m_NestedData = new ArrayList();
			m_iContextID = -1;
		}
		#endregion

		#region Overrides
		public override void SaveData()
		{
			if(m_Command == null)
				return;

			m_Type = m_Command.GetType();
			m_Properties = new NCommandProperties();
			m_Properties.Copy(m_Command.m_Properties);
			m_bEnabled = m_Command.m_bEnabled;
			m_bChecked = m_Command.m_bChecked;
			m_bVisible = m_Command.m_VisualState.m_bVisible;
			m_iContextID = m_Command.m_Context != null ? m_Command.m_Context.m_Properties.m_iID : -1;
			SaveNestedCommandsData();
		}
		public override void LoadData()
		{
			if(m_Command == null || m_Properties == null)
				return;

			// The image list is not serialized; the command keeps the one it has.
			m_Properties.m_ImageList = m_Command.m_Properties.m_ImageList;
			m_Command.m_Properties.Copy(m_Properties);
			m_Command.SetEnabled(m_bEnabled);
			m_Command.m_bChecked = m_bChecked;
			m_Command.SetVisibility(m_bVisible, false);

			if(m_iContextID != -1 && m_Owner != null && m_Owner.m_CommandManager != null)
			{
				NCommandContext context = m_Owner.m_CommandManager.GetContext(m_iContextID);
				if(context != null)
					context.AddCommand(m_Command);
			}
			LoadNestedCommandsData();
		}
		public override object CreateObject()
		{
			if(m_Type == null)
				return null;

			m_Command = (NCommand)Activator.CreateInstance(m_Type, true);
			LoadData();
			return m_Command;
		}
		#endregion

		#region Protected overridables
		/// <summary>
		/// Saves the data of the child commands.
		/// </summary>
		protected virtual void SaveNestedCommandsData()
		{
			m_NestedData.Clear();
			foreach(NCommand child in m_Command.m_Commands)
			{
				NCommandData data = child.GetSerializationData() as NCommandData;
				if(data == null)
					continue;
				data.m_Owner = m_Owner;
				data.SaveData();
				m_NestedData.Add(data);
			}
		}
		/// <summary>
		/// Creates the child commands from their data and appends them.
		/// </summary>
		protected virtual void LoadNestedCommandsData()
		{
			foreach(NCommandData data in m_NestedData)
			{
				data.m_Owner = m_Owner;
				NCommand child = data.CreateObject() as NCommand;
				if(child != null)
					m_Command.m_Commands.Add(child);
			}
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the command the data is saved from and loaded into.
		/// </summary>
		public NCommand Command
		{
			get
			{
				return m_Command;
			}
			set
			{
				m_Command = value;
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal NCommand m_Command;
		internal NCommandProperties m_Properties;
		internal ArrayList m_NestedData;
		internal int m_iContextID;
		internal bool m_bEnabled;
		internal bool m_bChecked;
		internal bool m_bVisible;
		#endregion
	}
}
