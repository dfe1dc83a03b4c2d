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
}
