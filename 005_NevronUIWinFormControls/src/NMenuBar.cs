using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The main menu of a NCommandBarsManager: a docking toolbar of text commands that keeps a
	/// dock row of its own and wraps its commands over the row's length.
	/// </summary>
	[ToolboxItem(false)]
	public class NMenuBar : NDockingToolbar
	{
		#region Construction

		public NMenuBar(NCommandBarsManager manager) : base(manager)
		{
		}
		public NMenuBar()
		{
		}

		#endregion

		#region Overrides

		protected override void InitDefault()
		{
			base.InitDefault();
			m_CommandStyle = CommandStyle.Text;
			HasPendantCommand = false;
		}

		protected override NCommandRenderer CreateRendererCore()
		{
			return new NMenuBarRenderer(this);
		}

		/// <summary>
		/// A menu bar never shows the customize pendant.
		/// </summary>
		protected internal override bool CanHavePendant()
		{
			return false;
		}

		public override string ToString()
		{
			return Text.Length == 0 ? "Menu Bar" : Text;
		}

		#endregion
	}
}
