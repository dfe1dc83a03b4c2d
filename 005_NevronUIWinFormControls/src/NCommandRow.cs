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
		public NCommandRow(lIIII11Il layout)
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
			switch(m_Layout.m_Parent.l1l1I11l)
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
				rect = Command.lIlII1IlI.l111111I1;

				// A flagged command gets a 6-pixel gap before it, except the first one, so a row
				// never starts with a gap.
				if(Command.l1ll1l111I.lIIIl1II && (i > 0))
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
				rect = Command.lIlII1IlI.l111111I1;

				if(Command.l1ll1l111I.lIIIl1II && (i > 0))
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
		internal lIIII11Il m_Layout;
		#endregion
	}
	#endregion
}
