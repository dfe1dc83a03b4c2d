using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base of the part's collections: a CollectionBase that can suspend its owner's updates and
	/// dispose the items it holds.
	/// </summary>
	[Serializable]
	public abstract class NCollectionBase : CollectionBase, IDisposable
	{
		#region Suspend/Resume
		/// <summary>
		/// Suspends the owner's updates until the matching Resume.
		/// </summary>
		public virtual void Suspend()
		{
			m_SuspendCount++;
		}
		/// <summary>
		/// Ends one Suspend; derived collections update their owner when update is true and the
		/// count is back to zero.
		/// </summary>
		public virtual void Resume(bool update)
		{
			if (m_SuspendCount > 0)
				m_SuspendCount--;
		}
		#endregion

		#region Dispose
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		protected virtual void Dispose(bool disposing)
		{
			if (m_bDisposed)
				return;

			m_bDisposed = true;
			if (disposing)
				PerformDispose();
		}
		/// <summary>
		/// Disposes the items; derived collections may dispose more.
		/// </summary>
		protected virtual void PerformDispose()
		{
			DisposeChildren();
		}
		/// <summary>
		/// Disposes each disposable item and clears the collection.
		/// </summary>
		protected void DisposeChildren()
		{
			foreach (object item in InnerList.ToArray())
			{
				IDisposable disposable = item as IDisposable;
				if (disposable != null)
					disposable.Dispose();
			}
			InnerList.Clear();
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal int m_SuspendCount;
		[NonSerialized]
		internal bool m_bDisposed;
		#endregion
	}

	/// <summary>
	/// A collection of one item type that tells of each item inserted and removed, a clear included.
	/// </summary>
	[Serializable]
	public abstract class NNotifyingCollection : NCollectionBase
	{
		protected NNotifyingCollection(Type itemType)
		{
			m_ItemType = itemType;
		}

		#region Events
		/// <summary>
		/// Fired after an item is inserted; the sender is the item.
		/// </summary>
		public event EventHandler AfterInsert;
		/// <summary>
		/// Fired after an item is removed; the sender is the item.
		/// </summary>
		public event EventHandler AfterRemove;
		#endregion

		#region Overrides
		protected override void OnInsertComplete(int index, object value)
		{
			if(AfterInsert != null)
				AfterInsert(value, EventArgs.Empty);
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			if(AfterRemove != null)
				AfterRemove(value, EventArgs.Empty);
		}
		protected override void OnClear()
		{
			m_Cleared = InnerList.ToArray();
		}
		protected override void OnClearComplete()
		{
			object[] cleared = m_Cleared;
			m_Cleared = null;
			foreach(object item in cleared)
				OnRemoveComplete(-1, item);
		}
		protected override void OnValidate(object value)
		{
			if(!m_ItemType.IsInstanceOfType(value))
				throw new ArgumentException("Only " + m_ItemType.Name + " objects can be added to an " + GetType().Name + ".");
		}
		#endregion

		#region Fields
		private Type m_ItemType;
		[NonSerialized]
		private object[] m_Cleared;
		#endregion
	}
}
