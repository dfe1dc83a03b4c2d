using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents the contexts of a command manager or the nested contexts of a context.
	/// </summary>
	[Serializable]
	public class NCommandContextCollection : NCollectionBase
	{
		#region Constructors
		/// <summary>
		/// Constructs the collection; owner is the context holding it, or null for the command
		/// manager's top-level collection.
		/// </summary>
		public NCommandContextCollection(NCommandContext owner)
		{
			m_Owner = owner;
		}
		#endregion

		#region Events
		/// <summary>
		/// Fired after a context is inserted; the sender is the context.
		/// </summary>
		public event EventHandler AfterInsert;
		/// <summary>
		/// Fired after a context is removed; the sender is the context.
		/// </summary>
		public event EventHandler AfterRemove;
		#endregion

		#region Public methods
		public int Add(NCommandContext context)
		{
			return List.Add(context);
		}
		public void Remove(NCommandContext context)
		{
			if(List.Contains(context))
				List.Remove(context);
		}
		public bool Contains(NCommandContext context)
		{
			return List.Contains(context);
		}
		public int IndexOf(NCommandContext context)
		{
			return List.IndexOf(context);
		}
		#endregion

		#region Overrides
		protected override void OnInsertComplete(int index, object value)
		{
			NCommandContext context = (NCommandContext)value;
			context.m_ParentCollection = this;
			if(AfterInsert != null)
				AfterInsert(context, EventArgs.Empty);
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			NCommandContext context = (NCommandContext)value;
			if(context.m_ParentCollection == this)
				context.m_ParentCollection = null;
			if(AfterRemove != null)
				AfterRemove(context, EventArgs.Empty);
		}
		protected override void OnClear()
		{
			m_Cleared = InnerList.ToArray();
		}
		protected override void OnClearComplete()
		{
			object[] cleared = m_Cleared;
			m_Cleared = null;
			foreach(NCommandContext context in cleared)
				OnRemoveComplete(-1, context);
		}
		protected override void OnValidate(object value)
		{
			if(!(value is NCommandContext))
				throw new ArgumentException("Only NCommandContext objects can be added to an NCommandContextCollection.");
		}
		#endregion

		#region Properties
		public NCommandContext this[int index]
		{
			get
			{
				return (NCommandContext)List[index];
			}
		}
		/// <summary>
		/// Gets or sets the command manager that owns this (top-level) collection.
		/// </summary>
		public NCommandManager CommandManager
		{
			get
			{
				return m_CommandBarsManager;
			}
			set
			{
				m_CommandBarsManager = value;
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal NCommandContext m_Owner;
		[NonSerialized]
		internal NCommandManager m_CommandBarsManager;
		[NonSerialized]
		private object[] m_Cleared;
		#endregion
	}
}
