using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Scrolls the view of a container.
	/// </summary>
	[DesignerAttribute(typeof(NScrollBarDesigner))]
	[DefaultEvent("ValueChanged")]
	[DefaultProperty("Value")]
	public abstract class NScrollBar : Control, INRendererProvider, INPaletteProvider, INUpdateable
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NScrollBar()
		{
			// License validation runs before any painting setup or renderer creation.
			LicenseManager.IsValid(this.GetType());

			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);

			// The renderer is created before Size is set, because setting Size runs SetBoundsCore,
			// which reads MinimumSize and updates the buttons and thumb.
			this.m_Renderer = this.CreateRendererCore();


			this.Size = this.DefaultSize;

			this.m_LargeChange    = 10;
			this.m_SmallChange    = 1;
			this.m_Maximum        = 100;
			this.m_Minimum        = 0;
			this.m_Value          = 0;

			// This value also serves as the first repeat delay of the timer; OnTimer shortens the
			// interval to 50 ms after the first step.
			this.m_MinThumbHeight = 300;

			this.m_MouseDown      = false;
			this.m_HotTrack       = true;

			this.m_HitState       = ScrollBarHitTest.None;

			this.m_Timer          = new Timer();
			this.m_Timer.Interval = m_MinThumbHeight;
			this.m_Timer.Tick     += new EventHandler(OnTimer);


			this.m_TopLeftButton		= new NScrollBarButton(this);
			this.m_BottomRightButton	= new NScrollBarButton(this);

			this.m_ThumbButton			= new NScrollBarButton(this);
			this.m_ThumbButton.m_IsThumb = true;
			this.RefreshMe();
		}

		#endregion


		#region Events

		/// <summary>
		/// Occurs when the Value property changes, either as a result of user
		/// scrolling or programmatically.
		/// </summary>
		public event ScrollBarEventHandler ValueChanged
		{
			add	{ this.Events.AddHandler(EventValueChanged, value); }
			remove { this.Events.RemoveHandler(EventValueChanged, value); }
		}
		#endregion		


		#region Properties

		/// <summary>
		/// Provides knowledge about the renderer used to render the NScrollBar.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NUIRenderer Renderer
		{
			get
			{
				return this.m_Renderer;
			}
			set
			{
				if((value as NScrollBarRenderer) == null)
				{

					throw new ArgumentException("You may assign only valid NScrollBarRenderer to a NScrollBar");
				}
				// The new renderer receives a copy of the current palette and its inheritance, so
				// swapping renderers keeps the look.
				value.m_Palette.Copy(this.m_Renderer.m_Palette);
				value.m_Palette.m_Inheritance = this.m_Renderer.m_Palette.m_Inheritance;
				this.m_Renderer = (value as NScrollBarRenderer);
				this.m_Renderer.m_Parent = this;
			}
		}
		protected virtual NScrollBarRenderer CreateRendererCore()
		{

			return new NScrollBarRenderer(this);
		}
		[
		Category("Nevron.PaletteProvider"),		
		Description("Gets or sets the NPalette used to render the control."),
		NRunTimeBrowsable(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public NPalette Palette
		{
			get
			{

				return this.m_Renderer.m_Palette;
			}
			set
			{

				if(value == null)
				{

					throw new ArgumentException("You may not assign null as Palette.");
				}
				// The current inheritance setting is carried over to the assigned palette, so
				// assigning a palette does not change what a higher-level palette change applies.
				value.m_Inheritance = this.m_Renderer.m_Palette.m_Inheritance;
				this.m_Renderer.m_Palette = value;

				this.Refresh();
			}
		}
		[NObfuscatorVisibleAttribute(false)]
		private bool ShouldSerializePalette()
		{

			return this.m_Renderer.m_Palette.ShouldSerialize();
		}
		public virtual void ApplyPalette(NPalette palette)
		{

			if(palette != null)
			{

				// A null palette skips the copy but still updates the buttons and repaints.
				this.Palette.Copy(palette);
			}

			this.UpdateButtons();
			this.Invalidate(true);
		}
		[
		Category("Nevron.PaletteProvider"),		
		Description("Gets or sets a value which Palette value will be applied on a higher level Palette change."),
		DefaultValue(PaletteInheritance.All)
		]
		public PaletteInheritance PaletteInheritance
		{
			get
			{

				return this.Palette.m_Inheritance;
			}
			set
			{

				this.Palette.m_Inheritance = value;
			}
		}

		#endregion
		
		#region INUpdatable Members

		/// <summary>
		/// Updates the form values to match the specified one's
		/// </summary>
		/// <param name="from"></param>
		public virtual void UpdateFrom(object from)
		{

			if(!(from is NScrollBar))
			{

				throw new ArgumentException("The object to update from should be a NScrollBar!");
			}


			NUISystem.CopyCloneableFields(from, this);
			NUISystem.CopyControlValues(from as NScrollBar, this);

			NScrollBar scrollBar = from as NScrollBar;

			// Minimum and Maximum are set before the changes and the value, because those setters
			// clamp against the current limits.
			this.Minimum		= scrollBar.Minimum;
			this.Maximum		= scrollBar.Maximum;
			this.LargeChange	= scrollBar.LargeChange ;
			this.SmallChange	= scrollBar.SmallChange;
			// Value is assigned last so it is clamped to the copied range and LargeChange.
			this.Value			= scrollBar.Value;

			//Copy the paltte
			this.Palette.Copy(scrollBar.Palette);

			this.RefreshMe();
		}

		#endregion


		#region Methods

		/// <summary>
		/// Gets the height or the width of the fisrt or second button,
		/// three fold of this value, gives the size of the control.
		/// </summary>
		protected internal virtual Size ButtonSize
		{ 

			get 
			{ 

				return Size.Empty; 
			} 
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual Size MinimumSize
		{

			get
			{
				
				// Returns the current size, so SetBoundsCore in this base class never lets the
				// control shrink; derived classes override this to set a real minimum.
				return this.Size;
			}
			set
			{}
		}
		internal void RefreshMe()
		{

			this.UpdateButtons();
			this.UpdateThumb();
			this.Refresh();
		}

		/// <summary>
		/// Updates the size of the buttons.
		/// </summary>
		protected internal virtual void UpdateButtons()
		{
			// The base constructor sets Size before the buttons exist.
			if (this.m_ThumbButton == null)
				return;

			Size sz = this.ButtonSize;
			this.m_TopLeftButton.m_Rect = new Rectangle(Point.Empty, sz);
			this.m_BottomRightButton.m_Rect = this.IsHorizontal ? new Rectangle(this.Width - sz.Width, 0, sz.Width, sz.Height) : new Rectangle(0, this.Height - sz.Height, sz.Width, sz.Height);
			this.m_TopLeftButton.m_ArrowRect = this.m_TopLeftButton.m_Rect;
			this.m_BottomRightButton.m_ArrowRect = this.m_BottomRightButton.m_Rect;
		}		
		/// <summary>
		/// Updates the size and location of the thumb.
		/// </summary>
		protected internal virtual void UpdateThumb()
		{
			if (this.m_ThumbButton == null)
				return;

			int size = this.GetThumbPixelSize();
			int pos = this.GetThumbPixelPosition();
			this.m_ThumbButton.m_Rect = this.IsHorizontal ? new Rectangle(pos, 0, size, this.Height) : new Rectangle(0, pos, this.Width, size);
		}

		/// <summary>
		/// The arrow buttons of a horizontal bar are narrower than the bar; a vertical bar's are as wide as it.
		/// </summary>
		internal bool IsHorizontal
		{
			get { return this.ButtonSize.Width < this.Width; }
		}
		protected internal virtual int GetThumbPixelSize()
		{

			return 0;
		}
		protected internal virtual int GetThumbPixelPosition()
		{

			return 0;
		}
		protected internal virtual float GetThumbLogicalPosition(float pixelPos)
		{

			return -1;
		}
		protected internal virtual int GetValue(float pixelPos)
		{

			return -1;
		}
		protected internal virtual ScrollBarHitTest HitTest(Point pt)
		{

			return ScrollBarHitTest.None;
		}
	
		/// <summary>
		/// Raises the ValueChanged event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnValueChanged(ScrollBarEventArgs e)
		{

			this.UpdateThumb();
			this.Refresh();

			ScrollBarEventHandler handler = (ScrollBarEventHandler)this.Events[EventValueChanged];

			if(handler != null)
			{

				handler(this, e);
			}
		}
		protected internal virtual void OnThumbMove(Point pt)
		{}
		protected internal virtual bool ContinueLargeChange(bool before)
		{

			return false;
		}
		protected internal virtual Rectangle GetThumbTrackRect()
		{

			return Rectangle.Empty;
		}


		internal void Reset()
		{

			this.m_HitState = ScrollBarHitTest.None;

			this.m_TopLeftButton.m_State     = InteractiveState.Default;
			this.m_BottomRightButton.m_State = InteractiveState.Default;
			this.m_ThumbButton.m_State		 = InteractiveState.Default;

			// Clears pressed flags and mouse points after the button states are reset, then
			// repaints.
			this.ClearCapture();
			this.Refresh();
		}
	
		/// <summary>
		/// Clears all capture variables.
		/// </summary>
		internal void ClearCapture()
		{

			this.m_TopLeftButton.m_Capture     = false;
			this.m_BottomRightButton.m_Capture = false;
			this.m_ThumbButton.m_Capture		= false;

			this.m_MousePos = Point.Empty;
			this.m_MouseDown = false;
			this.m_MouseMove = Point.Empty;
		}
	

		/// <summary>
		/// Gets the NScrollBarButton that currently has the mouse captured.
		/// </summary>
		/// <returns>The NScrollBarButton that currently has the mouse captured.</returns>
		internal NScrollBarButton GetCapture()
		{

			// The checks run in a fixed order, so if more than one part is marked pressed the
			// first button wins, then the second, then the thumb.
			if(this.m_TopLeftButton.m_Capture)
			{

				return this.m_TopLeftButton;
			}

			if(this.m_BottomRightButton.m_Capture)
			{

				return this.m_BottomRightButton;
			}

			if(this.m_ThumbButton.m_Capture)
			{

				return this.m_ThumbButton;
			}

			return null;
		}
	
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				this.m_Renderer.Dispose();

				this.m_Timer.Dispose();
			}

			base.Dispose (disposing);
		}
		protected override void OnEnabledChanged(EventArgs e)
		{

			if (this.Enabled == false)
			{

				this.Reset();
			}

			base.OnEnabledChanged (e);
		}		
		protected override void OnPaint(PaintEventArgs e)
		{

			Graphics g = e.Graphics;

			// Draw the ScrollBar components
			// Draw the first button
			this.m_Renderer.DrawButton(g, this.m_TopLeftButton);

			// Draw the second button
			this.m_Renderer.DrawButton(g, this.m_BottomRightButton);

			// Draw the thumb
			this.m_Renderer.DrawButton(g, this.m_ThumbButton); 
		}
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			this.m_Renderer.DrawParentBackground(e.Graphics);
		}	
		/// <summary>
		/// Presses the part under the mouse: an arrow button or the track moves the value at once and then
		/// repeats through the timer; the thumb starts a drag.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			if(e.Button != MouseButtons.Left)
				return;

			Point point = new Point(e.X, e.Y);

			this.m_MouseDown = true;
			this.m_Capture = true;
			this.m_HitState = this.HitTest(point);

			switch(this.m_HitState)
			{
				case ScrollBarHitTest.TopLeftPressed:
					this.m_TopLeftButton.m_Capture = true;
					this.Value = this.Value - this.m_SmallChange;
					break;
				case ScrollBarHitTest.BottomRightPressed:
					this.m_BottomRightButton.m_Capture = true;
					this.Value = this.Value + this.m_SmallChange;
					break;
				case ScrollBarHitTest.BeforeThumbPressed:
					this.Value = this.Value - this.m_LargeChange;
					break;
				case ScrollBarHitTest.AfterThumbPressed:
					this.Value = this.Value + this.m_LargeChange;
					break;
				case ScrollBarHitTest.ThumbPressed:
					// the grab point's offset within the thumb
					this.m_ThumbButton.m_Capture = true;
					this.m_ThumbStart = new Point(point.X - this.m_ThumbButton.m_Rect.X, point.Y - this.m_ThumbButton.m_Rect.Y);
					this.m_LastThumbPoint = point;
					break;
			}

			if(this.m_HitState != ScrollBarHitTest.ThumbPressed && this.m_HitState != ScrollBarHitTest.None)
			{
				this.m_Timer.Interval = this.m_MinThumbHeight;
				this.m_Timer.Start();
			}

			this.m_TopLeftButton.UpdateState();
			this.m_BottomRightButton.UpdateState();
			this.m_ThumbButton.UpdateState();
			this.Invalidate();
		}
		protected override void OnMouseUp(MouseEventArgs e)
		{

			base.OnMouseUp(e);

			// Release the captured state
			this.m_Capture = false;

			// Clear all capture variables
			this.ClearCapture();

			// With hot tracking off, OnMouseMove raises no hover events, so the buttons are
			// refreshed here once on release instead.
			if(this.m_HotTrack == false)
			{

				// Raise the HotTrack event
				this.m_TopLeftButton.UpdateState();
				this.m_ThumbButton.UpdateState();
				this.m_BottomRightButton.UpdateState();
			}

			this.m_HitState = ScrollBarHitTest.None;
	
			// Stop the timer
			this.m_Timer.Stop();

			this.Refresh();
		}
		protected override void OnMouseMove(MouseEventArgs e)
		{

			base.OnMouseMove (e);

			// Save the current mouse position
			Point	point = new Point(e.X, e.Y);
				
			// Hit test; while the mouse is captured the pressed part stays the one hit on mouse down
			this.m_MouseOver = true;
			if(this.m_Capture == false)
				this.m_HitState = this.HitTest(point);

			// If the mouse is captured; process the DraggingUp and DraggingDown events
			if(this.m_Capture == true)
			{

				// Get the button that captured the mouse
				NScrollBarButton pressed = this.GetCapture();

				// If no NScrollBarButton captured the mouse exit
				if(pressed == null)
				{

					// The mouse is captured but no part is pressed, so nothing is dragged.
					return;
				}

				// Raise the HotTrack event
				pressed.UpdateState();

				// Raise the DraggingUp event if the thumb is pressed
				if(pressed.IsThumb)
				{

					// Only the thumb follows the mouse while dragging; a held button repeats
					// through the timer.
					this.OnThumbMove(point);
				}

				return;
			}

			// If the HotTrack is disabled exit
			if(m_HotTrack == false)
			{

				return;
			}
	
			// Raise the HotTrack event
			this.m_TopLeftButton.UpdateState();
			this.m_BottomRightButton.UpdateState();
			this.m_ThumbButton.UpdateState();
				
		}	
		protected override void OnMouseLeave(EventArgs e)
		{

			base.OnMouseLeave (e);

			this.m_MouseOver = false;

			// Stop the timer
			this.m_Timer.Stop();

			this.Reset();
		}
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{

			// Get the MinimumSize for this control
			Size minSize = this.MinimumSize;

			// Make sure that the control will not be resized to something smaller than the allowed minimum
			width	= Math.Max(width, minSize.Width);
			height	= Math.Max(height, minSize.Height);

			base.SetBoundsCore (x, y, width, height, specified);
		
			// Update the buttons
			this.UpdateButtons();

			// Update the thumb
			this.UpdateThumb();
		}		
		protected virtual void OnTimer(object sender, EventArgs e)
		{

			// The timer should only run while the mouse is held; if capture is gone it stops and
			// clears the pressed state.
			if(this.m_Capture == false)
			{
				//illegal stop
				this.m_Timer.Stop();
				this.Reset();
				return;
			}

			// Get the mouse position
			Point pos = this.PointToClient(Control.MousePosition);

			switch(this.m_HitState)
			{

				case ScrollBarHitTest.TopLeftPressed:
				{	

					// If the mouse is no longer over the pressed button, reset RollNotify.None
					if(this.m_TopLeftButton.m_Rect.Contains(pos) == false)
					{
						this.m_TopLeftButton.UpdateState();

						return;
					}
					// Value clamps the result, so holding the button at Minimum repeats with no
					// further change.
					this.Value	= this.Value - this.m_SmallChange;
						
					// Set the timer to a smaller value
					this.m_Timer.Interval= 50;
									
					return;
				}
				case ScrollBarHitTest.BottomRightPressed:
				{

					// If the mouse is no longer over the pressed button, reset RollNotify.None
					if(this.m_BottomRightButton.m_Rect.Contains(pos) == false)
					{
						this.m_BottomRightButton.UpdateState();

						return;
					}
					this.Value = this.Value + this.m_SmallChange;

					// Set the timer to a smaller value
					this.m_Timer.Interval = 50;	
						
					return;
				}
				case ScrollBarHitTest.BeforeThumbPressed:
				{

					Rectangle track = this.GetThumbTrackRect();

					// If the mouse is no longer over the pressed button, reset RollNotify.None
					if(track.Contains(pos) == false)
					{
						return;
					}

					this.Value = this.Value - m_LargeChange;
					
					// Set the timer to a smaller value
					this.m_Timer.Interval = 50;	
																	
					return;
				}
				case ScrollBarHitTest.AfterThumbPressed:
				{
					Rectangle track = this.GetThumbTrackRect();

					// If the mouse is no longer over the pressed button, reset RollNotify.None
					if(track.Contains(pos) == false)
					{
						return;
					}

					this.Value = this.Value + m_LargeChange;
					
					//Set the timer to a smaller value
					this.m_Timer.Interval = 50;	
						
					return;
				}
			}
		}
		#endregion


		#region Properties

		/// <summary>
		/// Gets or sets the minimum position of the thumb.
		/// </summary>
		[Category("Nevron.ScrollBar"),
		Description("Gets or sets the minimum position of the thumb."),
		NRunTimeBrowsable(true),
		DefaultValue(0)]
		public int Minimum
		{
			get
			{
				return this.m_Minimum;
			}
			set
			{
				if(this.m_Minimum == value)
				{
					return;			
				}
				// Raising Minimum above Maximum moves Maximum up with it, so Minimum is never
				// greater than Maximum.
				if(this.m_Maximum < value)
				{
					this.m_Maximum = value;
				}
				// The value is moved directly into range without raising ValueChanged.
				if(value > this.m_Value)
				{
					this.m_Value = value;
				}
				this.m_Minimum = value;
		
				//Update the scrollbar
				this.RefreshMe();
			}		
		}

		/// <summary>
		/// Gets or sets the maximum position of the thumb.
		/// </summary>
		[Category("Nevron.ScrollBar"),
		Description("Gets or sets the maximum position of the thumb."),
		NRunTimeBrowsable(true),
		DefaultValue(100)]	
		public int Maximum
		{
			get
			{
				return this.m_Maximum;
			}
			set
			{
				if(this.m_Maximum == value)
				{

					return;
				}
				// Lowering Maximum below Minimum moves Minimum down with it.
				if(this.m_Minimum > value)
				{

					this.m_Minimum = value;
				}
				this.m_Maximum = value;
				if(value - this.m_LargeChange < this.m_Value)
				{

					// Unlike Minimum, this goes through the Value setter, so ValueChanged is
					// raised and the value is clamped to the new Maximum minus LargeChange.
					this.Value = value - this.m_LargeChange;
				}
		
				//Update the scrollbar
				this.RefreshMe();
			}		
		}

		/// <summary>
		/// Gets or sets the current value of the NScrollBar.
		/// </summary>
		[Category("Nevron.ScrollBar"),
		Description("Gets or sets the current value of the NScrollBar."),
		NRunTimeBrowsable(true),
		DefaultValue(0)]
		public virtual int Value
		{
			get
			{
				return this.m_Value;
			}
			set
			{

				// If the passed value is equal to the current value just exit
				if(this.m_Value == value)
				{
					return;
				}

				// Save the current value
				int oldValue	= this.m_Value;

				// The highest reachable value is Maximum minus LargeChange; with the defaults 100
				// and 10 the value runs 0 to 90.
				value			= Math.Min(this.m_Maximum - this.m_LargeChange, value);
				// Minimum is applied last, so if Maximum minus LargeChange is below Minimum the
				// value becomes Minimum.
				value			= Math.Max(this.m_Minimum, value);

				this.m_Value	= value;
				
				// If the value change has no effect; just exit
				if(this.m_Value == oldValue)
				{
					return;
				}

				//Raise the ValueChanged event							
				ScrollBarEventArgs e = new ScrollBarEventArgs(this, oldValue);

				this.OnValueChanged(e);
			}
		}

		/// <summary>
		/// Gets or sets the small change of the NScrollBar.
		/// </summary>
		[Category("Nevron.ScrollBar"),
		Description("Gets or sets the small change of the NScrollBar."),
		NRunTimeBrowsable(true),
		DefaultValue(1)]
		public int SmallChange
		{
			get
			{
				return this.m_SmallChange;
			}
			set
			{
				if(this.m_SmallChange == value)
				{

					return;
				}

				// Kept between 1 and LargeChange; with LargeChange 10, setting 25 stores 10 and
				// setting 0 stores 1.
				value				= Math.Max(1, value);
				value				= Math.Min(value, this.m_LargeChange);

				this.m_SmallChange	= value;
	
				//Update the scrollbar
				this.RefreshMe();
			}
		}

		/// <summary>
		/// Gets or sets the large change of the NScrollBar.
		/// </summary>
		[Category("Nevron.ScrollBar"),
		Description("Gets or sets the large change of the NScrollBar."),
		NRunTimeBrowsable(true),
		DefaultValue(10)]
		public int LargeChange
		{
			get
			{
				return this.m_LargeChange;
			}
			set
			{
				if(this.m_LargeChange == value)
				{

					return;
				}

				// Kept between 1 and the range; with Minimum 0 and Maximum 100, setting 150 stores
				// 100. The current value is not clamped again here.
				value				= Math.Max(1, value);
				// If Maximum equals Minimum the range is 0, so this stores 0 even after the floor
				// of 1.
				value				= Math.Min(value, this.m_Maximum - this.m_Minimum); 

				this.m_LargeChange	= value;
	
				//Update the scrollbar
				this.RefreshMe();
			}
		}

		/// <summary>
		/// Gets or sets a value whether the scrollbar will track the mouse hover.
		/// </summary>
		[Category("Nevron.ScrollBar"),
		Description("Gets or sets a value whether the scrollbar will track the mouse hover."),
		NRunTimeBrowsable(true),
		DefaultValue(true)]
		public bool HotTrack
		{
			get
			{

				return this.m_HotTrack;
			}
			set
			{

				this.m_HotTrack = value;

				this.Refresh();
			}
		}

		#endregion	
		
		
		#region Ignored Properties

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new Color BackColor
		{ 
			get
			{

				return base.BackColor;
			}
			set
			{

				base.BackColor = value;
			}
		}
		[NObfuscatorVisibleAttribute(false)]
		private bool ShouldSerializeBackColor()
		{

			// Colors come from the palette, so BackColor and ForeColor are never written by the
			// designer.
			return false;
		}
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new Color ForeColor
		{ 
			get
			{

				return base.ForeColor;
			}
			set
			{

				base.ForeColor = value;
			}
		}
		[NObfuscatorVisibleAttribute(false)]
		private bool ShouldSerializeForeColor()
		{

			return false;
		}
		#endregion
	
		
		#region Fields

		protected internal NScrollBarRenderer m_Renderer;
		internal int m_LargeChange;
		internal int m_SmallChange;
		internal int m_Minimum;
		internal int m_Maximum;
		internal int m_Value;
		internal Point m_MousePos;
		internal Point m_MouseMove;
		internal bool m_MouseDown;
		internal bool m_MouseOver;
		internal Point m_ThumbStart;
		internal Point m_LastThumbPoint;
		internal int m_ThumbSize;
		internal int m_MinThumbHeight;
		internal int m_RollPoint;
		internal bool m_Capture;
		internal bool m_HotTrack;
		internal ScrollBarHitTest m_HitState;
		internal System.Windows.Forms.Timer m_Timer;

		internal NScrollBarButton m_TopLeftButton;
		internal NScrollBarButton m_BottomRightButton;
		internal NScrollBarButton m_ThumbButton;

		#endregion
		
		#region Static Fields and Methods

		private static readonly object EventValueChanged = new object();
		#endregion
	}
}
