/*
 * Event handler delegate types for the controls in this namespace; each takes the object raising
 * the event and a matching arguments object and returns nothing, so a subscriber must match the
 * exact argument type.
 */
namespace Nevron.UI.WinForm.Controls
{
	public delegate void BandEventHandler(object sender, NBandEventArgs args);
	/// <summary>
	/// This differs from BandEventHandler only in its arguments type, NBandCancelEventArgs, so the
	/// two are not interchangeable when subscribing.
	/// </summary>
	public delegate void BandExpandingEventHandler(object sender, NBandCancelEventArgs args);
	public delegate void CommandCancelEventHandler(object sender, CommandCancelEventArgs e);
	public delegate void CommandContextCancelEventHandler(object sender, CommandContextCancelEventArgs e);
	public delegate void CommandContextEventHandler(object sender, CommandContextEventArgs e);
	public delegate void CommandEventHandler(object sender, CommandEventArgs e);
	/// <summary>
	/// The changed and changing property handlers take different argument types.
	/// </summary>
	public delegate void CommandPropertyChangedEventHandler(object sender, CommandPropertyChangedEventArgs e);
	public delegate void CommandPropertyChangingEventHandler(object sender, CommandPropertyChangingEventArgs e);
	public delegate void DrawCommandEventHandler(object sender, DrawCommandEventArgs e);
	public delegate void MeasureCommandEventHandler(object sender, MeasureCommandEventArgs e);
	public delegate void NListBoxItemCheckedEventHandler(object sender, NListBoxItemCheckEventArgs e);
	public delegate void PropertyChangingEventHandler(object sender, PropertyChangingEventArgs e);
	public delegate void QueryCommandUIStateEventHandler(object sender, QueryCommandUIStateEventArgs e);
	public delegate void ScrollBarEventHandler(object sender, ScrollBarEventArgs e);
}
