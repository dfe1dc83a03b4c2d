using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Serialization data of an object that belongs to a command bars manager; the manager
	/// resolves image lists and contexts while saving and loading.
	/// </summary>
	[Serializable]
	public abstract class NCommandBarsData : NSerializationData
	{
		#region Properties
		/// <summary>
		/// Gets or sets the manager the data is saved from and loaded into.
		/// </summary>
		public NCommandBarsManager Manager
		{
			get
			{
				return m_Owner;
			}
			set
			{
				m_Owner = value;
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal NCommandBarsManager m_Owner;
		#endregion
	}
}
