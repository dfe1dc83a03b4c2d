using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// One of the four docks a NCommandBarsManager puts on its parent control. It stacks its
	/// NToolbarDockRow rows along the cross axis and sizes itself to them.
	/// </summary>
	[ToolboxItem(false)]
	public class NToolbarDock : NDockBase
	{
		#region Construction

		public NToolbarDock(NCommandBarsManager manager)
		{
			m_Manager = manager;
			m_Rows = new ArrayList();
			m_HotAreaInflate = 8;
			m_UndockPadding = 16;
			Size = Size.Empty;
		}

		#endregion

		#region Rows

		internal void AddRow(NToolbarDockRow row)
		{
			AddRow(row, m_Rows.Count);
		}

		internal void AddRow(NToolbarDockRow row, int index)
		{
			if(m_Rows.Contains(row))
				return;

			index = Math.Max(0, Math.Min(index, m_Rows.Count));
			m_Rows.Insert(index, row);
		}

		internal void RemoveRow(NToolbarDockRow row)
		{
			m_Rows.Remove(row);
		}

		/// <summary>
		/// Moves the row from to the place of the row to; a null or equal target changes nothing.
		/// </summary>
		internal void SwitchRows(NToolbarDockRow from, NToolbarDockRow to)
		{
			if(to == null || from == to || !m_Rows.Contains(to))
				return;

			int index = m_Rows.IndexOf(to);
			m_Rows.Remove(from);
			m_Rows.Insert(index, from);
			UpdateRows(true);
		}

		/// <summary>
		/// The row whose stop area holds the point on the cross axis, or null.
		/// </summary>
		internal NToolbarDockRow GetRowFromPoint(Point pt)
		{
			return IsHorizontal ? FindRow(pt.Y, false) : FindColumn(pt.X, false);
		}

		/// <summary>
		/// The row spanning y; with skipMenu a menu row is not returned.
		/// </summary>
		internal NToolbarDockRow FindRow(int y, bool skipMenu)
		{
			foreach(NToolbarDockRow row in m_Rows)
			{
				if(y >= row.m_StopArea.Top && y < row.m_StopArea.Bottom)
					return skipMenu && row.m_IsMenu ? null : row;
			}
			return null;
		}

		internal NToolbarDockRow FindColumn(int x, bool skipMenu)
		{
			foreach(NToolbarDockRow row in m_Rows)
			{
				if(x >= row.m_StopArea.Left && x < row.m_StopArea.Right)
					return skipMenu && row.m_IsMenu ? null : row;
			}
			return null;
		}

		#endregion

		#region Layout

		/// <summary>
		/// Stacks the rows one after another and fits the dock's thickness to them. While
		/// m_bNoAutoSize is set (a drag made a new row) the dock only grows.
		/// </summary>
		internal void UpdateRows(bool invalidate)
		{
			// A bar that changes its size while its row is sized asks for this again; the running
			// pass already takes the new size.
			if(m_LayoutSuspendCount > 0 || m_bDisposed || m_bUpdatingRows)
				return;

			m_bUpdatingRows = true;
			bool horizontal = IsHorizontal;
			int offset = 0;

			foreach(NToolbarDockRow row in (ArrayList)m_Rows.Clone())
			{
				row.SetSize(Size);
				row.SetLocation(horizontal ? new Point(0, offset) : new Point(offset, 0));
				row.m_Layout.PerformLayout();
				offset += horizontal ? row.m_StopArea.Height : row.m_StopArea.Width;
			}

			if(m_bNoAutoSize)
				offset = Math.Max(offset, horizontal ? Height : Width);
			m_bNoAutoSize = false;

			if(horizontal)
				Height = offset;
			else
				Width = offset;
			m_bUpdatingRows = false;

			if(invalidate)
				Invalidate(true);
		}

		/// <summary>
		/// Lays out the bars inside each row again.
		/// </summary>
		internal void PositionToolbars()
		{
			foreach(NToolbarDockRow row in m_Rows)
				row.m_Layout.PerformLayout();
		}

		/// <summary>
		/// Called when a suspension ends; the rows are positioned once no suspension is left.
		/// </summary>
		internal void ApplyLayout()
		{
			if(m_LayoutSuspendCount < 0)
				m_LayoutSuspendCount = 0;
			if(m_LayoutSuspendCount == 0)
				PositionToolbars();
		}

		internal void Update(Rectangle rect, bool invalidateChildren)
		{
			Invalidate(rect, invalidateChildren);
			Update();
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			if(m_Rows != null && m_LockCount == 0)
				PositionToolbars();
		}

		#endregion

		#region INControlDock

		public override bool CanAcceptControl(INDockingControl dockingControl)
		{
			NDockingToolbar tb = dockingControl as NDockingToolbar;
			if(tb == null || !tb.CanDock || !Visible)
				return false;

			switch(Dock)
			{
				case DockStyle.Top: return tb.CanDockTop;
				case DockStyle.Bottom: return tb.CanDockBottom;
				case DockStyle.Left: return tb.CanDockLeft;
				case DockStyle.Right: return tb.CanDockRight;
			}
			return false;
		}

		/// <summary>
		/// Docks a floating toolbar into the row under the mouse.
		/// </summary>
		public override bool PerformDock(INDockingControl control)
		{
			if(!CanAcceptControl(control))
				return false;

			NDockingToolbar tb = (NDockingToolbar)control;
			if(tb.m_DockStyle != DockStyle.None)
				return false;

			tb.MakeDocked(false);
			tb.DropOnDock(this);
			return true;
		}

		/// <summary>
		/// Floats a docked toolbar at the mouse, keeping the grab offset.
		/// </summary>
		public override bool PerformUndock(INDockingControl control)
		{
			NDockingToolbar tb = control as NDockingToolbar;
			if(tb == null || !tb.CanFloat || tb.m_DockStyle == DockStyle.None)
				return false;

			Point pt = Control.MousePosition;
			Point grab = tb.m_StartMousePt;
			pt.Offset(-grab.X, -grab.Y);
			tb.MakeFloating(pt, true);
			UpdateRows(true);
			return tb.m_DockStyle == DockStyle.None;
		}

		#endregion

		#region Overrides

		protected internal override NControlRenderer CreateRendererCore()
		{
			return new NToolbarDockRenderer(this);
		}

		#endregion

		#region Properties

		internal bool IsHorizontal
		{
			get { return Dock == DockStyle.Top || Dock == DockStyle.Bottom; }
		}

		/// <summary>
		/// How far outside the dock the mouse may go before a dragged toolbar floats.
		/// </summary>
		[Browsable(false)]
		public int UndockPadding
		{
			get { return m_UndockPadding; }
			set { m_UndockPadding = value; }
		}

		#endregion

		#region Fields

		[NonSerialized]
		internal NCommandBarsManager m_Manager;
		[NonSerialized]
		internal ArrayList m_Rows;
		internal int m_LayoutSuspendCount;
		internal int m_LockCount;
		internal bool m_bNoAutoSize;
		private bool m_bUpdatingRows;
		internal int m_UndockPadding;

		#endregion
	}
}
