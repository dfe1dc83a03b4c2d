using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Nevron.UI.WinForm.Controls;

namespace Nevron.UI.WinForm.Controls
{
	#region  NCommandRow
	/// <summary>
	///  NCommandRow class.
	/// </summary>
	internal partial class NCommandRow
	{
		#region Constructors
		/// <summary>
		/// NCommandRow's constructor type 0.
		/// </summary>
		public NCommandRow(CommandArranger layout)
		{
			m_Size = Size.Empty;
			m_Commands = new System.Collections.ArrayList();
			m_Layout = layout;
		}
		#endregion

		#region Internal Methods

		/// <summary>
		/// Resets the layout.
		/// </summary>
		internal void Reset()
		{
    		m_Size = Size.Empty;
			m_Commands.Clear();
		}
		/// <summary>
		/// Arranges the commands according to the layout.
		/// </summary>
		internal void Arrange()
		{
			// The size and location are recomputed before placing commands, since both arrange
			// methods centre each command against m_Size and start from m_Location.
			GetSize();
			GetLocation();

			// Only the two wrapping layouts are placed here; any other layout value leaves command
			// locations unchanged.
			switch(m_Layout.m_Parent.m_CommandLayout)
			{	
				case CommandLayout.HorizontalWrapping:
					ArrangeHorizontally();
					break;			
				case CommandLayout.VerticalWrapping:
					ArrangeVertically();
					break;
			}
		}
		/// <summary>
		/// Arranges the commands horizontally.
		/// </summary>
		internal void ArrangeHorizontally()
		{
			int			x = m_Location.X;
			int			y = m_Location.Y;
			NCommand	Command;
			Rectangle	rect;
			Point		pt = Point.Empty;

			for(int i = 0; i < m_Commands.Count; i++)
			{
				Command = m_Commands[i] as NCommand;
				rect = Command.m_VisualState.m_Bounds;

				// A flagged command gets a 6-pixel gap before it, except the first one, so a row
				// never starts with a gap.
				if(Command.m_Properties.m_bBeginGroup && (i > 0))
				{
					x += 6;
				}

				// Each command is centred vertically in the row; a 16-pixel command in a 22-pixel
				// row gets y offset (22 - 16) / 2 = 3.
				y = m_Location.Y + (m_Size.Height - rect.Height) / 2;

				pt.X = x;
				pt.Y = y;

				Command.SetLocation(pt);

				x += rect.Width;
			}
		}
		/// <summary>
		/// Arranges the commands vertically (Wrapping).
		/// </summary>
		internal void ArrangeVertically()
		{
			int			x = m_Location.X;
			int			y = m_Location.Y;
			NCommand	Command;
			Rectangle	rect;
			Point		pt = Point.Empty;

			for(int i = 0; i < m_Commands.Count; i++)
			{
				Command = m_Commands[i] as NCommand;
				rect = Command.m_VisualState.m_Bounds;

				if(Command.m_Properties.m_bBeginGroup && (i > 0))
				{
					y += 6;
				}

				// Each command is centred horizontally in the column; integer division rounds an
				// odd leftover down.
				x = m_Location.X + (m_Size.Width - rect.Width) / 2;

				pt.X = x;
				pt.Y = y;

				Command.SetLocation(pt);

				y += rect.Height;
			}
		}
		/// <summary>
		/// Measures the row: along it the commands and group gaps add up, across it the largest
		/// command counts.
		/// </summary>
		internal void GetSize()
		{
			bool horizontal = m_Layout.m_Parent.m_CommandLayout != CommandLayout.VerticalWrapping;
			int along = 0, across = 0;
			for(int i = 0; i < m_Commands.Count; i++)
			{
				Size sz = ((NCommand)m_Commands[i]).m_VisualState.m_Bounds.Size;
				along += horizontal ? sz.Width : sz.Height;
				across = Math.Max(across, horizontal ? sz.Height : sz.Width);
				if(((NCommand)m_Commands[i]).m_Properties.m_bBeginGroup && i > 0)
					along += 6;
			}
			m_Size = horizontal ? new Size(along, across) : new Size(across, along);
		}
		/// <summary>
		/// Places the row after the previous one: below it in horizontal wrapping, right of it in
		/// vertical wrapping.
		/// </summary>
		internal void GetLocation()
		{
			NCommandParent parent = m_Layout.m_Parent;
			int border = 1 + (parent.m_bThreeDBorder ? parent.m_ThreeDBorderSize : 0);
			m_Location = new Point(border, border);
			// the gripper takes the start of each row or column
			if(parent.m_bShowGripper && parent.m_CommandLayout == CommandLayout.VerticalWrapping)
				m_Location.Y += NCommandConstants.GRIPPER_SIZE;
			else if(parent.m_bShowGripper)
				m_Location.X += NCommandConstants.GRIPPER_SIZE;
			if(parent.m_bShowCaption)
				m_Location.Y += parent.m_iCaptionHeight;
			int index = m_Layout.m_RowLayout.m_Rows.IndexOf(this);
			if(index <= 0)
				return;
			NCommandRow prev = (NCommandRow)m_Layout.m_RowLayout.m_Rows[index - 1];
			if(parent.m_CommandLayout == CommandLayout.VerticalWrapping)
				m_Location.X = prev.m_Location.X + prev.m_Size.Width;
			else
				m_Location.Y = prev.m_Location.Y + prev.m_Size.Height;
		}
		/// <summary>
		/// Updates the bounds.
		/// </summary>
		internal void UpdateBounds()
		{
			GetSize();
			GetLocation();
		}
		#endregion

		#region Internal Fields
		[NonSerialized]
		internal Size m_Size;
		[NonSerialized]
		internal Point m_Location;
		[NonSerialized]
		internal System.Collections.ArrayList m_Commands;
		[NonSerialized]
		internal CommandArranger m_Layout;
		#endregion
	}
	#endregion
}
