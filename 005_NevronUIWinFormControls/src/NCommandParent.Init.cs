namespace Nevron.UI.WinForm.Controls
{
	#region Imports
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	#endregion

	/// <summary>
	/// Initialization of a command parent: its default values and the tools it is made of.
	/// </summary>
	public abstract partial class NCommandParent
	{
		#region Initialization
		/// <summary>
		/// Sets the default values and creates the renderer, the commands and the tools. Derived
		/// parents set their own defaults after calling the base.
		/// </summary>
		protected virtual void InitDefault()
		{
			m_iImageSize = new Size(16, 16);
			m_iMinCommandParentSize = new Size(20, 20);
			m_iMinCommandSize = new Size(4, 4);
			m_iMaxCommandSize = new Size(400, 400);
			m_iArrowWidth = 11;
			m_iDefaultRangeID = -1;
			m_bAllowReset = true;
			m_bAutoDropDownDelay = true;
			m_bShowTooltips = true;
			m_bHasBorder = true;
			m_bDrawBackground = true;
			m_BorderSize = 1;
			m_ThreeDBorderSize = 2;
			m_iCaptionHeight = SystemInformation.ToolWindowCaptionHeight;
			m_BackgroundType = BackgroundType.ControlSpecific;
			m_CommandStyle = CommandStyle.Image;
			m_CommandLayout = CommandLayout.HorizontalSingleRow;

			this.PreInit();
			m_Renderer = this.CreateRendererCore();
			this.CreateCommandCollection();
			this.CreateMouseToolCore();
			m_CustomizeTool = new NCustomizeMouseTool(this);
			this.CreateLayout();
			this.CreateDrag();
			this.CreateKeyTool();
			this.CreateTooltipsCore();
			this.CreateNavigatorCore();
		}
		/// <summary>
		/// Creates the parent's own command collection, when the parent accepts one, and follows
		/// its insertions and removals.
		/// </summary>
		internal virtual void CreateCommandCollection()
		{
			m_Commands = this.CreateCommandsCore();
			m_bMyCommands = (m_Commands != null);
			if(m_Commands == null)
				return;
			m_Commands.AfterInsert += new EventHandler(this.OnAfterInsertCommand);
			m_Commands.AfterRemove += new EventHandler(this.OnAfterRemoveCommand);
		}
		/// <summary>
		/// Creates the keyboard navigation of parents that have one.
		/// </summary>
		internal virtual void CreateNavigatorCore()
		{
		}
		#endregion

		#region Mouse
		protected override void OnMouseDown(MouseEventArgs e)
		{
			if(m_bDesignMode && m_CustomizeTool.OnMouseDown(e))
			{
				base.OnMouseDown(e);
				return;
			}
			m_Mouse.OnMouseDown(e);
			base.OnMouseDown(e);
		}
		#endregion

		#region Properties
		/// <summary>
		/// True while the commands of this parent are customized (moved and dropped by the user).
		/// </summary>
		internal bool IsCustomizing
		{
			get
			{
				return m_Manager != null && NCommandBarsManager.s_bCustomizing;
			}
		}
		/// <summary>
		/// True when this parent or its top-level parent is in the designer.
		/// </summary>
		internal bool IsInDesignMode
		{
			get
			{
				return m_bDesignMode || this.DesignModeHierarchy;
			}
		}
		#endregion

		#region Fields
		internal bool m_bThreeDBorder;
		internal int m_ThreeDBorderSize;
		internal int m_BorderSize;
		internal int m_iCaptionHeight;
		/// <summary>
		/// True while the dropped-down command of this parent is being closed by a click in its menu.
		/// </summary>
		internal bool m_bClosingDroppedDownParent;
		[NonSerialized]
		internal NCustomizeMouseTool m_CustomizeTool;
		#endregion
	}
}
