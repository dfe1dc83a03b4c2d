using System;
using System.ComponentModel;
using System.Drawing.Design;

namespace Nevron.UI.WinForm.Controls
{
	#region OptionButtonMode
	/// <summary>
	/// Option button mode defines that behaviour of the option selection.
	/// </summary>
	public enum OptionButtonMode 
	{
		/// <summary>
		/// The options are shown is a control and the user can switch between them.
		/// </summary>
		Modal = 0,

		/// <summary>
		/// The options are shown in a drop down window from which the user can make a selection.
		/// </summary>
		DropDown = 1
	} 
	#endregion

	#region Border Styles
	/// <summary>
	/// Specifies 3D Borders.
	/// </summary>
	public enum BorderStyle3D
	{	
		/// <summary>
		/// No border style.
		/// </summary>
		Default				= 0,
		/// <summary>
		/// No border.
		/// </summary>
		None = 1,
		/// <summary>
		/// Flat border.
		/// </summary>
		Flat = 2,
		/// <summary>
		/// Raised 3d border.
		/// </summary>
		Raised = 3,
		/// <summary>
		/// Raised inner 3D border.
		/// </summary>
		RaisedInner = 4,
		/// <summary>
		/// Raised outer 3d border.
		/// </summary>
		RaisedOuter = 5,
		/// <summary>
		/// Sunken 3d border.
		/// </summary>
		Sunken = 6,
		/// <summary>
		/// Sunken inner 3d border.
		/// </summary>
		SunkenInner = 7,
		/// <summary>
		/// Sunken outer 3d border.
		/// </summary>
		SunkenOuter = 8,
		/// <summary>
		/// Etched 3d border.
		/// </summary>
		Etched = 9,
		/// <summary>
		/// Bump 3d border.
		/// </summary>
		Bump = 10,
		/// <summary>
		/// Raised frame 3d border.
		/// </summary>
		RaisedFrame = 11,
		/// <summary>
		/// Soft raised border: one ring in the given colours, border colour on the top and left.
		/// </summary>
		SoftRaisedOuter = 12,
		/// <summary>
		/// Soft bump: a soft raised ring with a soft sunken ring inside.
		/// </summary>
		SoftBumpUp = 13
	}

	/// <summary>
	/// Specifies the sides of a border.
	/// </summary>
	public enum BorderPart
	{
		/// <summary>
		/// These are bit flags: All equals Left | Right | Top | Bottom (1+2+4+8 = 15), so sides can
		/// be combined and tested with bitwise AND.
		/// </summary>
		None	= 0,
		Left	= 1,
		Right	= 2,
		Top		= 4,
		Bottom	= 8,
		All		= 15
	}
	#endregion

	#region Direction
	/// <summary>
	/// Represents a direction.
	/// </summary>
	public enum Direction
	{
		/// <summary>
		/// No direction.
		/// </summary>
		None    = 1,
		/// <summary>
		/// To the left.
		/// </summary>
		Left    = 2,
		/// <summary>
		/// To the right.
		/// </summary>
		Right   = 4,
		/// <summary>
		/// Top.
		/// </summary>
		Top     = 8,
		/// <summary>
		/// Bottom.
		/// </summary>
		Bottom  = 16
	}
	#endregion

	#region Animation
	/// <summary>
	/// Represents menu animations.
	/// </summary>
	public enum MenuAnimation
	{
		/// <summary>
		/// No animation.
		/// </summary>
		None = 0,
		/// <summary>
		/// Fade animation.
		/// </summary>
		Fade = 1,
		/// <summary>
		/// Slide menu.
		/// </summary>
		Slide = 2,
		/// <summary>
		/// A scroll animation.
		/// </summary>
		Scroll = 3,
		/// <summary>
		/// An unfold animation.
		/// </summary>
		Unfold = 4
	}
	#endregion

	#region Shortcut
	/// <summary>
	/// Interface implemented by objects that provide a shortcut.
	/// </summary>
	public interface INShortcutProvider
	{
		/// <summary>
		/// The shortcut is settable, while the description is read-only for callers.
		/// </summary>
		NShortcut Shortcut
		{
			get;
			set;
		}
		string Description
		{
			get;
		}
	}
	#endregion

	#region Style
	/// <summary>
	/// Represents a 3d style.
	/// </summary>
	public enum Style3D
	{
		/// <summary>
		/// Flat style button.
		/// </summary>
		Flat,
		/// <summary>
		/// 3D light style.
		/// </summary>
		Light3D
	}
	#endregion
	
	#region HookFlags
	/// <summary>
	/// These are powers of two, so they can be combined. Unlike a usual flag set, None is 1 rather
	/// than 0.
	/// </summary>
	internal enum HookFlags : int
	{
		None			= 1,
		Message			= 2,
		WndProc			= 4,
		Mouse			= 8,
		LowMouse		= 16,
		Shell			= 32,
		Keyboard		= 64
	}
	#endregion

