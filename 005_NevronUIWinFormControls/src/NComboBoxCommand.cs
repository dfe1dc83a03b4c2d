using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A command that hosts an NComboBox. Choosing an item executes the command, which passes the
	/// choice to its combo box context (when it has one).
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	public class NComboBoxCommand : NControlHostCommand
	{
		#region Constructors
		public NComboBoxCommand()
		{
			m_iPrefWidth = 120;
			m_iPrefHeight = 21;
			m_bCanFocus = true;
			NComboBox combo = new NComboBox();
			combo.SelectedIndexChanged += new EventHandler(OnComboSelectedIndexChanged);
			SetControl(combo);
		}
		#endregion

		#region Overrides
		public override object Clone()
		{
			NComboBoxCommand clone = new NComboBoxCommand();
			clone.m_Properties.Copy(m_Properties);
			clone.m_iPrefWidth = m_iPrefWidth;
			clone.m_iPrefHeight = m_iPrefHeight;
			clone.HostedControl.InitFromCombo(HostedControl);
			if(m_Context != null)
				m_Context.AddCommand(clone);
			return clone;
		}
		internal override void OnKeyDown(Keys key)
		{
			base.OnKeyDown(key);
			if(key == Keys.Down)
				HostedControl.EnterLoop();
		}
		#endregion

		#region Implementation
		private void OnComboSelectedIndexChanged(object sender, EventArgs e)
		{
			if(!m_bUpdating)
				PerformClick();
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the hosted combo box.
		/// </summary>
		[Browsable(false)]
		public NComboBox HostedControl
		{
			get
			{
				return (NComboBox)m_Control;
			}
		}
		/// <summary>
		/// Gets or sets the text of the hosted combo box, without executing the command.
		/// </summary>
		[Browsable(false)]
		public override string ControlText
		{
			get
			{
				return HostedControl.Text;
			}
			set
			{
				m_bUpdating = true;
				try
				{
					HostedControl.Text = value;
				}
				finally
				{
					m_bUpdating = false;
				}
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal bool m_bUpdating;
		#endregion
	}
}
