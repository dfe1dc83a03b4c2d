/*
 * Hosts a grid of NPanel tiles in a UserControl and manages their layout, painting and selection.
 * RearrangePanels places every tile according to the chosen LayoutStrategy and records the row and
 * column counts that the arrow-key moves use to turn a list index into a row and column. Each tile
 * carries a PanelState: psTrack marks the hovered or keyboard-focused tile, psSelected a chosen
 * one, and psTrackSelected both. The mouse handlers and ProcessDialogKey move tiles between these
 * states. SmartInvalidate paints at once unless locked. SelectedItemChanged is raised by clicks,
 * selection keys and DeletePanel, and LayoutChanged by each re-layout.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;

namespace Nevron.Editors
{
	internal class ImageSelector : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Private (unvisible) data members.
		/// </summary>
		protected int           m_nRowCount;
		/// <summary>
		/// Holds the widest row's tile count after layout. It is zero until RearrangePanels has
		/// run, and the row/column conversion divides by it.
		/// </summary>
		protected int           m_nColCount;
		protected bool          m_bAcceptDeleteButton;
		/// <summary>
		/// The order in this list is display order, and the index here is the one used by selection
		/// and keyboard moves.
		/// </summary>
		protected ArrayList		m_arrPanels;	// holds NPanel
		protected Size			m_panelSize;	   // in pixels
		protected Size			m_panelDistance;   // in pixels
		protected LayoutStrategy m_nLayoutStrategy;		
		protected bool			m_bAcceptEnterKey;
		/// <summary>
		/// When true, SmartInvalidate does nothing; ordinary Invalidate calls still repaint.
		/// </summary>
		protected bool          m_bLockInvalidate;
		protected int           m_nMaxRowCount;
		/// <summary>
		/// Read only by the lsHorizontalMaxCol layout, where it is the column count at which rows
		/// wrap.
		/// </summary>
		protected int           m_nMaxColCount;
		protected bool			m_bRespondToKeyboardEvents;
		protected bool			m_bRespondToMouseEvents;
		protected bool			m_bAllowMultipleSelection;

		/// <summary>
		/// Events.
		/// </summary>
		private System.EventHandler SelectedItemChangedHandler;
		/// <summary>
		/// Backing delegates for the two events, combined and removed through the custom accessors
		/// below.
		/// </summary>
		private System.EventHandler LayoutChangedHandler;

		/// <summary>
		/// Private data members.
		/// </summary>
		private System.ComponentModel.Container components = null;


		/// <summary>
		/// Public Constructors.
		/// </summary>

		// default constructor
		public ImageSelector()
		{
			// Defaults are 10x10-pixel tiles, 1-pixel gaps and the horizontal overflow layout.
			this.Init(new Size(10,10),new Size(1,1), LayoutStrategy.lsHorizontalOverflow);
		}
		public ImageSelector(Size panelSize, Size panelDistance, LayoutStrategy layoutStrategy)
		{
			Init(panelSize, panelDistance, layoutStrategy);
		}

		/// <summary>
		/// Public Properties.
		/// </summary>
		
		// flag if multiple selections are allowed
		public bool AllowMultipleSelection
		{
			get { return m_bAllowMultipleSelection; }
			set { m_bAllowMultipleSelection = value; }
		}
		public bool RespondToKeyboardEvents
		{
			get { return m_bRespondToKeyboardEvents; }
			set { m_bRespondToKeyboardEvents = value; }
		}
		public bool RespondToMouseEvents
		{
			get { return m_bRespondToMouseEvents; }
			set { m_bRespondToMouseEvents = value; }
		}
		public bool AcceptDeleteButton
		{
			get { return m_bAcceptDeleteButton; }
			set { m_bAcceptDeleteButton = value; }
		}
		public ArrayList Panels
		{
			// Returns the live list, so callers that add or remove tiles directly must call
			// RearrangePanels themselves.
			get { return m_arrPanels; }
		}
		public bool LockInvalidate
		{
			get { return m_bLockInvalidate; }
			set { m_bLockInvalidate = value; }
		}
		public LayoutStrategy LayoutStrategy
		{
			get { return m_nLayoutStrategy;	}
			// Setting this does not re-lay out the tiles; call RearrangePanels afterwards.
			set { m_nLayoutStrategy = value; }
		}
		public int MaxRowCount
		{
			get { return m_nMaxRowCount; }
			set { m_nMaxRowCount = value; }
		}
		public int MaxColCount
		{
			get { return m_nMaxColCount; }
			set { m_nMaxColCount = value; }
		}
		public bool AcceptEnterKey
		{
			get { return m_bAcceptEnterKey; }
			set { m_bAcceptEnterKey = value; }
		}
		public Size PanelSize
		{
			get 
			{ 
				return m_panelSize; 
			}
			set
			{
				m_panelSize = value;
				// Both size setters re-lay out the grid and repaint immediately.
				this.RearrangePanels();
				this.SmartInvalidate();
			}
		}
		public Size PanelDistance
		{
			get 
			{ 
				return m_panelDistance; 
			}
			set
			{
				m_panelDistance = value;
				this.RearrangePanels();
				this.SmartInvalidate();
			}
		}
		public int SelectedPanelIndex
		{
			get
			{
				NPanel panel;
				// The first tile in psSelected or psTrackSelected wins, giving -1 when there is
				// none.
				for(int i=0; i<m_arrPanels.Count; i++)
				{
					panel = (NPanel)m_arrPanels[i];
					if(panel.PanelState == PanelState.psSelected ||
						panel.PanelState == PanelState.psTrackSelected)
					{
						return i;
					}
				}
				return -1;
			}
			set
			{
				// In single selection this clears every tile first. With multiple selection,
				// ResetSelectedState keeps existing selections, so the index is added to them. An
				// out-of-range value only clears, and no SelectedItemChanged is raised.
				this.ResetSelectedState(null);
				if(value >= 0 && value < m_arrPanels.Count)
				{
					NPanel panel = (NPanel)m_arrPanels[value];
					panel.PanelState = PanelState.psSelected;
				}
			}
		}
		public NPanel SelectedPanel
		{
			get
			{
				NPanel panel;
				for(int i=0; i<m_arrPanels.Count; i++)
				{
					panel = (NPanel)m_arrPanels[i];
					if(panel.PanelState == PanelState.psSelected ||
						panel.PanelState == PanelState.psTrackSelected)
					{
						return panel;
					}
				}
				return null;
			}
			set
			{
				// This marks the matching tile as psSelected. A null value or one that is not in
				// the list clears the selection.
				this.ResetSelectedState(null);
				NPanel panel;
				for(int i=0; i<m_arrPanels.Count; i++)
				{
					panel = (NPanel)m_arrPanels[i];
					if(panel == value)
					{
						panel.PanelState = PanelState.psSelected;
					}
				}
			}
		}

		/// <summary>
		/// Public Methods.
		/// </summary>
		///
		public void SetControlStyles(ControlStyles flag, bool value)
        { 
			// SetStyle is protected on Control; this exposes it, and UpdateStyles applies the
			// change.
			base.SetStyle(flag, value); 
			this.UpdateStyles();
        } 
		public void AddPanel(NPanel panel)
		{
			// The new tile becomes the selection and the grid is re-laid out and repainted, but
			// SelectedItemChanged is not raised.
			m_arrPanels.Add(panel);
			this.SelectedPanelIndex = m_arrPanels.Count-1;
			this.RearrangePanels();
			this.SmartInvalidate();
		}
		public Size GetSize()
		{
			int nMaxRight = 0;
			int nMaxBottom = 0;

			NPanel panel;
			for(int i=0;i<m_arrPanels.Count;i++)
			{
				panel = (NPanel)m_arrPanels[i];
				if(panel.Position.Bottom > nMaxBottom)
					nMaxBottom = panel.Position.Bottom;
				if(panel.Position.Right > nMaxRight)
					nMaxRight = panel.Position.Right;
			}

			// Uses the rightmost and lowest tile edges plus one gap as a trailing margin. For
			// example, two 40-pixel tiles with 2-pixel gaps at x=2 and x=44 give width 84+2=86. An
			// empty list gives just the gap size.
			return new Size(nMaxRight+m_panelDistance.Width, nMaxBottom+m_panelDistance.Height);
		}
		public void SmartInvalidate()
		{
			if(m_bLockInvalidate)
				return;

			// Paints immediately through a Graphics on the window handle instead of waiting for a
			// Paint message. Reading Handle creates the handle if needed, and the empty clip
			// rectangle does not matter because OnPaint redraws every tile.
			Graphics g = Graphics.FromHwnd(this.Handle);
			PaintEventArgs pe = new PaintEventArgs(g, new Rectangle());
			this.OnPaint(null, pe);
			g.Dispose();
			this.Validate();
		}
		public void ResetSelectedState(NPanel currentSelection)
		{
			NPanel panel;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = (NPanel)m_arrPanels[i];
				// With multiple selection only hover marks are removed: psTrack becomes psNormal
				// and psTrackSelected becomes psSelected, so every selection survives.
				if(m_bAllowMultipleSelection)
				{
					switch(panel.PanelState)
					{
					case PanelState.psNormal:
						break;
					case PanelState.psSelected:
						break;
					case PanelState.psTrack:
						panel.PanelState = PanelState.psNormal;
						break;
					case PanelState.psTrackSelected:
						panel.PanelState = PanelState.psSelected;
						break;
					}
				}
				else
				{
					// In single selection every tile except currentSelection returns to psNormal,
					// losing both hover and selection.
					if(panel != currentSelection)
						panel.PanelState = PanelState.psNormal;
				}
			}
		}
		public void RearrangePanels()
		{
			// An unknown strategy places nothing, yet LayoutChanged is still raised.
			switch(m_nLayoutStrategy)
			{
			case LayoutStrategy.lsHorizontalOverflow:
				RearrageHorizontalOverflow();
				break;
            case LayoutStrategy.lsHorizontalMaxCol:
				RearrageHorizontalMaxCol();
                break;
			case LayoutStrategy.lsVertical:
				RearrageVertical();
				break;
			}
			this.OnLayoutChanged();
		}

		/// <summary>
		/// Events
		/// </summary>
		/// 
		public event EventHandler SelectedItemChanged {
         // Synchronized accessors lock on the instance while combining or removing handlers.
         [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] add {
            SelectedItemChangedHandler = (EventHandler)Delegate.Combine(SelectedItemChangedHandler, value);
         }
         [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] remove {
            SelectedItemChangedHandler = (EventHandler)Delegate.Remove(SelectedItemChangedHandler, value);
         }
      }
		public event EventHandler LayoutChanged {
         [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] add {
            LayoutChangedHandler = (EventHandler)Delegate.Combine(LayoutChangedHandler, value);
         }
         [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] remove {
            LayoutChangedHandler = (EventHandler)Delegate.Remove(LayoutChangedHandler, value);
         }
      }

		// Event Handlers
		public virtual void OnPaint(object sender, PaintEventArgs e)
		{
			// create panel bitmap
			Bitmap buffer = new Bitmap(this.m_panelSize.Width, this.m_panelSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
			// One panel-sized buffer is reused: each tile draws into it and the buffer is then
			// copied to that tile's Position. The clip rectangle is not consulted, so every tile
			// is redrawn each time.
			Graphics g = Graphics.FromImage(buffer);
			NPanel panel;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = (NPanel)m_arrPanels[i];

				// ask panel to paint itself on the bitmap 
				panel.PanelPaint(g);

				// copy bitmap on the main control
				e.Graphics.DrawImage(buffer, panel.Position.Left, panel.Position.Top);
			}
			g.Dispose();
			buffer.Dispose();
		}
		

		protected void Init(Size panelSize, Size panelDistance, LayoutStrategy layoutStrategy)
		{
			// Required by the Windows Form Designer
			InitializeComponent();
			m_bRespondToMouseEvents	= true;
			m_bRespondToKeyboardEvents	= true;
			m_panelSize				= panelSize;
			m_panelDistance			= panelDistance;
			m_arrPanels				= new ArrayList();
			m_nMaxRowCount			= 8;
			m_nMaxColCount			= 8;
			m_bAcceptEnterKey       = false;
			m_bLockInvalidate		= false;
			m_bAcceptDeleteButton   = false;
			m_bAllowMultipleSelection = false;

			// Mouse and Paint events go to the public handler methods of this class, while keys
			// arrive through the ProcessDialogKey override.
			this.MouseLeave			+= new System.EventHandler(this.OnMouseLeave);
			this.MouseDown			+= new MouseEventHandler(this.OnMouseDown);
			this.MouseMove			+= new MouseEventHandler(this.OnMouseMove);
			this.Paint				+= new PaintEventHandler(this.OnPaint);
			// Counts stay zero until the first RearrangePanels.
			m_nRowCount				= 0;
			m_nColCount				= 0;
			
			m_nLayoutStrategy = layoutStrategy;
		}
		protected void RearrageVertical()
		{
			NPanel panel;
			// Builds a single column at x = gap width, with each tile one tile height plus one gap
			// below the previous. For example, 40-pixel tiles with 2-pixel gaps land at y=2, 44
			// and 86.
			Size pos = this.m_panelDistance;
			m_nColCount = 1;
			m_nRowCount = 0;
			for(int i=0;i<m_arrPanels.Count;i++)
			{
				panel = (NPanel)m_arrPanels[i];
				panel.Position = new Rectangle( pos.Width,
											    pos.Height,
											    m_panelSize.Width,
											    m_panelSize.Height);
				pos = new Size( pos.Width,
								pos.Height+ m_panelDistance.Height+ m_panelSize.Height);
				panel.Invalidate();
				m_nRowCount++;
			}
		}
		protected void RearrageHorizontalMaxCol()
		{
			NPanel panel;
			Size pos = new Size(m_panelDistance.Width,
								m_panelDistance.Height);

			// m_nRowCount counts wraps, and m_nColCount keeps the widest row. It is updated at
			// each wrap and once more after the loop for the last row.
			m_nColCount = 0;
			m_nRowCount = 0;
			int nColTmp = 0;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				// A tile wraps when it plus one trailing gap would pass the control width, or when
				// the row already holds m_nMaxColCount tiles. Unlike the overflow layout, this
				// test can wrap even before a row's first tile.
				panel = (NPanel)m_arrPanels[i];
		
				// horizontal overflow
				if( ((pos.Width + m_panelDistance.Width + m_panelSize.Width) > base.Width) ||
					nColTmp >= m_nMaxColCount
					)
				{
					pos = new Size(m_panelDistance.Width,
						           pos.Height + m_panelDistance.Height + m_panelSize.Height);
					m_nRowCount++;
					if(nColTmp > m_nColCount)
						m_nColCount = nColTmp;
					nColTmp		= 0;
				}
				
				panel.Position = new Rectangle( pos.Width,
												pos.Height,
												m_panelSize.Width,
												m_panelSize.Height);
				pos = new Size( pos.Width + m_panelDistance.Width + m_panelSize.Width,
								pos.Height);
				nColTmp++;
				panel.Invalidate();			
			}
			if(nColTmp > m_nColCount)
				m_nColCount = nColTmp;
		}
		protected void RearrageHorizontalOverflow()
		{
			NPanel panel;
			Size pos = new Size(m_panelDistance.Width,
								m_panelDistance.Height);

			m_nColCount = 0;
			m_nRowCount = 0;
			int nColTmp = 0;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				// A tile wraps only when it plus a trailing gap would pass the width and the row
				// already has a tile, so each row holds at least one. For example, with width 100,
				// 40-pixel tiles and 2-pixel gaps, tiles go at x=2 and 44. The third would need
				// 86+2+40=128 > 100, so it starts a new row at y=44, giving 2 columns and a row
				// count of 1.
				panel = (NPanel)m_arrPanels[i];
		
				// horizontal overflow
				if( ((pos.Width + m_panelDistance.Width + m_panelSize.Width) > base.Width) &&
					nColTmp != 0
				  )
				{
					pos = new Size(m_panelDistance.Width,
						           pos.Height + m_panelDistance.Height + m_panelSize.Height);
					m_nRowCount++;
					if(nColTmp > m_nColCount)
						m_nColCount = nColTmp;
					nColTmp		= 0;
				}
				
				panel.Position = new Rectangle( pos.Width,
												pos.Height,
												m_panelSize.Width,
												m_panelSize.Height);
				pos = new Size( pos.Width + m_panelDistance.Width + m_panelSize.Width,
								pos.Height);
				nColTmp++;
				panel.Invalidate();			
			}
			if(nColTmp > m_nColCount)
				m_nColCount = nColTmp;
		}
		public void DeletePanel(int nIndex)
		{
			// RemoveAt throws for an index outside the list. The tile now at the same index
			// becomes selected, or the previous one if the last was removed; for example, deleting
			// index 2 of 3 selects index 1. An emptied list leaves nothing selected, and the
			// removed tile is not disposed here.
			m_arrPanels.RemoveAt(nIndex);
			if(nIndex >= m_arrPanels.Count)
				nIndex--;
            if(nIndex >= 0)
			{
				NPanel panel = (NPanel)m_arrPanels[nIndex];
				this.ResetSelectedState(null);
				panel.PanelState = PanelState.psSelected;
			}
			this.RearrangePanels();
			Invalidate();
			// Raised whether or not a tile remains.
			this.OnSelectedItemChanged();
		}
		protected void OnSelectedItemChanged()
		{
			if(SelectedItemChangedHandler != null)
				SelectedItemChangedHandler(this, new EventArgs());
		}
		protected void OnLayoutChanged()
		{
			if(LayoutChangedHandler != null)
				LayoutChangedHandler(this, new EventArgs());
		}
		public void OnMouseLeave(object sender, EventArgs e)
		{
			if(!m_bRespondToMouseEvents)
				return;

			NPanel panel;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = (NPanel)m_arrPanels[i];
				// Leaving the control drops hover marks: psTrack becomes psNormal and
				// psTrackSelected becomes psSelected, while plain selections stay.
				if(panel.PanelState != PanelState.psSelected &&
				   panel.PanelState != PanelState.psTrackSelected)
					panel.PanelState	= PanelState.psNormal;
				if(panel.PanelState	== PanelState.psTrackSelected)
					panel.PanelState	= PanelState.psSelected;
			}
			this.SmartInvalidate();
		}
		public void OnMouseMove(object sender, MouseEventArgs e)
		{
			if(!m_bRespondToMouseEvents)
				return;

			NPanel panel;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = (NPanel)m_arrPanels[i];
				// The tile under the pointer gains the track mark on top of its selection state,
				// and every other tile loses it.
				if(panel.IsPointInPanel( new Point(e.X, e.Y)))
				{
					if(panel.PanelState == PanelState.psNormal)
						panel.PanelState =PanelState.psTrack;
					if(panel.PanelState == PanelState.psSelected)
						panel.PanelState =PanelState.psTrackSelected;
				}
				else
				{
					if(panel.PanelState == PanelState.psTrackSelected)
						panel.PanelState = PanelState.psSelected;
					if(panel.PanelState == PanelState.psTrack)
						panel.PanelState = PanelState.psNormal;
				}
			}
			this.SmartInvalidate();
		}
		protected override bool ProcessDialogKey(System.Windows.Forms.Keys KeyCode)
		{
            // When keyboard handling is off, the key goes straight to the base class.
            if(true != m_bRespondToKeyboardEvents)
				return base.ProcessDialogKey(KeyCode); 
			NPanel trackPanel = this.GetTrackPanel();
			PanelState trackState = PanelState.psTrack;
			bool bRepaint		= false;
			bool bSmartRepaint  = true;
			bool bSelChanged	= false;

			// With no tracked or selected tile, the key only puts the track mark on tile 0 and is
			// reported as not handled.
			if(trackPanel == null)
			{
				if(m_arrPanels.Count > 0)
					((NPanel)m_arrPanels[0]).PanelState = PanelState.psTrack;
				SmartInvalidate();
				return false;
			}
			// Arrow keys move the track mark, Space and Enter select the tracked tile, Delete
			// removes it, and the paging keys do nothing here.
			switch(KeyCode)
			{
			case Keys.Up:
				bRepaint = true;
				trackPanel = this.MoveTrackPanelUp(trackPanel);
				trackState = trackPanel.UpgradedTrackState();
				break;
			case Keys.Down:
				bRepaint = true;
				trackPanel = this.MoveTrackPanelDown(trackPanel);
				trackState = trackPanel.UpgradedTrackState();
				break;
			case Keys.Left:
				bRepaint = true;
				trackPanel = this.MoveTrackPanelLeft(trackPanel);
				trackState = trackPanel.UpgradedTrackState();
				break;
			case Keys.Right:
				bRepaint = true;
				trackPanel = this.MoveTrackPanelRight(trackPanel);
				trackState = trackPanel.UpgradedTrackState();
				break;
			case Keys.Space:
				{
					bRepaint = true;
					trackState = PanelState.psTrackSelected;

					// With multiple selection, Space toggles the tracked tile through
					// TogglePanelState; otherwise it simply selects it.
					if(m_bAllowMultipleSelection)
					{
						this.RemoveTrackState();
						trackState = trackPanel.TogglePanelState();
					}
					else
					{
						trackState = PanelState.psTrackSelected;
					}
					bSelChanged = true;
				}
				break;
			case Keys.Enter:
				if(m_bAcceptEnterKey)
				{
					bRepaint = true;
					trackState = PanelState.psTrackSelected;
					bSelChanged = true;
				}
				break;
			case Keys.Delete:
				// The tracked tile is removed, and its successor, or its predecessor if it was
				// last, gets the selection. Because the layout changed, a full Invalidate replaces
				// SmartInvalidate. An emptied list leaves trackPanel null with bRepaint false, so
				// the state block below is skipped.
				if(m_bAcceptDeleteButton && trackPanel != null)
				{
					// 1. get the index of the selected item
					int nIndex = this.GetPanelIndex(trackPanel);

					// 2. delete the selected item
					m_arrPanels.RemoveAt(nIndex);
					if(nIndex >= m_arrPanels.Count)
						nIndex--;
					if(nIndex >= 0)
					{
						trackPanel = (NPanel)m_arrPanels[nIndex];
						bRepaint = true;
					}
					else
					{
						bRepaint = false;
						trackPanel = null;
					}
					bSelChanged = true;
					bSmartRepaint = false;
					trackState = PanelState.psSelected;
					this.RearrangePanels();
				}
				break;
			case Keys.PageUp:
				break;
			case Keys.PageDown:
				break;
			case Keys.End:
				break;
			case Keys.Home:
				break;
			}
			if(bRepaint)
			{
				// In single selection a selection change clears every tile; otherwise the current
				// selection is kept while the other tiles are reset.
				if(bSelChanged)
					this.ResetSelectedState(null);
				else
					this.ResetSelectedState(this.SelectedPanel);
				if(m_bAllowMultipleSelection)
				{
					this.RemoveTrackState();
					trackPanel.PanelState = trackState;
				}
				else
				{
					// In single selection, moving onto the selected tile marks it psTrackSelected.
					// Elsewhere, the selected tile's track flag is dropped and trackState goes to
					// the tracked tile.
					if( this.SelectedPanel == trackPanel)
						trackPanel.PanelState = PanelState.psTrackSelected;
					else					
					{
						this.RemoveTrackState();
						trackPanel.PanelState = trackState;
					}
				}
			}
			
			if(bSmartRepaint)
				SmartInvalidate();
			else
				Invalidate();
			
			if(bSelChanged)
				this.OnSelectedItemChanged();

			// A key that changed the tiles is consumed here and not passed to the base handling;
			// any other key is passed on.
			return ((bRepaint) ? false : base.ProcessDialogKey(KeyCode));
		}
		public NPanel MoveTrackPanelUp(NPanel currentTrackPanel)
		{
			int nIndex = GetPanelIndex(currentTrackPanel);

			int r=0,c=0;
			GetPanelRowColFromIndex(nIndex, ref r, ref c);
			// The row wraps from 0 to m_nRowCount, the last row in horizontal layouts. For
			// example, with 5 tiles in 3 columns, tile 1 goes up to index 4, while tile 2 maps to
			// 5, past the end, which becomes 0.
			r--;
			if(r < 0)
				r = m_nRowCount;
			
			nIndex = GetPanelIndexFromRowCol(r,c);
			return (NPanel)m_arrPanels[nIndex];
		}
		public NPanel MoveTrackPanelDown(NPanel currentTrackPanel)
		{
			int nIndex = GetPanelIndex(currentTrackPanel);

			int r=0,c=0;
			GetPanelRowColFromIndex(nIndex, ref r, ref c);
			// Past m_nRowCount the row wraps to 0. With 5 tiles in 3 columns, tile 2 maps to the
			// empty slot 5, which becomes tile 0.
			r++;
			if(r > m_nRowCount)
				r = 0;
			
			nIndex = GetPanelIndexFromRowCol(r,c);
			return (NPanel)m_arrPanels[nIndex];
		}
		public NPanel MoveTrackPanelLeft(NPanel currentTrackPanel)
		{
			int nIndex = GetPanelIndex(currentTrackPanel);

			int r=0,c=0;
			GetPanelRowColFromIndex(nIndex, ref r, ref c);
			c--;
			// Column 0 wraps to the last column of the previous row. From tile 0 this gives index
			// -1, which becomes the last tile.
			if(c < 0)
			{
				c = m_nColCount - 1;
				r--;
			}

			nIndex = GetPanelIndexFromRowCol(r,c);
			return (NPanel)m_arrPanels[nIndex];
		}
		public NPanel MoveTrackPanelRight(NPanel currentTrackPanel)
		{
			int nIndex = GetPanelIndex(currentTrackPanel);

			int r=0,c=0;
			GetPanelRowColFromIndex(nIndex, ref r, ref c);
			c++;
			// The test is c > m_nColCount, so c can reach m_nColCount, and r*cols+cols is the next
			// row's first index, the same tile a wrap gives. Past the last tile the index becomes
			// 0.
			if(c > m_nColCount)
			{
				c = 0;
				r++;
			}
			nIndex = GetPanelIndexFromRowCol(r,c);
			return (NPanel)m_arrPanels[nIndex];
		}
		protected void RemoveTrackState()
		{
			NPanel panel;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = (NPanel)m_arrPanels[i];
				// Only psTrackSelected is demoted, to psSelected; psTrack tiles keep their mark.
				if(panel.PanelState == PanelState.psTrackSelected)
					panel.PanelState = PanelState.psSelected;
			}
		}
		protected void SetPanelState(NPanel panel, PanelState nPanelState)
		{
			// Single selection assigns the state directly. With multiple selection, selecting an
			// already selected tile turns it into psTrack, so a click toggles it off while it
			// stays hovered.
			if(!m_bAllowMultipleSelection)
			{
				panel.PanelState = nPanelState;
				return;
			}
				
			// multiple selection is active
			if(nPanelState == PanelState.psSelected ||
				nPanelState == PanelState.psTrackSelected)
			{
				switch(panel.PanelState) 
				{
				case PanelState.psSelected:
					panel.PanelState = PanelState.psTrack;
					break;
				case PanelState.psTrackSelected:
					panel.PanelState = PanelState.psTrack;
					break;
				case PanelState.psTrack:
				default:
					panel.PanelState = nPanelState;
					break;
				}
			}
			else
				panel.PanelState = nPanelState;
		}
		public void OnMouseDown(object sender, MouseEventArgs e)
		{
			if(!m_bRespondToMouseEvents)
				return;
			NPanel panel;
			bool bSelChanged = false;
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = (NPanel)m_arrPanels[i];
				if(panel.IsPointInPanel( new Point(e.X, e.Y)))
				{
					// Every tile containing the point is reset and selected. A click between tiles
					// changes no state and raises no event.
					this.ResetSelectedState(panel);
					this.SetPanelState(panel, PanelState.psTrackSelected);
					bSelChanged = true;
				}
			}
			this.SmartInvalidate();
			if(bSelChanged)
				this.OnSelectedItemChanged();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the designer container is disposed here; the tiles in m_arrPanels are not.
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Protected methods.
		/// </summary>
		protected void GetPanelRowColFromIndex(int nIndex, ref int nRow, ref int nCol)
		{
			// Requires m_nColCount > 0, which holds once a layout has run over at least one tile.
			// For example, index 4 with 3 columns gives row 1, column 1.
			nRow = nIndex / m_nColCount;
			nCol = nIndex - nRow * m_nColCount;
		}
		protected int GetPanelIndexFromRowCol(int nRow, int nCol)
		{
			// Out-of-range results wrap: below 0 gives the last tile, and at or past the end gives
			// tile 0.
			int nIndex = nRow * m_nColCount + nCol;
			if(nIndex < 0)
				nIndex = m_arrPanels.Count-1;
			if(nIndex >= m_arrPanels.Count)
				nIndex = 0;
			return nIndex;
		}
		protected int GetPanelIndex(NPanel searchPanel)
		{
			NPanel panel;
			// Compares references and gives -1 when the tile is not in the list.
			for(int i=0;i<m_arrPanels.Count;i++)
			{
				panel = (NPanel)m_arrPanels[i];
				if(searchPanel == panel)
					return i;
			}
			return -1;
		}
		protected NPanel GetTrackPanel()
		{
			NPanel panel;
			// A tile with the track mark is preferred; otherwise the first psSelected tile is
			// returned, and null when neither exists.
			for(int i=0;i<m_arrPanels.Count;i++)
			{
				panel = (NPanel)m_arrPanels[i];
				if(panel.PanelState == PanelState.psTrack ||
					panel.PanelState == PanelState.psTrackSelected)
					return panel;
			}

			for(int i=0;i<m_arrPanels.Count;i++)
			{
				panel = (NPanel)m_arrPanels[i];
				if(panel.PanelState == PanelState.psSelected)
					return panel;
			}
			return null;
		}

		/// <summary>
		/// Windows Form Designer generated code
		/// </summary>
		private void InitializeComponent()
		{
			this.Name = "NImageSelector";
			this.Size = new System.Drawing.Size(229, 205);
		}
	}
}
