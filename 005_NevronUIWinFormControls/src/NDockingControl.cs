using System.Drawing;
using System.Windows.Forms;
using System.Security.Permissions;

namespace Nevron.UI.WinForm.Controls
{
	#region Enumerations
	#endregion
	#region Docking Control Interfaces

	/// <summary>
	/// An interface implemented by controls that can be docked.
	/// </summary>
	public interface INDockingControl
	{
		/// <summary>
		/// Per-side flags apply together with CanDock and CanFloat.
		/// </summary>
		bool CanFloat			{get;set;}
		bool CanDock			{get;set;}
		bool CanDockLeft		{get;set;}
		bool CanDockRight		{get;set;}
		bool CanDockTop			{get;set;}
		bool CanDockBottom		{get;set;}
	}
	#endregion

	#region Dock Interface

	/// <summary>
	/// An Interface for controls that serves as docking strips.
	/// </summary>
	public interface INControlDock
	{
		/// <summary>
		/// The area where a dragged control can be dropped onto this dock.
		/// </summary>
		Rectangle HotArea		{get;}
		/// <summary>
		/// The amount by which the hot area is grown when testing whether a drop falls inside it.
		/// </summary>
		int	HotAreaInflate		{get;}

		/// <summary>
		/// Lets the dock refuse a control before a dock attempt is made.
		/// </summary>
		bool CanAcceptControl(INDockingControl dockingControl);

		/// <summary>
		/// Returns whether the control was docked.
		/// </summary>
		bool PerformDock(INDockingControl control);

		/// <summary>
		/// Returns whether the control was undocked.
		/// </summary>
		bool PerformUndock(INDockingControl control);
	}
	#endregion

	#region Docking Line Interface
	#endregion
}
