using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A command that hosts a control (a combo box, a list, a colour pane...) inside its parent.
	/// The control is added to the parent when the command is placed.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	public class NControlHostCommand : NCommand
	{
		#region Constructors
		public NControlHostCommand()
		{
			m_Kind = LoadType.ControlHost;
			m_ExceedBounds = ExceedBoundsLogic.Resize;
			m_iPrefWidth = 100;
			m_iPrefHeight = 22;
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Sets the hosted control; the previous one is taken out of the parent.
		/// </summary>
		public virtual void SetControl(Control control)
		{
			if(m_Control == control)
				return;

			if(m_Control != null)
			{
				m_Control.HandleCreated -= new EventHandler(OnControlHandleCreated);
				if(m_Control.Parent != null)
					m_Control.Parent.Controls.Remove(m_Control);
				if(m_Window != null)
					m_Window.ReleaseHandle();
			}

			m_Control = control;
			if(m_Control == null)
				return;

			m_Control.Size = new Size(m_iPrefWidth, m_iPrefHeight);
			m_Control.HandleCreated += new EventHandler(OnControlHandleCreated);
			if(m_Control.IsHandleCreated)
				OnControlHandleCreated(m_Control, EventArgs.Empty);
			UpdateParent(true, UpdateScope.Total);
		}
		#endregion

		#region Overrides
		protected override void Dispose(bool disposing)
		{
			if(disposing && m_Control != null)
			{
				if(m_Control.Parent != null)
					m_Control.Parent.Controls.Remove(m_Control);
				if(m_Window != null)
					m_Window.ReleaseHandle();
				m_Control.Dispose();
				m_Control = null;
			}
			base.Dispose(disposing);
		}
		/// <summary>
		/// Places the command and moves the hosted control into the parent at the same spot.
		/// </summary>
		protected internal override void SetLocation(Point pt)
		{
			base.SetLocation(pt);
			if(m_Control == null || m_Parent == null)
				return;

			if(m_Control.Parent != m_Parent)
				m_Parent.Controls.Add(m_Control);
			m_Control.Location = pt;
			m_Control.Visible = m_VisualState.m_bVisible;
		}
		protected internal override void SetVisibility(bool visible, bool defaultAlso)
		{
			base.SetVisibility(visible, defaultAlso);
			if(m_Control != null && m_Control.Parent != null)
				m_Control.Visible = visible;
		}
		protected internal override void SetEnabled(bool value)
		{
			base.SetEnabled(value);
			if(m_Control != null)
				m_Control.Enabled = value;
		}
		/// <summary>
		/// A hovered host that can take the focus gives it to its control.
		/// </summary>
		protected internal override void OnSelect()
		{
			base.OnSelect();
			if(m_bCanFocus && m_Control != null && m_Control.CanFocus)
				m_Control.Focus();
		}
		protected internal override void OnMeasure(MeasureCommandEventArgs args)
		{
			args.m_Size = new Size(m_iPrefWidth, m_iPrefHeight);
			base.OnMeasure(args);
		}
		/// <summary>
		/// The page of a hosted control: its size, text and bounds logic.
		/// </summary>
		public override NPropertyPage PropertyPage
		{
			get
			{
				NControlHostCommandPropertyPage page = new NControlHostCommandPropertyPage();
				page.SetCommand(this);
				return page;
			}
		}
		#endregion

		#region Internal
		internal virtual void OnMouseDown(MouseEventArgs e)
		{
			if(m_bCanFocus && m_Control != null && m_Control.CanFocus)
				m_Control.Focus();
			if(m_bExecuteOnMouseDown)
				PerformClick();
		}
		internal virtual void OnMouseUp(MouseEventArgs e)
		{
			if(!m_bExecuteOnMouseDown)
				PerformClick();
		}
		internal virtual void OnKeyDown(Keys key)
		{
			if(m_Control != null && m_Control.CanFocus)
				m_Control.Focus();
		}
		/// <summary>
		/// Filters a message of the hosted control; true consumes it. In design mode the mouse
		/// messages are consumed so that the control is selected as a command, not used.
		/// </summary>
		internal virtual bool FilterControlMessage(ref Message m)
		{
			return m_bDesignMode && m.Msg >= WM_MOUSEFIRST && m.Msg <= WM_MOUSELAST;
		}
		private void OnControlHandleCreated(object sender, EventArgs e)
		{
			m_bDesignMode = DesignMode;
			if(!m_bDesignMode)
				return;
			if(m_Window == null)
				m_Window = new ControlHostNativeWindow(this);
			m_Window.AssignHandle(m_Control.Handle);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets whether the hosted control has the focus.
		/// </summary>
		[Browsable(false)]
		public bool Focused
		{
			get
			{
				return m_Control != null && m_Control.ContainsFocus;
			}
		}
		/// <summary>
		/// Gets or sets the text of the hosted control.
		/// </summary>
		[Browsable(false)]
		public virtual string ControlText
		{
			get
			{
				return m_Control != null ? m_Control.Text : "";
			}
			set
			{
				if(m_Control != null)
					m_Control.Text = value;
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the preffered width of the hosted control."), DefaultValue(100)]
		public int PrefferedWidth
		{
			get
			{
				return m_iPrefWidth;
			}
			set
			{
				m_iPrefWidth = value;
				if(m_Control != null)
					m_Control.Width = value;
				UpdateParent(true, UpdateScope.Total);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the preffered height of the hosted control."), DefaultValue(22)]
		public int PrefferedHeight
		{
			get
			{
				return m_iPrefHeight;
			}
			set
			{
				m_iPrefHeight = value;
				if(m_Control != null)
					m_Control.Height = value;
				UpdateParent(true, UpdateScope.Total);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets what happens when the hosted control does not fit in its parent."), DefaultValue(ExceedBoundsLogic.Resize)]
		public ExceedBoundsLogic ExceedBoundsLogic
		{
			get
			{
				return m_ExceedBounds;
			}
			set
			{
				m_ExceedBounds = value;
				UpdateParent(true, UpdateScope.Total);
			}
		}
		#endregion

		#region Fields
		private const int WM_MOUSEFIRST = 0x0200;
		private const int WM_MOUSELAST = 0x020D;

		[NonSerialized]
		internal Control m_Control;
		[NonSerialized]
		internal ControlHostNativeWindow m_Window;
		internal ExceedBoundsLogic m_ExceedBounds;
		internal int m_iPrefWidth;
		internal int m_iPrefHeight;
		internal bool m_bCanFocus;
		[NonSerialized]
		internal bool m_bDesignMode;
		#endregion
	}
}
