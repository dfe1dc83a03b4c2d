using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Drawing2D;

using Nevron.UI;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Per-row drag state for a docked toolbar: compares each mouse sample with the previous one to
	/// pick a drag direction, then decides between undocking, moving to another row, or sliding
	/// along this row.
	/// </summary>
	internal class ToolbarDragInfo
	{
		#region Fields

		// the row which owns this drag info
		[NonSerializedAttribute()]
		internal NToolbarDockRow m_Row;

		// the toolbar dock we are dragging in
		[NonSerializedAttribute()]
		internal NToolbarDock m_ToolbarDock;

		// the direction we are about to dock the toolbar
		[NonSerializedAttribute()]
		internal Direction m_Direction;

		// the previous mouse point
		[NonSerializedAttribute()]
		internal Point m_LastPoint;

		// the current mouse point
		[NonSerializedAttribute()]
		internal Point m_CurrentPoint;

		// whether the toolbar should be free docked
		[NonSerializedAttribute()]
		internal bool m_Undock;

		// whether the toolbar should be row docked
		[NonSerializedAttribute()]
		internal bool m_Redock;

		#endregion

		#region Constructors

		internal ToolbarDragInfo(NToolbarDockRow row)
		{
			m_Row = row;
			m_ToolbarDock = row.Parent;
		}

		#endregion

		#region Properties

		// the point (dock coordinates) a toolbar is dropped at, and the drag direction there
		internal Point DropPoint
		{
			get { return m_CurrentPoint; }
			set { m_CurrentPoint = value; }
		}
		internal Point OriginalDropPoint
		{
			get { return m_LastPoint; }
			set { m_LastPoint = value; }
		}
		internal Direction DropDirection
		{
			get { return m_Direction; }
			set { m_Direction = value; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Tries, in order, undock, redock into another row, then sliding within the row; each
		/// earlier outcome returns so only one happens per mouse sample.
		/// </summary>
		internal void Drag(NDockingToolbar tb)
		{
			// calculate undocking variables
			CalculateDragState();

			// try to undock
			if (m_Undock && m_ToolbarDock.PerformUndock(tb))
			{
				// also update the painting, everything is already arranged
				m_ToolbarDock.Update(tb.Bounds, true);
				return;
			}
			
			// we are docked on the same dock side, so we want to perform a "ReDock"
			if (m_Redock)
			{
				// make sure we don't receive layout actions
				m_ToolbarDock.m_LayoutSuspendCount++;

				// Top and bottom docks hold horizontal rows, left and right docks vertical ones,
				// so the flag tells the row which axis to redock along. Any other Dock value skips
				// the redock yet still repositions below.
				switch(m_ToolbarDock.Dock)
				{
					case DockStyle.Top:
					case DockStyle.Bottom :
						m_Row.ParentNewRow(tb, true);
						break;
					case DockStyle.Left:
					case DockStyle.Right :
						m_Row.ParentNewRow(tb, false);
						break;
				}
			
				// enable layout actions again
				m_ToolbarDock.m_LayoutSuspendCount--;
			
				// make sure that the toolbar is correctly positioned
				m_ToolbarDock.PositionToolbars();
				
				// re-update
				m_ToolbarDock.UpdateRows(true);

				// just return
				return;
			}
						
			// check whether we have no horizontal flow
			if (m_Row.m_IsMenu)
				return;

			// check whether the toolbar can be docked
			if (!tb.CanDock)
				return;
						
			// align the row
			m_Row.m_Layout.UpdateMeasures();
			
			// check whether we are docked top bottom or left right
			switch(m_ToolbarDock.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom :
					DragHorizontally(tb);
					break;
				case DockStyle.Left:
				case DockStyle.Right :
					DragVertically(tb);
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// Slides the toolbar along a horizontal row. If the row's toolbars already fill the dock
		/// width, there is no room to slide, so nothing moves.
		/// </summary>
		internal void DragHorizontally(NDockingToolbar tb)
		{
			// check whether the width of the docking area is big enough
			if(m_Row.m_Layout.m_TotalWidth >= m_ToolbarDock.Width)
				return;
			
			// get the toolbar position
			Point op = tb.Location;

			// The new X keeps the grab offset: with the mouse at 120 and UndockOffset.X of 20, the
			// toolbar's left edge goes to 100, while Y stays on the row.
			Point np;
			
			// get the undocking offset
			Point offset = tb.m_StartMousePt;
			
			// calculate new position
			Point pt = new Point(this.m_CurrentPoint.X - offset.X, op.Y);
			
			// check for hop over

			// check whether there is a neighbor at the left
			if ((m_Direction & Direction.Left) != 0)
			{
				NDockingToolbar ltb = m_Row.GetPrevious(tb);

				if (ltb != null)
				{
					np = ltb.DefaultLocation;
					// Hop over: once the toolbar's new left edge reaches the previous toolbar's
					// origin, the two swap order. Only the neighbour in the direction of motion is
					// checked, and left wins over right.
					if (np.X >= pt.X)
						m_Row.SwapCommandBars(tb, ltb);
				}
			}

			// check whether there is a neighbour at the right
			else if ((m_Direction & Direction.Right) != 0)
			{
				// get the next toolbar from the row
				NDockingToolbar ntb = m_Row.GetNext(tb);

				if (ntb != null)
				{
					np = ntb.DefaultLocation;
					// This uses strict >, so the swap happens only once the toolbar is past the
					// next neighbour's origin, unlike the >= used for the left neighbour.
					if (pt.X > np.X)
						m_Row.SwapCommandBars(tb, ntb);
				}
			}
		
			// correct the position
			m_Row.GetDropPoint(tb, ref pt);
			
			// check whether we have moved
			if (pt.X == tb.Left)
				return;
			
			// store new origin
			tb.DefaultLocation = pt;
			
			// set new location for the windows...
			tb.Location = pt;
			// Origin and Location are both set, and the layout is told only when the corrected
			// position actually differs from the current one.
			m_Row.m_Layout.MoveAroundHorizontal(tb);
		}

		/// <summary>
		/// Vertical counterpart of DragHorizontally for left and right docks: X stays on the row
		/// and Y follows the mouse minus the grab offset.
		/// </summary>
		internal void DragVertically(NDockingToolbar tb)
		{
			// check whether the height of the docking area is big enough
			if(m_Row.m_Layout.m_TotalHeight >= m_ToolbarDock.Height)
				return;
			
			// get the toolbar position
			Point op = tb.Location;
			
			// get the undocking offset
			Point offset = tb.m_StartMousePt;

			Point np;
			
			// calculate new position
			Point pt = new Point(op.X, m_CurrentPoint.Y - offset.Y);

			// check for hop over

			// check whether there is a neighbor at the top
			if ((m_Direction & Direction.Top) != 0)
			{
				NDockingToolbar ltb = m_Row.GetPrevious(tb);

				if (ltb != null)
				{
					np = ltb.DefaultLocation;
					// Same asymmetry as horizontally: >= toward the top, strict > toward the
					// bottom.
					if (np.Y >= pt.Y)
						m_Row.SwapCommandBars(tb, ltb);
				}
			}

			// check whether there is a neighbour at the bottom
			else if ((m_Direction & Direction.Bottom) != 0)
			{
				// get the next toolbar from the row
				NDockingToolbar ntb = m_Row.GetNext(tb);

				if (ntb != null)
				{
					np = ntb.DefaultLocation;
					if (pt.Y > np.Y)
						m_Row.SwapCommandBars(tb, ntb);
				}
			}
		
			// correct the position
			m_Row.vGetDropPoints(tb, ref pt);
			
			// check whether we have moved
			if (pt.Y == tb.Top)
				return;
			
			// store new origin
			tb.DefaultLocation = pt;
			
			// set new location for the windows...
			tb.Location = pt;
			m_Row.m_Layout.MoveAroundVertical(tb);		
		}

		/// <summary>
		/// Order matters: the direction is taken before m_LastPoint is overwritten, and the undock
		/// test runs before the redock test, so a point outside the padded dock always undocks even
		/// if it also lies beyond the row.
		/// </summary>
		internal void CalculateDragState()
		{
			// get the current mouse position in the control
			m_CurrentPoint = m_ToolbarDock.PointToClient(Control.MousePosition);
			
			// default as not moved in either direction
			m_Redock = false;
			m_Undock = false;
			// Direction is a flag set rebuilt from scratch on every sample; a diagonal move can
			// hold both a horizontal and a vertical flag, and a sample equal to the last one
			// leaves it None.
			m_Direction = Direction.None;
			
			// store last direction of drag
			if(m_CurrentPoint.X < m_LastPoint.X)
				m_Direction |= Direction.Left;
			if(m_CurrentPoint.X > m_LastPoint.X)
				m_Direction |= Direction.Right;
			if(m_CurrentPoint.Y > m_LastPoint.Y)
				m_Direction |= Direction.Bottom;
			if(m_CurrentPoint.Y < m_LastPoint.Y)
				m_Direction |= Direction.Top;

			// update last position
			m_LastPoint = m_CurrentPoint;
			
			// check whether we are in the area...
			if (m_Row.m_StopArea.Contains(m_CurrentPoint))
				return;
			
			// create rect with some free space
			Rectangle rect = new Rectangle(0, 0, m_ToolbarDock.Width, m_ToolbarDock.Height);
				
			// inflate rect with padding nessecary in order to see whether we will undock
			rect.Inflate(m_ToolbarDock.UndockPadding, m_ToolbarDock.UndockPadding);

			// we can either undock or re dock..
			if (!rect.Contains(m_CurrentPoint))
			{
				// Undock and redock are never both set: returning here leaves m_Redock false.
				m_Undock = true;
				return;
			}
		
			// get free space area
			rect = m_Row.m_StopArea;

			// check whether we want to re-dock by checking the againt the free space area
			switch (m_ToolbarDock.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					// check whether we can re dock at the top
					if((m_Direction & Direction.Top) != 0)
					{
						// Redock only when the pointer has left the row's free space on the side
						// it is moving toward; moving up but still below the row's top keeps the
						// toolbar in this row.
						m_Redock = rect.Top > m_CurrentPoint.Y;
						return;
					}

					// check whether we can re dock at the bottom
					if((m_Direction & Direction.Bottom) != 0)
					{
						m_Redock = rect.Bottom < m_CurrentPoint.Y;
						return;
					}
					// When the only movement is sideways, neither check fires and m_Redock stays
					// false, so the drag falls through to sliding within the row.
					break;

				case DockStyle.Right:
				case DockStyle.Left:
					// check whether we can re dock left
					if((m_Direction & Direction.Left) != 0)
					{
						m_Redock = rect.Left > m_CurrentPoint.X;
						return;
					}

					// check whether we can re dock right
					if((m_Direction & Direction.Right) != 0)
						m_Redock = rect.Right < m_CurrentPoint.X;

					break;
			}
		}

		/// <summary>
		/// Updates only the direction and last point, without touching the undock or redock flags,
		/// so a later Drag still sees the previous decision until CalculateDragState runs.
		/// </summary>
		internal void UpdateDirection()
		{
			// get the current mouse position
			m_CurrentPoint = m_ToolbarDock.PointToClient(Control.MousePosition);
			
			// default as not moved in either direction
			m_Direction = Direction.None;

			// store last direction of drag
			if(m_CurrentPoint.X < m_LastPoint.X)
				m_Direction |= Direction.Left;
			if(m_CurrentPoint.X > m_LastPoint.X)
				m_Direction	|= Direction.Right;
			if(m_CurrentPoint.Y > m_LastPoint.Y)
				m_Direction |= Direction.Bottom;
			if(m_CurrentPoint.Y < m_LastPoint.Y)
				m_Direction |= Direction.Top;

			// update last position
			m_LastPoint = m_CurrentPoint;
		}

		#endregion
	}

	/// <summary>
	/// Holds the row activities of one layout. Reset calls each activity's Reset before clearing
	/// the list, so no activity is dropped without its own cleanup.
	/// </summary>
	internal class RowActivities
	{
		#region Fields

		// the activities created for each row
		internal ArrayList m_Activities;

		// the layout we belong to
		internal NToolbarRowLayout m_Layout;

		#endregion

		#region Constructors

		internal RowActivities(NToolbarRowLayout layout)
		{
			m_Layout = layout;
			
			// create list
			m_Activities = new ArrayList();
		}

		#endregion

		#region Methods

		internal void Reset()
		{
			// call the reset methods
			foreach (RowActivity activity in m_Activities)
			{
				activity.Reset();
			}
			
			// clear the array list
			m_Activities.Clear();
		}

		internal void Arrange()
		{
			// call the arrange methods
			foreach (RowActivity activity in m_Activities)
			{
				activity.Arrange();
			}
		}

		#endregion
	}
	
	/// <summary>
	/// An object of this type defines the settings displayed in an individual 
	/// tab in the Commandbar's Properties dialog.
	/// </summary>
	[Serializable,TypeConverter(typeof(ExpandableObjectConverter))]
	public class NCommandBarsEditorConfig
	{
		#region Fields

		// local field used for storing the PaletteButton setting
		internal bool m_HasPaletteButton;

		// local field used for storing the KeyboardButton setting
		internal bool m_HasKeyboardButton;

		// local field used for storing the MenuOptionsButton setting
		internal bool m_HasMenuOptionsButton;

		// whether the run-time dialog shows its New, Rename and Delete toolbar buttons
		internal bool m_bShowNewToolbar;
		internal bool m_bShowRenameToolbar;
		internal bool m_bShowDeleteToolbar;

		#endregion

		#region Constructors

		/// <summary>
		/// Constructor. Creates the object and sets the field 
		/// values to true.
		/// </summary>
		public NCommandBarsEditorConfig()
		{
			// All three buttons default to shown; a config that is never touched shows them all.
			m_HasPaletteButton = true;
			m_HasKeyboardButton = true;
			m_HasMenuOptionsButton = true;
			m_bShowNewToolbar = true;
			m_bShowRenameToolbar = true;
			m_bShowDeleteToolbar = true;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Specifies whether the PaletteButton will be available to the end user.
		/// </summary>
		[Browsable(false)]
		public virtual bool HasPaletteButton
		{
			get
			{
				return m_HasPaletteButton;
			}
			set
			{
				m_HasPaletteButton = value;
			}
		}

		/// <summary>
		/// Specifies whether the Keyboard button will be available 
		/// to the end user.
		/// </summary>
		[Browsable(false)]
		public virtual bool HasKeyboardButton
		{
			get
			{
				return m_HasKeyboardButton;
			}
			set
			{
				m_HasKeyboardButton = value;
			}
		}

		/// <summary>
		/// Specifies whether the Menu button will be available to the end user.
		/// </summary>
		[Browsable(false)]
		public virtual bool HasMenuOptionsButton
		{
			get
			{
				return m_HasMenuOptionsButton;
			}
			set
			{
				m_HasMenuOptionsButton = value;
			}
		}

		#endregion
	}
}
