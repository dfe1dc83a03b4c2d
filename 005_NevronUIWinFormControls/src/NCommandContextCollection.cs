using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents the contexts of a command manager or the nested contexts of a context.
	/// </summary>
	[Serializable]
	public class NCommandContextCollection : NNotifyingCollection
	{
		#region Constructors
		/// <summary>
		/// Constructs the collection; owner is the context holding it, or null for the command
		/// manager's top-level collection.
		/// </summary>
		public NCommandContextCollection(NCommandContext owner) : base(typeof(NCommandContext))
		{
			m_Owner = owner;
		}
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
			((NCommandContext)value).m_ParentCollection = this;
			base.OnInsertComplete(index, value);
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			NCommandContext context = (NCommandContext)value;
			if(context.m_ParentCollection == this)
				context.m_ParentCollection = null;
			base.OnRemoveComplete(index, value);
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
		#endregion
	}
}
