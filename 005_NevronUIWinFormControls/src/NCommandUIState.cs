using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The UI state (enabled, checked, visible, text) of a command, as queried before it is shown
	/// or after it is clicked. Handlers edit the values; Apply writes them back to the command.
	/// </summary>
	public struct NCommandUIState
	{
		#region Constructors
		public NCommandUIState(NCommand command)
		{
			m_Command = null;
			Context = null;
			Enabled = Checked = Visible = false;
			Text = null;
			m_bEnabled = m_bChecked = m_bVisible = false;
			m_sText = null;
			Command = command;
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Reloads the values from the command (when there is one).
		/// </summary>
		public void Reset()
		{
			if(m_Command == null)
				return;
			m_bEnabled = Enabled = m_Command.m_bEnabled;
			m_bChecked = Checked = m_Command.m_bChecked;
			m_bVisible = Visible = m_Command.m_VisualState.m_bVisible;
			m_sText = Text = m_Command.m_Properties.m_sText;
		}
		/// <summary>
		/// Copies the values of another state; the command and the context stay.
		/// </summary>
		public void Copy(NCommandUIState state)
		{
			Enabled = state.Enabled;
			Checked = state.Checked;
			Visible = state.Visible;
			Text = state.Text;
		}
		/// <summary>
		/// Writes the changed values to the command; Changed still tells that they differ from
		/// the values first read.
		/// </summary>
		public void Apply()
		{
			if(m_Command == null || !Changed)
				return;
			m_Command.SetEnabled(Enabled);
			m_Command.m_bChecked = Checked;
			m_Command.SetVisibility(Visible, false);
			m_Command.m_Properties.m_sText = Text == null ? "" : Text;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the command; setting it loads the command's values and context.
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
				Context = value != null ? value.m_Context : null;
				Reset();
			}
		}
		/// <summary>
		/// Gets whether a value differs from the one read from the command.
		/// </summary>
		public bool Changed
		{
			get
			{
				return Enabled != m_bEnabled || Checked != m_bChecked || Visible != m_bVisible || Text != m_sText;
			}
		}
		/// <summary>
		/// An empty state, with no command.
		/// </summary>
		public static NCommandUIState Empty
		{
			get
			{
				return new NCommandUIState(null);
			}
		}
		#endregion

		#region Fields
		public NCommandContext Context;
		public bool Enabled;
		public bool Checked;
		public bool Visible;
		public string Text;

		private NCommand m_Command;
		private bool m_bEnabled;
		private bool m_bChecked;
		private bool m_bVisible;
		private string m_sText;
		#endregion
	}
}
