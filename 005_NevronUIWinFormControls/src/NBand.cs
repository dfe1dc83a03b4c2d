/*
 * Provides the bands of a panel bar. Each band is a user control with a caption button docked at
 * its top and a container panel that takes every other child added at run time. Clicking a
 * collapsed caption expands that band: the bar may cancel through its expanding event, the old and
 * new bands swap states, the bar re-arranges them and then fires its expanded event. An animated
 * path instead shrinks the expanded band and grows the clicked one step by step on the control's
 * thread. A collection keeps the bar's band list and its Controls in step, and two palettes set
 * default colors for the bar and for tab controls.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NPanelBarDefaultPalette

	[Serializable]
	internal class NPanelBarDefaultPalette : NUIPalette
	{
		#region Constructors	

		public NPanelBarDefaultPalette()
		{
		}

		#endregion
	
		#region Overrides

		/// <summary>
		/// Runs after base.Init, so each value set here replaces whatever the base set for the same
		/// entry.
		/// </summary>
		protected internal override void Init()
		{
			base.Init();

			// Scheme 0 uses system colors. The pressed pair is the highlight color, and the
			// highlight and checked pairs are blends of Highlight with ControlLightLight at the
			// given weights.
			if (m_Scheme == 0)
			{
				m_ColorTable.m_PressedLight.DefaultColor = m_ColorTable.m_PressedDark.DefaultColor = SystemColors.Highlight;
				m_ColorTable.m_HighlightText.DefaultColor = SystemColors.HighlightText;
				m_ColorTable.m_HighlightLight.DefaultColor = m_ColorTable.m_HighlightDark.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 180);
				m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_CheckedDark.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 150);
			}
			else
			{
				// Other schemes copy each Light entry into its Dark partner, both default and
				// custom color, so both sides of a pair match.
				m_ColorTable.m_PressedDark.DefaultColor = m_ColorTable.m_PressedLight.DefaultColor;
				m_ColorTable.m_PressedDark.CustomColor = m_ColorTable.m_PressedLight.CustomColor;

				// The checked default comes from the dark entry's LightLight shade, and its custom
				// color is copied as it is.
				m_ColorTable.m_CheckedLight.DefaultColor = m_ColorTable.m_CheckedDark.LightLight;
				m_ColorTable.m_CheckedLight.CustomColor = m_ColorTable.m_CheckedDark.CustomColor;
				// The order matters. m_CheckedLight is filled first, then m_CheckedDark copies it, so the
				// pair ends up equal.
				m_ColorTable.m_CheckedDark.DefaultColor = m_ColorTable.m_CheckedLight.DefaultColor;
				m_ColorTable.m_CheckedDark.CustomColor = m_ColorTable.m_CheckedLight.CustomColor;
				m_ColorTable.m_HighlightDark.DefaultColor = m_ColorTable.m_HighlightLight.DefaultColor;
				m_ColorTable.m_HighlightDark.CustomColor = m_ColorTable.m_HighlightLight.CustomColor;
			}
		}

		#endregion
	}

	#endregion

	#region NUI Controls 	


	#region NTabControlPalette
    [Serializable]
    public class NTabControlPalette : NUIPalette
    {
        #region Constructors

        public NTabControlPalette()	{}

        #endregion

        #region Overrides

        protected internal override void Init()
        {
            base.Init();
            // Only scheme 0 with theming enabled changes anything. The control and border defaults
            // are then read from the visual-style theme for the "TAB" class. Every other case
            // keeps what base.Init set.
            if (m_Scheme != 0)
                return;
            
            if(m_ThemeEnabled)
            {
                m_ColorTable.m_Control.DefaultColor = NUIRenderer.GetThemeColor(IntPtr.Zero, "TAB", 9, 1, 3821);
                m_ColorTable.m_Border.DefaultColor = NUIRenderer.GetThemeColor(IntPtr.Zero, "TAB", 1, 1, 3822);
            }
        }
        #endregion
    }
	#endregion 
	
	#region NBand

	[ DesignerAttribute( typeof( NBandDesigner ) ) ]
	[ ToolboxItem( false ) ]
	public class NBand : System.Windows.Forms.UserControl, INImageListProvider
	{
		#region Constructors

		/// <summary>
		/// The caption button is created and parented here, so its height follows m_CaptionHeight,
		/// which is set just before. Parenting it raises OnControlAdded, and that handler skips the
		/// caption button.
		/// </summary>
		public NBand()
		{
			//NOTE: child control resizing flicker fix		
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);

			m_CaptionHeight = 22;
			m_TextAlign = System.Windows.Forms.HorizontalAlignment.Left;

			m_CaptionButton = new NBandCaptionButton();
			m_CaptionButton.Height = m_CaptionHeight;
			m_CaptionButton.Dock = System.Windows.Forms.DockStyle.Top;
			m_CaptionButton.Parent = this; 
		}

		#endregion
	
		#region Overrides

		/// <summary>
		/// SendToBack puts the caption last in docking order, so it docks first and stays above the
		/// container panel.
		/// </summary>
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad (e);
			m_CaptionButton.Click += new EventHandler(OnCaptionButtonClick);
			m_CaptionButton.SendToBack();
		}

		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged (e);
			
			if(Parent == null)
				return;

			// The caption layout is measured only once the band has a parent.
			m_CaptionButton.m_Info.Measure();
		}

		/// <summary>
		/// Outside design mode, every child other than the caption and the container is moved into
		/// the container panel, which is created on first need. Adding a child to the container
		/// takes it out of the band, because a control has one parent. The new container is
		/// assigned before it is added, so the nested call skips it.
		/// </summary>
		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded (e);

			//skip caption button and container panel
			if(e.Control == m_CaptionButton || e.Control == m_Container)
				return;

			//send caption button to back - not in the editor
			m_CaptionButton.SendToBack();

			if(DesignMode)
				return;

			if( m_Container == null )
			{
				m_Container = new NBandContainerPanel();
				Controls.Add(m_Container);
			}

			m_Container.Controls.Add( e.Control );
		}
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public System.Windows.Forms.ImageList ImageList
		{
			get
			{
				if( Parent == null )
					return null; 

				// The parent is cast to NPanelBar, so a parent of any other type throws here. The
				// setter always throws.
				return ((NPanelBar)this.Parent).m_ImageList;
			}
			set
			{
				throw new ArgumentException( "You may not set the ImageList of a NBand object directly. Use its parent PanelBar instead." );
			}
		}

		#endregion

		#region Internals

		internal NBandCaptionButton CaptionButton
		{
			get
			{
				return m_CaptionButton;
			}
		}
		/// <summary>
		/// Does nothing without an NPanelBar parent or when the expanding handler sets Cancel.
		/// Between BeginUpdate and EndUpdate, the previously expanded band is marked collapsed and
		/// this one expanded, and the bar lays them out. The captions are then reset: the old one
		/// to Default, this one to Pressed. The expanded event receives the same args object as the
		/// expanding event.
		/// </summary>
		protected internal virtual void Expand()
		{
			NPanelBar panelBar = Parent as NPanelBar;
			if(panelBar == null)
				return; 
			NBandCancelEventArgs args = new NBandCancelEventArgs(this);
			panelBar.OnBandExpanding(args);
			if(args.Cancel)
				return; 

			NControlHelper.BeginUpdate(panelBar);
			
			NBand lBand = panelBar.GetExpandedBand();
			if(lBand != null)
					lBand.m_State = BandState.Collapsed;
			
			this.m_State = BandState.Expanded;
			
			panelBar.ArrangeBands();
			
			if(lBand != null)					
				lBand.m_CaptionButton.State = InteractiveState.Default;

			m_CaptionButton.State = InteractiveState.Pressed;
			NControlHelper.EndUpdate(panelBar, true);
			new NBandEventArgs(this);
			panelBar.OnBandExpanded(args);
		}
		
		/// <summary>
		/// Gives the bar's height minus every caption height, with this band's own caption added
		/// back, minus the margin on both sides. Example: bar 300, three captions of 22, margin 2:
		/// 300 - 66 + 22 - 4 = 252. The result is never below this band's caption height. Every
		/// child of the bar is cast to NBand.
		/// </summary>
		protected internal virtual int GetExpandHeight()
		{
			NPanelBar panelBar = Parent as NPanelBar;
			if( panelBar == null )
				return 0;
			int lBandsHeight = 0; 
			int lCount = panelBar.Controls.Count;
			for(int i = 0; i < lCount; i++)
			{
				NBand lBand = (NBand)panelBar.Controls[i];
				lBandsHeight += lBand.CaptionHeight;
			}
			int lPadding = panelBar.m_Margin*2;
			int lHeight = panelBar.Height - lBandsHeight + CaptionHeight - lPadding;
			return Math.Max(m_CaptionHeight, lHeight);
		}

		/// <summary>
		/// With no band expanded, this band is simply marked expanded and laid out, with no
		/// animation. Otherwise a new thread starts the animation through Invoke, and that thread
		/// blocks until the animation ends.
		/// </summary>
		internal void AnimateExpand()
		{
			NBand lBand = ((NPanelBar)Parent).GetExpandedBand();

			if(lBand == null)
			{
				m_State = BandState.Expanded;

				((NPanelBar)Parent).ArrangeBands();
				
				return;
			}

			System.Threading.Thread.Sleep(0);
			
			// The steps change the bands' bounds, so they run on the bar's thread.
			System.Threading.ThreadStart lThreadStart = new System.Threading.ThreadStart(delegate { Invoke(new MethodInvoker(PerformExpandAnimation)); });
			
			System.Threading.Thread thread = new System.Threading.Thread(lThreadStart);

			thread.Start();
		}
			
		internal void PerformExpandAnimation()
		{
			// The animation needs an expanded band to exist. Auto-scroll is off in both container
			// panels while heights change and is switched back on at the end.
			NBand lBand = ((NPanelBar)Parent).GetExpandedBand();
			ContainerPanel.AutoScroll = false;
			lBand.ContainerPanel.AutoScroll = false;
			// The bar's layout would put each step's heights back, so it waits for the new states.
			Parent.SuspendLayout();

			int lIndexOfExp = Parent.Controls.IndexOf(lBand);
			int lIndexOfColl = Parent.Controls.IndexOf(this);

			// Step size per frame is 5 pixels times |exp - coll - 1|, at least once. With the
			// expanded band at index 0 and the clicked one at index 3 that is 5 * |0 - 3 - 1| = 20
			// pixels; the band just above the expanded one steps 5 pixels.
			int lDiff = 5 * Math.Max(1, Math.Abs(lIndexOfExp - lIndexOfColl - 1));

			while(lBand.Height > lBand.m_CaptionHeight + 1)
			{
				// The last step is clamped so the shrinking band stops exactly one pixel above its
				// caption height. Example: height 252, caption 22, step 20: after eleven steps the
				// height is 32, and 32 - 20 would be 12, so the step becomes 32 - 22 - 1 = 9 and
				// the height ends at 23.
				if(lBand.Height - lDiff <= lBand.m_CaptionHeight + 1)
					lDiff = lBand.Height - lBand.m_CaptionHeight - 1;

				// When this band has the higher index, every control from this band down to just
				// after the expanded one moves up by the step. Otherwise the controls after this
				// band, up to and including the expanded one, move down by the step.
				if(lIndexOfColl > lIndexOfExp)
				{
					//collapse the expanded band
					lBand.Height -= lDiff;
					//expand the clicked band
					Height += lDiff;
			
					for(int i = lIndexOfColl; i > lIndexOfExp; i--)
					{
						Control lCurr = Parent.Controls[i];
						lCurr.Location = new Point(lCurr.Location.X, lCurr.Location.Y - lDiff);
					}
				}
				else
				{
					for(int i = lIndexOfColl + 1; i <= lIndexOfExp; i++)
					{
						Control lCurr = Parent.Controls[i];
						lCurr.Location = new Point(lCurr.Location.X, lCurr.Location.Y + lDiff);
					}

					//collapse the expanded band
					lBand.Height -= lDiff;
					//expand the clicked band
					Height += lDiff;
				}
			}

			// The states change only after the loop. ResumeLayout then lays the bar out with the
			// final states, and both captions repaint because their borders depend on those
			// states.
			m_State = BandState.Expanded;
			lBand.m_State = BandState.Collapsed;
			Parent.ResumeLayout();
			this.m_CaptionButton.Refresh();
			lBand.m_CaptionButton.Refresh();
			
			ContainerPanel.AutoScroll = true;
			lBand.ContainerPanel.AutoScroll = true;
			
			System.Threading.Thread.Sleep(0);

			return;
		}
			
		/// <summary>
		/// Only a collapsed band reacts to its caption, and it uses Expand, not the animated path.
		/// </summary>
		private void OnCaptionButtonClick(object sender, EventArgs e)
		{
			if(m_State == BandState.Collapsed)
				Expand();
		}

		#endregion

		#region Properties

		[Browsable( false )]
		public NBandContainerPanel ContainerPanel 
		{
			// Created lazily on first access. m_Container is assigned before Controls.Add, so
			// OnControlAdded recognizes and skips it.
			get
			{
				if( m_Container == null )
				{
					m_Container = new NBandContainerPanel();
					Controls.Add(m_Container);					
				}

				return m_Container;
			}
		}
		[
		Category("Nevron.Band"),
		Description("Gets or sets the description for a NBand object. The description will appear as a tooltip as the user moves the mouse over the caption of the band."),
		DefaultValue(null)
		]
		public string Description
		{
			get
			{
				return m_Description;
			}
			set
			{
				m_Description = value;
			}
		}
		[ 
		Browsable(false), 
		DefaultValue(BandState.Collapsed) 
		]
		public BandState State
		{
			get
			{
				return m_State; 
			}
			// Expanded calls Expand, which the bar may cancel. Collapsed needs an NPanelBar parent
			// and works by expanding a neighbour; with fewer than two bands nothing happens.
			// m_State is not changed directly here.
			set
			{
				if(m_State == value)
					return;

				switch(value)
				{
					case BandState.Expanded:
						Expand();
						break;
					case BandState.Collapsed:
					{
						NPanelBar lPanelBar = Parent as NPanelBar;
						if(lPanelBar.m_Bands.Count < 2)
							return; 
						// The next band is expanded; for the last band, the one before it.
						int lIndex = lPanelBar.m_Bands.IndexOf(this);
						// Example: three bands, collapsing index 2 gives 3, which equals Count, so
						// index 1 is expanded instead.
						lIndex++;
						if(lIndex == lPanelBar.m_Bands.Count)
							lIndex -= 2;
						
						lPanelBar.m_Bands[lIndex].Expand();
					}
						break;
				}
			}
		}
		[ 
		DefaultValue(""), 
		Category("Nevron.Band"), 
		Description("Gets or sets the caption for the band") 
		]
		public string Caption
		{
			get
			{
				return m_CaptionButton.Text;
			}
			set
			{
				m_CaptionButton.Text = value;
				m_CaptionButton.Refresh();
			}
		}
		[ 
		Description("Gets or sets the height of the band caption."), 
		Category("Nevron.Band"),
		DefaultValue(22)
		]
		public int CaptionHeight
		{
			get
			{
				return m_CaptionHeight;
			}
			// The bar is re-laid out at once, and a parent of any type other than NPanelBar throws
			// here.
			set
			{
				m_CaptionHeight = value;
				m_CaptionButton.Height = value;
				if(Parent != null)
					((NPanelBar)this.Parent).ArrangeBands();
			}
		}        
        [
        Browsable(false),
        DefaultValue(DockStyle.Top),
        EditorBrowsable(EditorBrowsableState.Never)
        ]
        public new DockStyle Dock
        { 
            get
            {
                return base.Dock;
            }
            set
            {
                // Any value other than Top is ignored without error.
                if (value != DockStyle.Top)
                    return;
                base.Dock = value;
            }
        }

		[
		DefaultValue(-1), 
		Description("Image index of the icon, which will be displayed next to NBand caption."), 
		Editor( typeof( NImageIndexEditor ), typeof(System.Drawing.Design.UITypeEditor) ),
		Category("Nevron.Band") 
		]
		public int ImageIndex
		{
			get
			{
				return m_CaptionButton.ImageIndex;
			}
			set
			{
				m_CaptionButton.ImageIndex = value;
				m_CaptionButton.Refresh();
			}
		}
		[ 
		DefaultValue(System.Windows.Forms.HorizontalAlignment.Left),
		Category("Nevron.Band"), 
		Description("Gets or sets the HorizontalAlignment used to draw caption image and text.")		
		]
		public System.Windows.Forms.HorizontalAlignment TextAlign
		{
			get
			{
				return m_TextAlign;
			}
			set
			{
				m_TextAlign = value;
				m_CaptionButton.Refresh();
			}
		}		
		[ 
		Category("Nevron.Band"), 
		Description("Gets or sets the size used to draw caption image.")		
		]
		public System.Drawing.Size ImageSize
		{
			get
			{
				return m_CaptionButton.m_Info.m_ImageSize;
			}
			set
			{
				// Each side is raised to at least 10 on the local copy, so 8x32 is stored as
				// 10x32.
				value.Width = Math.Max(10, value.Width);
				value.Height = Math.Max(10, value.Height);

				m_CaptionButton.m_Info.m_ImageSize = value;
				m_CaptionButton.Refresh();
			}
		}
        /// <summary>
        /// The designer writes ImageSize only when it differs from 16x16.
        /// </summary>
        [Nevron.Utility.NObfuscatorVisible(false)]
        private bool ShouldSerializeImageSize()
        {
            Size defaultSize = new Size(16, 16);
            return m_CaptionButton.m_Info.m_ImageSize != defaultSize;            
        }
    
        #endregion

		#region Data

		/// <summary>
		/// Expand and the animation write this field directly, so a change made there does not go
		/// through the State setter.
		/// </summary>
		internal BandState m_State;
		internal NBandContainerPanel m_Container; 
		internal NBandCaptionButton m_CaptionButton;
		internal int m_CaptionHeight;
		internal string m_Description;
		internal System.Windows.Forms.HorizontalAlignment m_TextAlign;

		#endregion
	}

	#endregion 

    #region NBandCaptionButton

    /// <summary>
    /// The button has no renderer of its own: CreateRendererCore returns null, Renderer is read
    /// from the grandparent bar, and palette changes are ignored.
    /// </summary>
    internal class NBandCaptionButton : NButton 
	{
		#region Constructors

		public NBandCaptionButton()
		{
			Height = 20;
			this.Dock = System.Windows.Forms.DockStyle.Top;

			m_Info.m_bshowFocusRect = false;
			m_Info.m_bshowFocusRectDefault = false;
		}
		
		#endregion

		#region Overrides

		/// <summary>
		/// m_bEnsureDefault is cleared after the base call, whatever value the base set.
		/// </summary>
		public override void  NotifyDefault(bool value)
		{
            base.NotifyDefault(value);
            m_Info.m_bEnsureDefault = false;
		}

        protected override NButtonBaseInfo CreateButtonInfo()
        {
            return new NBandCaptionButtonInfo(this); 
        }
        
        public override void ApplyPalette(NPalette Palette) 
		{
		}
		
        protected override void OnPaint(PaintEventArgs e)
		{
			// Nothing is drawn until the button sits in a band inside a panel bar. The layers go
			// background, border, image, then text, each over the one before.
			NPanelBarRenderer lRenderer = this.Renderer as NPanelBarRenderer;
			if(lRenderer == null)
				return;

			Graphics lGraphics = e.Graphics;
			lGraphics.Clear(BackColor);
			
			NBand lBand = Parent as NBand;
			
			lRenderer.DrawButtonBackground(lGraphics, lBand);
			lRenderer.DrawButtonBorder(lGraphics, lBand);
			lRenderer.DrawButtonImage(lGraphics, lBand);
			lRenderer.DrawButtonText(lGraphics, lBand);
		}
		protected override NButtonRenderer CreateRendererCore()
		{
			return null;
		}
		public override NUIRenderer Renderer
		{
			get
			{
				if(Parent == null || Parent.Parent == null)
					return null;
				NPanelBarRenderer lRenderer = ((NPanelBar)Parent.Parent).m_Renderer;
				return lRenderer;
			}
			set
			{
			}
		}
		#endregion

		#region Internals

		/// <summary>
		/// An expanded band gets only a bottom border. A collapsed band gets a top border when the
		/// band above it is expanded, and a bottom border unless it is last. Example: with A
		/// expanded and B, C collapsed, A gets Bottom, B gets Top and Bottom, and C gets None.
		/// </summary>
		internal BorderPart GetBorderParts()
		{
			NBand lBand = Parent as NBand;		
			NPanelBar lPanelBar	 = lBand.Parent as NPanelBar;
			
			int lCount = lPanelBar.Controls.Count;
			int lIndex = lPanelBar.Controls.IndexOf(lBand);
			
			NBand lTopBand = null;
			if(lIndex > 0)
				lTopBand = lPanelBar.Controls[lIndex - 1] as NBand;
			
			NBand lBottomBand = null;
			if(lIndex < lCount - 1)
				lBottomBand = lPanelBar.Controls[lIndex + 1] as NBand;
			
			BorderPart lPart = BorderPart.None;
			switch(lBand.m_State)
			{
				case BandState.Expanded:
					lPart |= BorderPart.Bottom;
					break;
				case BandState.Collapsed:
					if(lTopBand != null && lTopBand.m_State == BandState.Expanded)
						lPart |= BorderPart.Top;
					if(lBottomBand != null)
						lPart |= BorderPart.Bottom;
					break;
				default:
					break;
			}
			return lPart;
		}

		#endregion
	}

    #endregion

    #region NBandCaptionButtonInfo

    internal class NBandCaptionButtonInfo : NButtonInfo
    {
        #region Constructors

        internal NBandCaptionButtonInfo(NBandCaptionButton button) : base(button) { }

        #endregion

        #region Overrides

        /// <summary>
        /// A repeated state is ignored, and a collapsed band uses the base behaviour. For an
        /// expanded band, Default and Pressed are both stored as Pressed and Hovered as Hovered,
        /// without calling the base, and then the caption repaints. So an expanded caption looks
        /// pressed unless it is hovered.
        /// </summary>
        protected internal override void SetState(InteractiveState state)
        {
            if (m_OldState == state)
                return;

            NBandCaptionButton lBand = m_Parent as NBandCaptionButton;
            NBand lNParent = lBand.Parent as NBand;

            switch (lNParent.m_State)
            {
                default:
                    return;
                case BandState.Collapsed:
                    base.SetState(state);
                    break;
                case BandState.Expanded:
                    switch (state)
                    {
                        case InteractiveState.Default:
                        case InteractiveState.Pressed:
                            m_OldState = InteractiveState.Pressed;
                            break;
                        case InteractiveState.Hovered:
                            m_OldState = InteractiveState.Hovered;
                            break;
                        default:
                            break;
                    }
                    lBand.Refresh();
                    break;
            }
        }
        #endregion
    }

    #endregion

    #region NBandCollection

    public class NBandCollection : NCollectionBase
	{
		#region Internals

		internal NBandCollection(NPanelBar parent)
		{
			m_Parent = parent;
		}

		#endregion

		#region Functions

		/// <summary>
		/// A band already in the list is rejected with -1, and AddRange skips duplicates the same
		/// way.
		/// </summary>
		public int Add( NBand band )
		{
			if(List.Contains(band))
				return -1;
			return List.Add(band);
		}
		public void AddRange(NBand[] bands)
		{
			for(int i = 0; i < bands.Length; i++)
			{
				Add(bands[i]);
			}
		}
		public NBand this[int index]
		{
			get
			{
				return (NBand)List[index];
			}
		}
		public void Remove( NBand band )
		{
			List.Remove(band);
		}
		public bool Contains( NBand band )
		{
			return List.Contains(band);
		}
		public int IndexOf( NBand band )
		{
			return List.IndexOf(band);
		}

		#endregion

		#region Overrides

		/// <summary>
		/// Each inserted band is also added to the bar's Controls, unless there is no bar or the
		/// band is already there.
		/// </summary>
		protected override void OnInsertComplete(int index, object value)
		{
			base.OnInsertComplete (index, value);
			NBand lBand = value as NBand;

			if(m_Parent == null || m_Parent.Controls.Contains(lBand))
				return;

			m_Parent.Controls.Add(lBand);
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			base.OnRemoveComplete (index, value);
			NBand lBand = value as NBand;
			if(m_Parent.Controls.Contains(lBand))
				m_Parent.Controls.Remove(lBand);
		}		
		/// <summary>
		/// Every NBand is removed from the bar's Controls. The loop walks backwards so that
		/// RemoveAt does not shift the indices still to be visited.
		/// </summary>
		protected override void OnClear()
		{
			base.OnClear ();
			for(int i = m_Parent.Controls.Count - 1; i >= 0; i--)
			{
				Control lCurrent = m_Parent.Controls[i];
				if(lCurrent is NBand)
					m_Parent.Controls.RemoveAt(i);
			}
		}

		#endregion
	
		#region Data

		private NPanelBar m_Parent;
		#endregion
	}
	#endregion

	#region NBandContainerPanel
	[Browsable(false), ToolboxItem(false), EditorBrowsable(EditorBrowsableState.Never)]
	public class NBandContainerPanel : NContainerPanel
	{
		#region Constructors

		public NBandContainerPanel()
		{

		}

		#endregion
	}

	#endregion

	#region NBandTypeConverter

	/// <summary>
	/// Lets designer code generation create bands through the parameterless constructor. isComplete
	/// is false, so the band's properties are written as separate assignments.
	/// </summary>
	internal class NBandTypeConverter : TypeConverter
	{
		#region Overrides
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destType)
		{
			if(destType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
				return true; 
		
			return base.CanConvertTo (context, destType);
		}
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destType)
		{
			if(destType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
			{
				System.Reflection.ConstructorInfo lBandConstructorInfo = typeof(NBand).GetConstructor(System.Type.EmptyTypes);
				
				return new System.ComponentModel.Design.Serialization.InstanceDescriptor(lBandConstructorInfo,null,false);
			}
			
			return base.ConvertTo (context, culture, value, destType);
		}
		#endregion
	}
	#endregion

	#endregion
}