	#region Background Type
	/// <summary>
	/// Describes the background types used for a given control.
	/// </summary>
	public enum BackgroundType
	{
		/// <summary>
		/// The control is drawing with some solid color.
		/// </summary>
		SolidColor = 0,
		/// <summary>
		/// The control is drawing using the underlying theme.
		/// </summary>
		ControlSpecific = 1,
		/// <summary>
		/// The parent control background is transparent.
		/// </summary>
		Transparent = 2
	}
	#endregion

	#region CheckBox Style
	/// <summary>
	/// Describes the styles that can be applied to <see cref="NCheckBox"/>
	/// </summary>
	public enum CheckStyle
	{
		/// <summary>
		/// The check box is drawing the standard check box.
		/// </summary>
		Standard,
		/// <summary>
		/// The check box is drawing radio buttons.
		/// </summary>
		Radio,
	}
	#endregion

	#region GroupBoxStyle
	/// <summary>
	/// Describes the behaviour and appearance of a NGroupBox control.
	/// </summary>
	public enum GroupBoxStyle
	{
		/// <summary>
		/// The control behaves and looks just as a normal .NET GroupBox Control.
		/// </summary>
		Default,
		/// <summary>
		/// The caption is at the left of the line.
		/// </summary>
		LineAtTop
	}
	#endregion
		
	#region NGripper

	/// <summary>
	///  Describes the styles of the gripper
	/// </summary>
	public enum GripperStyle
	{
		/// <summary>
		/// Determine the graphical style based on the palette
		/// </summary>
		Automatic,
		/// <summary>
		/// Draw the gripper using Dots.
		/// </summary>
		Dots,
		/// <summary>
		/// Draw the gripper using raised Dots.
		/// </summary>
		DotsRaised,
		/// <summary>
		/// Draw the gripper using sunken Dots.
		/// </summary>
		DotsSunken,
		/// <summary>
		/// Draw the gripper using lines.
		/// </summary>
		Lines,
		/// <summary>
		/// Draw the gripper using raised lines.
		/// </summary>
		LinesRaised,
		/// <summary>
		/// Draw the gripper using sunken lines.
		/// </summary>
		LinesSunken		
	}
	
	/// <summary>
	/// Describes the visibility of the gripper
	/// </summary>
	public enum GripperVisibility
	{
		/// <summary>
		/// Determines the visibility based on the palette
		/// </summary>
		Automatic,
		/// <summary>
		/// Show the gripper.
		/// </summary>
		Show,
		/// <summary>
		/// Hide the gripper.
		/// </summary>
		Hide
	}
	#endregion
	
	#region Interfaces
	/// <summary>
	/// Interface for all controls that need to notify for interactive state change.
	/// </summary>
	public interface INInteractiveControl
	{
		/// <summary>
		/// Gets or sets the interactive state of the control.
		/// </summary>
		InteractiveState State 
		{
			// Both get and set are required, so an external component can drive the state as well
			// as read it.
			get;
			set;
		}
	}	
	/// <summary>
	/// Describes the state of a given item.
	/// </summary>
	public enum InteractiveState
	{
		/// <summary>
		/// Default state.
		/// </summary>
		Default,
		/// <summary>
		/// The mouse is over the item.
		/// </summary>
		Hovered,
		/// <summary>
		/// The item is pressed.
		/// </summary>
		Pressed
	}

	/// <summary>
	/// Interface implemented by objects that belong to a command bars manager.
	/// </summary>
	public interface INCommandBarsObject
	{
		/// <summary>
		/// Read-only; the manager is exposed but cannot be assigned through this interface.
		/// </summary>
		NCommandBarsManager Manager
		{
			get;
		}
	}

	/// <summary>
	/// Interface implemented by objects that provide an image list.
	/// </summary>
	public interface INImageListProvider
	{
		System.Windows.Forms.ImageList ImageList
		{
			get;
			set;
		}
	}

	/// <summary>
	/// Interface implemented by objects that have a padding.
	/// </summary>
	public interface INPaddable
	{
		/// <summary>
		/// OnPaddingChanged is declared separately from the setter. Implementers decide when to
		/// call it after Padding changes.
		/// </summary>
		NPadding Padding
		{
			get;
			set;
		}
		void OnPaddingChanged();
	}

	/// <summary>
	/// Interface implemented by objects that provide serialization data.
	/// </summary>
	public interface INSerializable
	{
		/// <summary>
		/// Returns the data an object exposes for serialization.
		/// </summary>
		NSerializationData GetSerializationData();
	}

	/// <summary>
	/// Interface implemented by objects whose updates can be suspended.
	/// </summary>
	public interface INSuspendable
	{
		/// <summary>
		/// Suspend and Resume are meant to be paired. The bool passed to Resume chooses whether an
		/// update follows.
		/// </summary>
		void Suspend();
		void Resume(bool update);
		bool IsSuspended
		{
			get;
		}
	}

	/// <summary>
	/// Interface implemented by objects that can be updated from another object.
	/// </summary>
	public interface INUpdateable
	{
		/// <summary>
		/// Takes an untyped source object, so each implementer decides which source types it
		/// accepts.
		/// </summary>
		void UpdateFrom(object from);
	}
	#endregion

