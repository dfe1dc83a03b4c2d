using System;

namespace Nevron.UI.WinForm.Controls
{
	#region Align
	/// <summary>
	/// Describes the supported alignments.
	/// </summary>
	public enum Align
	{
		/// <summary>
		/// To the left.
		/// </summary>
		Left,
		/// <summary>
		/// To the right.
		/// </summary>
		Right,
		/// <summary>
		/// Top.
		/// </summary>
		Top,
		/// <summary>
		/// Bottom.
		/// </summary>
		Bottom,
		/// <summary>
		/// Default alignment.
		/// </summary>
		Default
	}
	#endregion

	#region DrawMode
	/// <summary>
	/// Normal is 0, so an uninitialized value means not inverted.
	/// </summary>
	internal enum InversionMode
	{
		Normal		= 0,
		Inverted	= 1
	}
	#endregion

	#region DropDownBehaviour
	/// <summary>
	/// Defines a way to force the drop down mode of a drop down button.
	/// </summary>
	public enum DropDownBehaviour
	{
		/// <summary>
		/// Default Nevron .NET uses to determine if to drop down the window.
		/// </summary>
		Default,
		/// <summary>
		/// The dropdown window is shown anyway.
		/// </summary>
		AlwaysDropDown,
		/// <summary>
		/// The dropdown window is never shown.
		/// </summary>
		NeverDropDown
	}

	/// <summary>
	/// Defines when an arrow is shown.
	/// </summary>
	public enum ShowArrowStyle
	{
		/// <summary>
		/// Default is 0, the value a field of this type holds before it is set.
		/// </summary>
		Default	= 0,
		Never	= 1,
		Always	= 2
	}
	#endregion

	#region SeperatorStyle
	/// <summary>
	/// Defines the way a <see cref="NSeparator"/> is rendered.
	/// </summary>
	public enum SeparatorStyle
	{
		/// <summary>
		/// A space is drawn for the separator.
		/// </summary>
		Space,
		/// <summary>
		/// A line is drawn for the separator.
		/// </summary>
		Line
	}
	#endregion

	#region Command State & Style
	/// <summary>
	/// Describes the styles that can be applied to <see cref="NCommand"/>.
	/// </summary>
	public enum CommandStyle
	{
		/// <summary>
		/// The command is rendered according to it's palette
		/// </summary>
		Default,
		/// <summary>
		/// The button is rendered as image only.
		/// </summary>
		Image,
		/// <summary>
		/// The button is rendered as text only.
		/// </summary>
		Text,
		/// <summary>
		/// The button is rendered with image on the left and text.
		/// </summary>
		ImageAndText,
	}
	/// <summary>
	/// Describes the states the command button can be in.
	/// </summary>
	public enum CommandState
	{
		/// <summary>
		/// The command button is in a default state.
		/// </summary>
		Default = 0,
		/// <summary>
		/// The command has been pressed.
		/// </summary>
		Pushed,
		/// <summary>
		/// The command is hovered.
		/// </summary>
		Hovered,
		/// <summary>
		/// The command is dropped down,  a drop down window is shown.
		/// </summary>
		DroppedDown
	}
	/// <summary>
	/// Standard edit commands, numbered 0 to 6 in sequence.
	/// </summary>
	internal enum CommandID
	{
		Cut			= 0,
		Copy		= 1,
		Paste		= 2,
		Delete		= 3,
		Undo		= 4,
		Redo		= 5,
		SelectAll	= 6
	}
	#endregion

	#region ContextType
	/// <summary>
	/// Determines the type of context that is created by the NContextItem
	/// </summary>
	public enum ContextType
	{
		/// <summary>
		/// Show a simple context.
		/// </summary>
		Simple,
		/// <summary>
		/// Show a context suitable for a combo box.
		/// </summary>
		ComboBox,
		/// <summary>
		/// Show a context suitable for a list box.
		/// </summary>
		ListBox
	}
	#endregion

	#region DataGridDateTimeFormat
	/// <summary>
	/// Describes the different datetime formats that can be used to format the datetime in a <see cref="NDataGridColumn"/>.
	/// </summary>
	public enum DataGridDateTimeFormat
	{
		/// <summary>
		/// Formats the datetime according to a custom supplied Format string.
		/// </summary>
		CustomDateTime,
		/// <summary>
		/// Formats the datetime using the Short Date format.
		/// </summary>
		Date,
		/// <summary>
		/// Formats the datetime using the Long Date format.
		/// </summary>
		LongDate,
		/// <summary>
		/// Formats the datetime using the Long Time format.
		/// </summary>
		Time,
		/// <summary>
		/// Formats the datetime using the Default Date And Time format.
		/// </summary>
		DateTime
	}
	#endregion
	
	#region Ribbon Commands
	/// <summary>
	/// Describes the state of a band.
	/// </summary>
	public enum BandState
	{
		/// <summary>
		/// Collapsed is 0, so a band whose state is never set counts as collapsed.
		/// </summary>
		Collapsed	= 0,
		Expanded	= 1,
		/// <summary>
		/// A frozen band accepts no child controls at design time.
		/// </summary>
		Frozen		= 2
	}
	#endregion 

	#region Command Collection
	/// <summary>
	/// Interface implemented by objects that hold a collection of commands.
	/// </summary>
	public interface INCommandCollection
	{
		/// <summary>
		/// Read-only: the collection object itself cannot be replaced through this interface,
		/// though its contents may still change.
		/// </summary>
		NCommandCollection Commands
		{
			get;
		}
	}
	#endregion

	#region Drawing Logic
	/// <summary>
	/// Hidden from the editor and from IntelliSense through EditorBrowsable(Never).
	/// </summary>
	[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
	public enum Visibility
	{
		Visible					= 0,
		Hidden				    = 1
	}

	/// <summary>
	/// Describes how much to update: nothing, everything, or only the bounds.
	/// </summary>
	[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
	public enum UpdateScope
	{
		None	= 0,
		Total	= 1,
		Bounds	= 2
	}

	/// <summary>
	/// None is 0, meaning no visibility change is requested.
	/// </summary>
	internal enum VisibilityAction
	{
		None	= 0,
		Hide	= 1,
		Show	= 2
	}
	#endregion

	#region CommandBar
	/// <summary>
	/// Describes how child items of a command bar will be layed out.
	/// </summary>
	public enum CommandLayout
	{
		/// <summary>
		/// Sequential values 0 to 4; one layout applies at a time.
		/// </summary>
		HorizontalSingleRow		= 0,
		HorizontalWrapping		= 1,
		VerticalMaxWidth		= 2,
		VerticalSingleColumn	= 3,
		VerticalWrapping		= 4
	}
	#endregion

	#region ScrollBar
	/// <summary>
	/// Each area has a hover value and a pressed value; the pressed value is always one higher.
	/// None is 10, outside both ranges.
	/// </summary>
	[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
	public enum ScrollBarHitTest
	{
		TopLeft					= 0,
		TopLeftPressed			= 1,
		BottomRight				= 2,
		BottomRightPressed		= 3,
		Thumb					= 4,
		ThumbPressed			= 5,
		BeforeThumb				= 6,
		BeforeThumbPressed		= 7,
		AfterThumb				= 8,
		AfterThumbPressed		= 9,
		None					= 10
	}
	#endregion

	#region ProgressBar
	/// <summary>
	/// Describes the styles of a progress bar.
	/// </summary>
	public enum ProgressBarStyle
	{
		/// <summary>
		/// Solid is 0, the value before one is chosen.
		/// </summary>
		Solid		= 0,
		Gradient	= 1
	}
	#endregion
}
