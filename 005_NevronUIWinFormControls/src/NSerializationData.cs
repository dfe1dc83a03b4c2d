using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base of the serializable snapshots the part's objects give through
	/// INSerializable.GetSerializationData: SaveData takes the state from the live object,
	/// LoadData puts it back, CreateObject builds a new object of the saved type from it.
	/// </summary>
	[Serializable]
	public abstract class NSerializationData
	{
		#region Overridables
		/// <summary>
		/// Takes the state of the live object.
		/// </summary>
		public abstract void SaveData();
		/// <summary>
		/// Applies the saved state to the live object.
		/// </summary>
		public abstract void LoadData();
		/// <summary>
		/// Creates an object of the saved type and applies the saved state to it.
		/// </summary>
		public abstract object CreateObject();
		#endregion

		#region Fields
		/// <summary>
		/// The runtime type of the saved object.
		/// </summary>
		internal Type m_Type;
		#endregion
	}
}
