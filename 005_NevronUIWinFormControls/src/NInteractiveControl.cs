using System.Windows.Forms;
using System.Security.Permissions;
using System.ComponentModel;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base class for an interactive NControl.
	/// </summary>
	public abstract class NInteractiveControl : NControlBase, INInteractiveControl
	{
		internal InteractiveState	m_State;
		/// <summary>
		/// Constructor.
		/// </summary>
		public NInteractiveControl() : base()
		{
		}
		#region Properties
		/// <summary>
		/// Gets/Sets the current state of the control.
		/// </summary>
		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public InteractiveState State
		{
			get
			{
				return m_State;
			}
			set
			{
				// Setting the same state again does not call SetState, so overrides run only on a
				// real change.
				if(value == m_State) return;
  
				SetState(value);
			}
		}
		#endregion
		#region Methods
		/// <summary>
		/// Called when the state is changed.
		/// </summary>
		/// <param name="state"></param>
		protected internal virtual void SetState(InteractiveState state)
		{
			m_State = state;
		}
		#endregion
	}
}
