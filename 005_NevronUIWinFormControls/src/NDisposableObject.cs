using System;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A class that is supposed to be disposed must be inherited from this class.
	/// </summary>	
	public abstract class NDisposableObject : IDisposable
	{
		#region Constructors
		public NDisposableObject()
		{
			m_bDisposing = false;
			m_bDisposed = false;
		}

		#endregion

		#region Destructor
		~NDisposableObject()
		{
			Dispose( false );
		}

		#endregion

		#region Implementation IDispose
		public void Dispose()
		{
			Dispose( true );

			GC.SuppressFinalize(this);
		}
		#endregion

		#region Disposable Hooks
		/// <summary>
		/// This function performs the actual disposing
		/// </summary>
		/// <param name="disposing">Indicates if we are disposing from a destructor or not</param>
		protected virtual void Dispose(bool disposing)
		{
			// Dispose calls made while PerformDispose is running, or after disposal, return here.
			// So an override that calls Dispose again does not recurse, and a second Dispose does
			// nothing.
			if (m_bDisposing || m_bDisposed)
				return;

			// PerformDispose runs only on an explicit Dispose. When called from the finalizer,
			// only the disposed flag is set.
			if (disposing)
			{
				m_bDisposing = true;

				PerformDispose();

				m_bDisposing = false;
			}

			m_bDisposed = true;
		}

		// This function performs the actual disposal, if needed
		protected virtual void PerformDispose()
		{}
		#endregion

		#region Properties
		[Browsable( false )]
		public virtual bool Disposing
		{
			get
			{
				return m_bDisposing;
			}
		}
		[Browsable( false )]
		public virtual bool Disposed
		{
			get
			{
				return m_bDisposed;
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		protected internal bool m_bDisposing;
		[NonSerialized]
		protected internal bool m_bDisposed;
		#endregion
	}
}
