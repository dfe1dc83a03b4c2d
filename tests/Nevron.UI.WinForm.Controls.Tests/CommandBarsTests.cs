/*
 * Tests build an NCommandBarsManager on a 640x400 form in the constructor, with a menu bar and two
 * docking toolbars, and then check clicks, rows in the top dock, palettes, docking and floating,
 * layout saving and drag and drop. DragBar calls the toolbar's protected handlers at the current
 * Cursor.Position, so each test moves the cursor first. Private fields such as m_DragFilter,
 * m_Layout and m_RowCount are reached through reflection. PointerGrabbed asks the X server through
 * libX11 whether any client holds the pointer. Because every instance builds its own form and
 * manager, each test starts from rows 0, 1 and 2 in the top dock.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	[Collection("UI")]
	public class CommandBarsTests : IDisposable
	{
		/// <summary>
		/// The toolbars are added in the order menu, standard, format, which gives them rows 0, 1
		/// and 2 of the top dock. Show followed by DoEvents processes pending messages so layout
		/// has happened before a test reads bounds.
		/// </summary>
		public CommandBarsTests(EvaluationScreen screen)
		{
			m_Form = new Form();
			m_Form.ClientSize = new Size(640, 400);
			m_Manager = new NCommandBarsManager(m_Form);

			m_Menu = new NMenuBar();
			m_Menu.Text = "Menu";
			m_Menu.Commands.Add(Command("&File"));
			m_Menu.Commands.Add(Command("&Edit"));

			m_Standard = new DragBar();
			m_Standard.Text = "Standard";
			m_Open = Command("Open");
			m_Standard.Commands.Add(m_Open);
			m_Standard.Commands.Add(Command("Save"));

			m_Format = new NDockingToolbar();
			m_Format.Text = "Format";
			m_Format.Commands.Add(Command("Bold"));

			m_Manager.Toolbars.Add(m_Menu);
			m_Manager.Toolbars.Add(m_Standard);
			m_Manager.Toolbars.Add(m_Format);
			m_Form.Show();
			Application.DoEvents();
		}

		public void Dispose()
		{
			m_Form.Dispose();
			m_Manager.Dispose();
		}

		static NCommand Command(string text)
		{
			NCommand command = new NCommand();
			command.Properties.Text = text;
			return command;
		}

		/// <summary>
		/// After construction, all three toolbars live in this dock.
		/// </summary>
		NToolbarDock Top
		{
			get { return m_Manager.GetDock(DockStyle.Top); }
		}

		[Fact]
		public void ToolbarCommandRaisesCommandClicked()
		{
			NCommand clicked = null;
			m_Manager.CommandClicked += delegate(object sender, CommandEventArgs e) { clicked = e.Command; };

			m_Open.PerformClick();

			Assert.Same(m_Open, clicked);
		}

		[Fact]
		public void ToolbarsStackInRowsOfTheTopDock()
		{
			Assert.Same(Top, m_Menu.Parent);
			Assert.Same(Top, m_Standard.Parent);
			Assert.Equal(new[] { 0, 1, 2 }, new[] { m_Menu.RowIndex, m_Standard.RowIndex, m_Format.RowIndex });
			// Rows stack downward with no overlap, and the dock is tall enough to hold the last
			// row.
			Assert.True(m_Standard.Top >= m_Menu.Bottom && m_Format.Top >= m_Standard.Bottom);
			Assert.True(Top.Height >= m_Format.Bottom);

			// the format bar joins the standard bar's row, beside it
			m_Format.RowIndex = 1;

			Assert.Equal(1, m_Format.RowIndex);
			Assert.Equal(m_Standard.Top, m_Format.Top);
			Assert.True(m_Format.Left >= m_Standard.Right);
		}

		[Fact]
		public void PaletteReachesTheDocksAndTheFloatingToolbars()
		{
			// Floating the format bar first checks that ApplyPalette reaches a toolbar that is in
			// no dock.
			m_Format.Dock = DockStyle.None;
			NUIPalette palette = new NUIPalette();
			palette.Scheme = ColorScheme.LunaOlive;

			m_Manager.ApplyPalette(palette);

			Assert.Equal(ColorScheme.LunaOlive, Top.Palette.Scheme);
			Assert.Equal(ColorScheme.LunaOlive, m_Format.Palette.Scheme);

			// an assigned palette is applied at once and its later edits follow
			palette.Scheme = ColorScheme.LunaSilver;
			m_Manager.Palette = palette;
			Assert.Equal(ColorScheme.LunaSilver, Top.Palette.Scheme);
			// No second assignment is made: the dock tracks edits to the palette object it was
			// given.
			palette.Scheme = ColorScheme.Energy;
			Assert.Equal(ColorScheme.Energy, Top.Palette.Scheme);
		}

		[Fact]
		public void MenuRowTakesNoToolbar()
		{
			// asking for the menu's row switches the two rows instead of sharing one
			m_Standard.RowIndex = 0;

			Assert.Equal(0, m_Standard.RowIndex);
			Assert.Equal(1, m_Menu.RowIndex);
			Assert.True(m_Menu.Top >= m_Standard.Bottom);
		}

		[Fact]
		public void ToolbarMovesToTheLeftDockFloatsAndDocksAgain()
		{
			m_Standard.Dock = DockStyle.Left;

			Assert.Same(m_Manager.GetDock(DockStyle.Left), m_Standard.Parent);
			// In the left dock, the toolbar is laid out taller than wide.
			Assert.True(m_Standard.Height > m_Standard.Width);

			m_Standard.Dock = DockStyle.None;
			// With no dock, the toolbar lives in its own form, owned by the main form.
			Form floating = m_Standard.FindForm();

			Assert.NotSame(m_Form, floating);
			Assert.Same(m_Form, floating.Owner);
			Assert.Empty(m_Manager.GetDock(DockStyle.Left).Controls);

			m_Standard.Dock = DockStyle.Top;

			Assert.Same(Top, m_Standard.Parent);
			// Docking again disposes the floating form rather than hiding it.
			Assert.True(floating.IsDisposed);
			Assert.True(m_Standard.Width > m_Standard.Height);
		}

		[Fact]
		public void WrappedToolbarAskedForOneRowKeepsOneRowCount()
		{
			// docked, so with its gripper, and wrapped one command to a row
			m_Standard.CommandLayout = CommandLayout.HorizontalWrapping;
			BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Instance;
			// m_Layout is NCommandParent's private arranger. ArrangeHorizontalWrapping is invoked
			// on it directly with the argument 0.
			object arranger = typeof(NCommandParent).GetField("m_Layout", flags).GetValue(m_Standard);
			arranger.GetType().GetMethod("ArrangeHorizontalWrapping", flags).Invoke(arranger, new object[] { 0 });

			// SetRowCount(1) reports success, and the arranger's private m_RowCount ends at 1.
			Assert.True((bool)arranger.GetType().GetMethod("SetRowCount", flags).Invoke(arranger, new object[] { 1 }));
			Assert.Equal(1, arranger.GetType().GetField("m_RowCount", flags).GetValue(arranger));
		}

		[Fact]
		public void LayoutSavesAndRestores()
		{
			m_Format.RowIndex = 1;
			Point formatLocation = m_Format.Location;
			// The snapshot is taken after the format bar joins row 1. LoadData must undo the
			// float, the move to the right dock and the hiding that follow.
			NSerializationData data = m_Manager.GetSerializationData();
			data.SaveData();

			m_Format.Dock = DockStyle.None;
			m_Standard.Dock = DockStyle.Right;
			m_Standard.Visible = false;
			data.LoadData();

			Assert.Same(Top, m_Format.Parent);
			Assert.Same(Top, m_Standard.Parent);
			Assert.True(m_Standard.Visible);
			Assert.Equal(1, m_Format.RowIndex);
			Assert.Equal(formatLocation, m_Format.Location);
			// Texts skips commands with empty text, so only the commands added in the constructor
			// are compared.
			Assert.Equal(new[] { "Open", "Save" }, Texts(m_Standard));
		}

		[Fact]
		public void DraggedToolbarFloatsOffTheDockAndDocksOverIt()
		{
			// A point near the left edge, on the gripper and away from the commands.
			Point grab = new Point(3, 5);
			Cursor.Position = m_Standard.PointToScreen(grab);
			m_Standard.Press(grab);
			// the press holds the mouse, as a real one does
			m_Standard.Capture = true;

			Cursor.Position = m_Form.PointToScreen(new Point(300, 300));
			// Drag converts the cursor's screen position to client coordinates. A move to (300,
			// 300) on the form pulls the toolbar off its dock.
			m_Standard.Drag();
			Form floating = m_Standard.FindForm();

			Assert.NotSame(m_Form, floating);
			// A floating toolbar reports row -1.
			Assert.Equal(-1, m_Standard.RowIndex);
			// the floating toolbar holds the pointer, so moves and the release off the program reach it
			Assert.True(PointerGrabbed());

			// the floating toolbar's window no longer has the mouse: moves over the form still carry it
			Cursor.Position = m_Form.PointToScreen(new Point(420, 340));
			// 0x0200 is the Windows mouse-move message, sent here to the main form's handle with
			// wParam 1. The filter's true return means it consumed the message and moved the
			// floating form under the cursor.
			Assert.True(m_Standard.DragOver(m_Form, 0x0200));
			Assert.True(floating.Bounds.Contains(Cursor.Position));

			Cursor.Position = Top.PointToScreen(new Point(200, 10));
			m_Standard.DragOver(m_Form, 0x0200);
			Assert.True(PointerGrabbed());
			// 0x0202 is the left-button-up message. Releasing over the top dock docks the toolbar
			// there and disposes the floating form.
			m_Standard.DragOver(m_Form, 0x0202);

			Assert.Same(Top, m_Standard.Parent);
			Assert.True(floating.IsDisposed);
			Assert.True(m_Standard.Width > m_Standard.Height);
		}

		[Fact]
		public void FloatingToolbarMovesByItsCaptionAndClosesByItsCloseCommand()
		{
			m_Standard.Dock = DockStyle.None;
			Form floating = m_Standard.FindForm();
			Point start = floating.Location;

			// the caption's text, left of the drop-down arrow and the close command
			Cursor.Position = m_Standard.PointToScreen(new Point(3, 5));
			m_Standard.Press(new Point(3, 5));
			Cursor.Position = new Point(Cursor.Position.X + 40, Cursor.Position.Y + 30);
			m_Standard.Drag();
			m_Standard.Release();
			// The floating form moves by exactly the cursor's offset, 40 across and 30 down.
			Assert.Equal(new Point(start.X + 40, start.Y + 30), floating.Location);

			// Near the top right corner, where the close command sits. Pressing and releasing
			// there hides both the toolbar and its floating form.
			Point close = new Point(m_Standard.Width - 8, 8);
			Cursor.Position = m_Standard.PointToScreen(close);
			m_Standard.Press(close);
			m_Standard.Release();
			Assert.False(m_Standard.Visible);
			Assert.False(floating.Visible);
		}

		[Fact]
		public void DoubleClickFloatsAToolbarAndDocksItBackInItsRow()
		{
			m_Format.RowIndex = 1;
			// Recorded while docked, so the second double click can be checked to return to this
			// exact place.
			Point place = m_Standard.Location;

			// a double click on the gripper, where no command is
			Cursor.Position = m_Standard.PointToScreen(new Point(3, 5));
			m_Standard.DoubleClickHere();
			Form floating = m_Standard.FindForm();

			Assert.Equal(DockStyle.None, m_Standard.Dock);
			Assert.NotSame(m_Form, floating);

			// A point at the bottom right of the floating toolbar.
			Cursor.Position = m_Standard.PointToScreen(new Point(m_Standard.Width - 2, m_Standard.Height - 2));
			m_Standard.DoubleClickHere();

			Assert.True(floating.IsDisposed);
			Assert.Equal(DockStyle.Top, m_Standard.Dock);
			Assert.Equal(1, m_Standard.RowIndex);
			Assert.Equal(place, m_Standard.Location);
			// Back in row 1, the format bar keeps its place to the right.
			Assert.True(m_Format.Left >= m_Standard.Right);
		}

		[Fact]
		public void CommandDroppedBeforeALaterCommandOfItsToolbarLandsJustBeforeIt()
		{
			NCommand cut = Command("Cut");
			m_Standard.Commands.Add(cut);
			m_Standard.Commands.Add(Command("Copy"));
			Application.DoEvents();
			// Scans the middle row from x = 0 until the point indexer returns Cut. If Cut is never
			// hit, x ends at Width.
			int x = 0, y = m_Standard.Height / 2;
			while (x < m_Standard.Width && m_Standard.Commands[new Point(x, y)] != cut)
				x++;

			// the left half of Cut
			Cursor.Position = m_Standard.PointToScreen(new Point(x + 1, y));
			m_Standard.DropHere(m_Open);

			// The order starts as Open, Save, Cut, Copy. Moving Open before Cut gives Save, Open,
			// Cut, Copy, so Open's index 1 is Cut's index 2 minus 1.
			Assert.Equal(m_Standard.Commands.IndexOf(cut) - 1, m_Standard.Commands.IndexOf(m_Open));
		}

		/// <summary>
		/// A docking toolbar driven by the mouse handlers, at the cursor's current position.
		/// </summary>
		class DragBar : NDockingToolbar
		{
			public void Press(Point pt)
			{
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
			}

			public void Drag()
			{
				Point pt = PointToClient(Cursor.Position);
				OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, pt.X, pt.Y, 0));
			}

			public void DoubleClickHere()
			{
				OnDoubleClick(EventArgs.Empty);
			}

			public void Release()
			{
				Point pt = PointToClient(Cursor.Position);
				OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
			}

			// a command dragged over the toolbar and dropped at the cursor
			public void DropHere(NCommand command)
			{
				// Screen coordinates of the cursor, as a real drag event carries. The same
				// arguments go to DragOver and then DragDrop, in the order a drop arrives.
				DragEventArgs e = new DragEventArgs(new DataObject(command), 0, Cursor.Position.X, Cursor.Position.Y, DragDropEffects.Move, DragDropEffects.Move);
				OnDragOver(e);
				OnDragDrop(e);
			}

			// a move with the left button down, or the release, that reaches another window during the drag
			public bool DragOver(Control other, int msg)
			{
				// m_DragFilter is the toolbar's private message filter for the drag. Calling
				// PreFilterMessage directly feeds it a message as if it had reached another
				// window.
				IMessageFilter filter = (IMessageFilter)typeof(NDockingToolbar).GetField("m_DragFilter", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(this);
				Message m = Message.Create(other.Handle, msg, (IntPtr)1, IntPtr.Zero);
				return filter.PreFilterMessage(ref m);
			}
		}

		// whether a client of the display holds the pointer: another client's grab is then refused (AlreadyGrabbed)
		static bool PointerGrabbed()
		{
			// The grab asks for no events, with both modes set to GrabModeAsync (1). Closing the
			// display connection ends any grab this call obtained, so the check leaves no grab of
			// its own behind.
			IntPtr display = XOpenDisplay(IntPtr.Zero);
			int status = XGrabPointer(display, XDefaultRootWindow(display), false, 0, 1, 1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero);
			XCloseDisplay(display);
			return status == 1;
		}

		[DllImport("libX11")] static extern IntPtr XOpenDisplay(IntPtr name);
		[DllImport("libX11")] static extern IntPtr XDefaultRootWindow(IntPtr display);
		[DllImport("libX11")] static extern int XGrabPointer(IntPtr display, IntPtr window, bool ownerEvents, uint eventMask, int pointerMode, int keyboardMode, IntPtr confineTo, IntPtr cursor, IntPtr time);
		[DllImport("libX11")] static extern int XCloseDisplay(IntPtr display);

		// the texts of the toolbar's own commands (the pendant has none)
		static string[] Texts(NToolbar tb)
		{
			System.Collections.Generic.List<string> texts = new System.Collections.Generic.List<string>();
			for (int i = 0; i < tb.Commands.Count; i++)
			{
				if (!string.IsNullOrEmpty(tb.Commands[i].Properties.Text))
					texts.Add(tb.Commands[i].Properties.Text);
			}
			return texts.ToArray();
		}

		/// <summary>
		/// Each field is set in the constructor. The form is disposed before the manager in
		/// Dispose.
		/// </summary>
		readonly Form m_Form;
		readonly NCommandBarsManager m_Manager;
		readonly NMenuBar m_Menu;
		readonly DragBar m_Standard;
		readonly NDockingToolbar m_Format;
		readonly NCommand m_Open;
	}
}