	#region Property Page
	/// <summary>
	/// Interface implemented by objects that provide a property page.
	/// </summary>
	public interface INPropertyPageProvider
	{
		/// <summary>
		/// Read-only page provided by the object.
		/// </summary>
		NPropertyPage PropertyPage
		{
			get;
		}
	}
	#endregion
	
	#region ImageDrawMode
	/// <summary>
	/// Describes how the image should be drawn.
	/// </summary>
	public enum ImageDrawMode
	{
		/// <summary>
		/// Draws the image in it's original size without stretching it.
		/// </summary>
		Normal,
		/// <summary>
		/// Draws the image streched to the given bounding rectangle.
		/// </summary>
		Stretch,
		/// <summary>
		/// Draws the source image tiled accoarding the bounding rectangle boundaries.
		/// </summary>
		Tile
	}
	#endregion
	
	#region ColorChangeStyle
	/// <summary>
	/// Specified when the <see cref="NColorItem.ColorChange"/> should be called.
	/// </summary>
	public enum ColorChangeStyle
	{
		/// <summary>
		/// Specifies to call the event when the selected color is changed in the color drop down window or picker.
		/// </summary>
		OnSelectionChanged,
		/// <summary>
		/// Specifies to call the event when the MouseUp event occures in the color drop down window.
		/// </summary>
		OnMouseUp
	}
	#endregion

	#region Tab Button Style
	/// <summary>
	/// Describes the styles that can be applied to a tab strip (<see cref="NTabStrip"/>).
	/// </summary>
	public enum TabStyle
	{
		/// <summary>
		/// The tab is displayed in the standard mode.
		/// </summary>
		Standard = 0,
		/// <summary>
		/// The tab is drawn for use with a document and some tabs displaying close buttons. 
		/// </summary>
		MultiDocument = 1,
		/// <summary>
		/// Tabs drawn as buttons.
		/// </summary>
		Buttons = 2
	}
	/// <summary>
	/// Describes the text visibility of the tabs displayed on <see cref="NTabStrip"/>.
	/// </summary>
	public enum TabTextVisibility
	{
		/// <summary>
		/// The text is shown for all tabs.		   
		/// </summary>
		All = 0,
		/// <summary>
		/// The text is shown only for the selected tab.
		/// </summary>
		SelectedOnly = 1
	}
	/// <summary>
	/// Describes how tabs are fitted in the <see cref="NTabStrip"/> control.
	/// </summary>
	public enum TabFitMode
	{
		/// <summary>
		/// Default style, tabs are aligned one after another.
		/// </summary>
		None		=	0,
		/// <summary>
		/// If the tabs cannot fit in the tab strip bounds they get shrinked.
		/// </summary>
		Shrink		=	1,
		/// <summary>
		/// If the tabs cannot fit in the tab strip bounds they are displayed in multiline tabs.
		/// </summary>
		Multiline	=	2
	}
	/// <summary>
	/// Describes the alignment of the tabs.
	/// </summary>
	public enum TabAlign
	{
		/// <summary>
		/// Values 0 to 3 are sequential, not flags; only one alignment applies at a time.
		/// </summary>
		Top		= 0,
		Bottom	= 1,
		Left	= 2,
		Right	= 3
	}
	/// <summary>
	/// Describes the orientation of the tab text.
	/// </summary>
	public enum TextOrientation
	{
		/// <summary>
		/// Automatic is 0, which is also the default value of an uninitialized field of this type.
		/// </summary>
		Automatic	= 0,
		Horizontal	= 1,
		Vertical	= 2
	}
	/// <summary>
	/// Identifies the scroll and close buttons of a tab strip.
	/// </summary>
	internal enum TabStripButton
	{
		LeftScroll	= 0,
		RightScroll	= 1,
		Close		= 2
	}
	#endregion

	#region NumericEdit

	/// <summary>
	/// Defines the type of input that the textbox will allow.
	/// </summary>
	public enum TextBoxInputMode
	{
		/// <summary>
		/// NumericInteger limits input to integers; Default applies no restriction.
		/// </summary>
		Default,
		NumericInteger
	}	
	#endregion

	#region EdgeRendering
	/// <summary>
	/// Determines what to render when there is not enough space for the full transparent edge.
	/// </summary>
	public enum ExceedBoundsLogic
	{
		/// <summary>
		/// Determines that the edge is drawn completely even when there is not enough space for it.
		/// </summary>
		None,
		/// <summary>
		/// Determines that the edge is hidden when there is not enough space.
		/// </summary>
		Hide,
		/// <summary>
		/// Determines that the edge is size is reduced so that it fits in the given bounds.
		/// </summary>
		Resize
	}
	#endregion

	#region LoadType
	/// <summary>
	/// Describes the types of loading from disk:
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public enum LoadType
	{
		/// <summary>
		/// These are bit flags. Default is 17, which is Normal | ControlHost (1 + 16).
		/// </summary>
		Normal		= 1,
		Pendant		= 2,
		Caption		= 4,
		WindowState	= 8,
		ControlHost	= 16,
		Default		= 17
	}
	#endregion

}
