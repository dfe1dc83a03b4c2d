using System;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The live visual state of a command: bounds, state, applied style and visibility.
	/// </summary>
	public class NCommandVisualState
	{
		#region Constructors
		public NCommandVisualState(NCommand command)
		{
			m_Command = command;
			m_State = CommandState.Default;
			m_Style = CommandStyle.Default;
			m_bVisible = true;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the bounds of the command in its parent's client coordinates.
		/// </summary>
		public Rectangle Bounds
		{
			get
			{
				return m_Bounds;
			}
		}
		/// <summary>
		/// Gets the current state of the command.
		/// </summary>
		public CommandState State
		{
			get
			{
				return m_State;
			}
		}
		/// <summary>
		/// Gets whether the command is currently visible.
		/// </summary>
		public bool Visible
		{
			get
			{
				return m_bVisible;
			}
		}
		#endregion

		#region Fields
		internal NCommand m_Command;
		internal Rectangle m_Bounds;
		internal CommandState m_State;
		internal CommandStyle m_Style;
		internal bool m_bVisible;
		internal bool m_bPressed;
		internal bool m_bPendant;
		/// <summary>
		/// True when the layout starts a new row (or column) with this command.
		/// </summary>
		internal bool m_bRowBreak;
		/// <summary>
		/// True while the command is hidden because it did not fit in its parent.
		/// </summary>
		internal bool m_bHiddenOverflow;
		/// <summary>
		/// Measured sizes of the text and of the shortcut text (menus).
		/// </summary>
		internal Size m_TextSize;
		internal Size m_ShortcutSize;
		#endregion
	}
}
