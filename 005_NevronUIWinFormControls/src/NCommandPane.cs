using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommandPane

	/// <summary>
	/// Represents a collection of NCommands arranges horizontally, vertically or in a horizontally wrapping layout.
	/// </summary>
	public class NCommandPane : NCommandParent, INHookProvider
	{
		#region Fields

		internal Margins m_physMargin;
		internal NCommandParentHook m_Hook;
		internal bool m_LoopEntered;
		internal int m_NumColumns;
		internal bool m_BorderPainted;

		#endregion

		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public NCommandPane()
		{
			m_CommandLayout = CommandLayout.HorizontalWrapping;
			m_BackgroundType = BackgroundType.SolidColor;
			m_CommandStyle = CommandStyle.Image;
			m_physMargin = new Margins(4, 4, 4, 4);
			m_Hook = new NCommandParentHook(this);
			m_NumColumns = 0;
			m_BorderPainted = true;
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Applies a new palette by updating the appearance of the NCommandPane and all it's commands.
		/// </summary>
		public override void ApplyPalette(NPalette palette)
		{
			if (palette != null)
				m_Renderer.m_Palette.Copy(palette);

			NUIManager.UpdateChildControls(this, m_Renderer.m_Palette);

			Invalidate(true);
		}

		/// <summary>
		/// Determines does a command pane change of property is supported.
		/// </summary>
		/// <param name="propName">Property descriptor for the property being changed.</param>
		/// <param name="value">Value for the property being changed.</param>
		/// <returns>True if the a command pane change of property is supported, false otherwise.</returns>
		public override bool CanAcceptPropertyChange(string propName, object value)
		{
			switch (propName)
			{
				case "Style":
					// The Style property is only accepted when it is Image, which matches the
					// style set in the constructor.
					return (CommandStyle)value == CommandStyle.Image;
			}

			return base.CanAcceptPropertyChange(propName, value);
		}

		#endregion

		#region Overridden methods

		/// <summary>
		/// Override OnPaintBackground
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			base.OnPaintBackground (e);

			if (m_BorderPainted == false)
				return;

			Rectangle r = this.ClientRectangle;
			// The rectangle is shrunk by one pixel so the right and bottom border edges are drawn
			// inside the client area.
			r.Width -= 1;
			r.Height -= 1;

			m_Renderer.m_Pen.Color = m_Renderer.m_Palette.m_ColorTable.m_ControlBorder.Color;
			e.Graphics.DrawRectangle(m_Renderer.m_Pen, r);
		}

		/// <summary>
		/// GetCommandSupported
		/// </summary>
		protected override bool GetCommandSupported(LoadType meaning)
		{
			// Hosted controls and window-state commands are not supported in this pane.
			if (meaning == LoadType.ControlHost ||
				meaning == LoadType.WindowState)
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Every command of a pane gets the pane's command size.
		/// </summary>
		protected internal override void MeasureCommand(MeasureCommandEventArgs args)
		{
			args.Size = m_iMinCommandParentSize;
		}

		/// <summary>
		/// CreateLayout
		/// </summary>
		internal override void CreateLayout()
		{
			//set the layout
			m_Layout = new CommandPaneArranger(this);
		}

		/// <summary>
		/// CreateRendererCore
		/// </summary>
		protected override NCommandRenderer CreateRendererCore()
		{
			return new NCommandRendererNoBorder(this);
		}

		/// <summary>
		/// DefaultSize
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				return new Size(24, 24);
			}
		}

		/// <summary>
		/// OnLayout
		/// </summary>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			base.OnLayout(levent);
			m_Layout.Arrange();
		}

		/// <summary>
		/// OnMouseDown
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			if (!NKeyboardManager.IsCreated())
			{
				base.OnMouseDown(e);
				return;
			}

			// Any button other than left ends the loop before normal handling.
			if (e.Button != MouseButtons.Left)
			{
				ExitLoop();
				base.OnMouseDown(e);
				return;
			}

			// The keyboard manager reports which command took the press; a dropped-down command
			// keeps the loop alive so it can handle the click itself.
			NCommand c = NKeyboardManager.OnMouseDown(e);

			//if the command is dropped down give it a chance to process the mouse down
			if (c != null && c.m_VisualState.m_State == CommandState.DroppedDown)
				base.OnMouseDown(e);
			else
			{
				//otherwise exit the loop
				if (m_LoopEntered)
					ExitLoop();
				base.OnMouseDown(e);
			}
		}

		/// <summary>
		/// Override GetMinSize
		/// </summary>
		protected internal override Size GetMinSize()
		{
			Size physSize = m_iMinCommandParentSize;
			int hPhys = m_physMargin.Left + m_physMargin.Right;
			int vPhys = m_physMargin.Top + m_physMargin.Bottom;

			// With no column count or no active commands the minimum is one button plus the
			// margins, which also keeps GetRows from dividing by zero.
			if (m_NumColumns == 0 || m_Commands.Count == 0)
			{
				physSize.Width += hPhys;
				physSize.Height += vPhys;

				return physSize;
			}

			Size retVal = Size.Empty;
			int NumRows = GetRows();

			// Width is columns times button width plus left and right margins; with 24x24 buttons,
			// 3 columns, 7 commands and 4-pixel margins this gives 80 by 80.
			retVal.Width = m_NumColumns * physSize.Width + hPhys;
			retVal.Height = NumRows * physSize.Height + vPhys;
			return retVal;
		}

		/// <summary>
		/// Row count for the column layout, rounded up so a partly filled last row still counts: 7
		/// commands in 3 columns gives 3 rows. Callers must ensure m_NumColumns is not zero.
		/// </summary>
		internal int GetRows()
		{
			float count = m_Commands.Count;
			float columns = m_NumColumns;
			int NumRows = (int)Math.Ceiling(count / columns);
			return NumRows;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Returns the active command at the specified point.
		/// </summary>
		protected internal virtual NCommand HitTest(System.Drawing.Point pt)
		{
			return m_Commands[pt];
		}

		/// <summary>
		/// Hook
		/// </summary>
		[Browsable(false)]
		public NWindowHook Hook
		{
			get
			{
				return m_Hook;
			}
		}

		/// <summary>
		/// Gets whether we have an active message loop going on.
		/// </summary>
		[Browsable(false)]
		public bool LoopEntered
		{
			get
			{
				return m_LoopEntered;
			}
		}

		/// <summary>
		/// Enter our message loop so that we become more aggressive.
		/// </summary>
		public void EnterLoop()
		{
			//don't enter more than once
			if (m_LoopEntered)
				return;

			m_LoopEntered = true;
			NKeyboardManager.Create(this);

			m_Hook.WndProcHook();
			m_Hook.BeginMessageLoop();
		}

		/// <summary>
		/// Exits our message loop
		/// </summary>
		public void ExitLoop()
		{
			//don't exit more than once
			if (m_LoopEntered == false)
				return;

			// The flag is cleared before the hook ends so that a repeated call during teardown
			// returns early.
			m_LoopEntered = false;

			NKeyboardManager.Destroy(this);

			m_Hook.EndMessageLoop();

			// While an animated submenu is open only tooltips are cleared, and the dropped and
			// hovered commands are left as they are.
			if (m_Commands[CommandState.DroppedDown] != null && NCommandBarsManager.m_AnimateMenus)
			{
				NKeyboardManager.ExitToolTips();
				return;
			}

			// The loop is over, so any dropped-down command is closed and any hover highlight
			// removed, leaving no command in a stale state.
			NCommand c = m_Commands[CommandState.DroppedDown];

			if (c != null)
				ClearDropped(c);

			//clean up the hovered command
			NCommand cHov = m_Commands[CommandState.Hovered];

			if (cHov != null)
				ClearHovered(cHov);
		}

		#endregion
	}
	#endregion
}
