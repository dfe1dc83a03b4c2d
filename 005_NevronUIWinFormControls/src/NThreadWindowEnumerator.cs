/*
 * Collects the top-level windows of the thread given by NUIManager.ThreadID. Each enumeration
 * clears the shared handle list, and the Win32 call invokes EnumerateThreadWindows once per window
 * to append its handle. GetThreadControls then maps those handles to WinForms controls.
 */
using System;
using System.Collections;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NThreadWindowEnumerator

	/// <summary>
	/// Class that enumerates the windows of the UI thread
	/// </summary>
	internal class NThreadWindowEnumerator
	{
		#region Internal Construction
		internal NThreadWindowEnumerator()
		{
			m_WindowHandles = new ArrayList();

			m_EnumCallBack = new EnumThreadWindowsCallback(EnumerateThreadWindows);
		}
		#endregion Construction

		#region Methods

		#region Private Methods
		internal bool EnumerateThreadWindows(IntPtr hWnd, IntPtr lParam)
		{
			m_WindowHandles.Add(hWnd);
			// Returning true lets the enumeration continue, so every window of the thread is
			// collected.
			return true;
		}
		#endregion

		#region Internal Methods
		internal void EnumerateWindows()
		{
			m_WindowHandles.Clear();

			NUser32.EnumThreadWindows
			(
				NUIManager.ThreadID, 
				m_EnumCallBack,
				IntPtr.Zero
			);
		}

		internal ArrayList GetThreadControls()
		{
			// Clearing first keeps handles from an earlier enumeration out of this result.
			m_WindowHandles.Clear();
			
			NUser32.EnumThreadWindows
			(
				NUIManager.ThreadID,
				m_EnumCallBack,
				IntPtr.Zero
			);

			ArrayList array = new ArrayList();
			int count = m_WindowHandles.Count;
			for(int i = 0; i < count; i++)
			{
				System.Windows.Forms.Control toAdd = System.Windows.Forms.Control.FromHandle((IntPtr)m_WindowHandles[i]);
				// Handles that FromHandle cannot map to a control return null and are skipped.
				if(toAdd != null)
					array.Add(toAdd);
			}
			return array;
		}
		#endregion

		#endregion

		#region Fields
		internal ArrayList m_WindowHandles;
		#endregion

		#region Delegates
		internal EnumThreadWindowsCallback m_EnumCallBack;
		#endregion

	}
	#endregion
}
