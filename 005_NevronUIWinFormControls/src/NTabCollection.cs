/*
 * Provides the scroll and close buttons of a tab strip and the typed list of NTab objects behind
 * an NTabStrip. NTabStripButton paints through the renderer of the NTabControl three parents up.
 * For styles other than Close, it repeats its click every 30 ms while held pressed. NTabCollection
 * tracks the hover and pressed flags of its tabs, answers hit tests, and calls the strip's Init
 * after each insert or removal unless suspended. Batch changes are wrapped in Suspend/Resume so
 * the strip is laid out once, or not at all when resumed with false.
 */
namespace Nevron.UI.WinForm.Controls;

using System;
using System.Drawing;
using System.Collections;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

////////////////////////////////////////////////////////////////////
/// Class: NTabStripButton
/// 
internal class NTabStripButton : NButton
{
  #region Construction
  internal NTabStripButton(TabStripButton style) 
  {
    this.Selectable = false;
    m_Timer = new Timer();
    // Auto-repeat rate while a scroll button is held: about 33 clicks per second.
    m_Timer.Interval = 30;
	m_Timer.Tick += new EventHandler(OnTimer);
    m_ButtonStyle = style;
  }
  #endregion

  #region Appearance (overrides NButton)
  /// <summary>
  /// Left empty so palette changes have no effect here; the look comes from the tab control's
  /// renderer in OnPaint.
  /// </summary>
  public override void ApplyPalette(NPalette Palette)
  {
  }
  #endregion

  #region Event Handlers (overrides Control)
  #region Dispose (overrides Control)
  protected override void Dispose(bool disposing)
	{
	  // The timer is a managed object, so it is only released on the disposing path, not from a
	  // finalizer.
	  if(disposing)
        m_Timer.Dispose();

	  base.Dispose(disposing);
	}
  #endregion  //Dispose (overrides Control)

  #region OnTextChanged  (overrides Control)
  /// <summary>
  /// Base is not called, so changing Text raises no TextChanged event from this button.
  /// </summary>
  protected override void OnTextChanged(EventArgs e)
  {
  }
  #endregion  //OnTextChanged  (overrides Control)

  #region OnPaint (overrides Control)
  protected override void OnPaint(PaintEventArgs e)
  {
    //clear the button background so the anti-aliased arrow part get cleared
    e.Graphics.Clear(this.BackColor); 
    // The renderer is taken from the owning NTabControl three parents up; a button that is not
    // (or no longer) in that nesting, such as a scroll button while HasArrows is off, paints nothing.
    if(!(this.Parent != null && this.Parent.Parent != null && this.Parent.Parent.Parent is NTabControl))
      return;
    NTabControlRenderer renderer = ((NTabControl)this.Parent.Parent.Parent).m_Renderer;
    // All three draw calls run for every button, whatever m_ButtonStyle is; the arrow is drawn
    // last so it sits on top.
    renderer.DrawDecrementButton(this, e.Graphics);    
    renderer.DrawIncrementButton(this, e.Graphics);    
    renderer.DrawArrow(this, e.Graphics);    
  }
  #endregion  //OnPaint (overrides Control)

  #region OnMouseDown (overrides Control)
  protected override void OnMouseDown(MouseEventArgs e)
  {
    base.OnMouseDown(e);

    // Close buttons fire once per click and never auto-repeat.
    if(m_ButtonStyle != TabStripButton.Close)
      m_Timer.Start();

  }
  #endregion  //OnMouseDown (overrides Control)

  #region OnClick (overrides Control)
  protected override void OnClick(EventArgs e)
  {
    base.OnClick(e);
    // After a timer-driven click the left button is still held, so this stays true during
    // auto-repeat.
    m_Info.m_bMouseDown = Control.MouseButtons == MouseButtons.Left;
  }
  #endregion  //OnClick (overrides Control)

  #region OnMouseUp (overrides Control)
  protected override void OnMouseUp(MouseEventArgs e)
  {
    base.OnMouseUp(e);

    if(m_ButtonStyle != TabStripButton.Close)
      m_Timer.Stop();
  }
  #endregion  //OnMouseUp (overrides Control)
  internal TabStripButton m_ButtonStyle;
  internal Timer m_Timer;
  private void OnTimer(object sender, EventArgs e)
  {
    if(!this.Enabled)
    {
      m_Timer.Stop();
      return;
    }

    // If the mouse slides off while held, the state leaves Pressed and ticks are ignored, but the
    // timer runs until OnMouseUp.
    if(m_Info.m_OldState != InteractiveState.Pressed) 
      return;

    this.OnClick(EventArgs.Empty);
  }
  #endregion


  #region Renderer (overrides NButton)
  protected override NButtonRenderer CreateRendererCore()
  {
    // No own renderer is created; the Renderer property supplies the tab control's instead.
    return null;    
  }
  public override NUIRenderer Renderer
  {
    get
    {
      if(this.Parent == null)
        return null;

      // Only a null Parent is checked; the two outer parents are cast directly.
      return ((NTabControl)this.Parent.Parent.Parent).m_Renderer;
    }
    set
    {
    }
  }
  #endregion
}  //NTabStripButton


////////////////////////////////////////////////////////////////////
/// Class: NTabCollection
/// 
public class NTabCollection : NCollectionBase
{
  #region Construction
  public NTabCollection(NTabStrip strip)
  {
    this.m_Strip = strip; 
  }
  #endregion

  #region Public Methods
  public int Add(NTab tab)
  {
    // Adding through List fires OnInsertComplete, which sets default text and re-inits the strip.
    int index = base.List.Add(tab);
        
    return index;                   
  }
  public void AddRange(NTab[] tabs)
  {
    int insertCount = tabs.Length;
    // While suspended, each Add skips Init and Resume(false) adds none, so five tabs cost one Init
    // instead of five.
    this.Suspend();
    for(int i = 0; i < insertCount; i++)
      this.Add(tabs[i]);
    this.Resume(false);    
    if(this.m_Strip != null)         
      this.m_Strip.Init();
  }
  public void Remove(NTab tab)
  {
    base.List.Remove(tab);
  }
  public void Insert(int index, NTab tab)
  {
    base.List.Insert(index, tab);
  }
  #endregion

  #region Indexer
  public NTab this[int index]
  {
    get
    {
      return (NTab)base.List[index];
    }
    set
    {
      base.List[index] = value;
    }
  }
  #endregion

  #region Properties
  public NTab HoveredTab
	{
	  get
	  {
        int count = this.Count;
        NTab tab;
        // Returns the first hovered tab in list order, or null if none is hovered.
        for(int i = 0; i < count; i ++)
        {
          tab = this[i];
          if(tab.m_bHovered)
            return tab;
        }
        return  null;
	  }
	}
  #endregion

  #region User Interaction
  public int IndexOf(NTab tab)
  {
    return base.List.IndexOf(tab);
  }
  /// <summary>
  /// newIndex counts positions after the tab is removed: with A,B,C and newIndex 2, A goes to the
  /// end, giving B,C,A. Removing the selected tab here clears m_SelectedTab, and Resume(false) does
  /// not call Init.
  /// </summary>
  internal void SetIndex(NTab tab, int newIndex)
  {
		if(tab == null) 
          return;

		int oldIndex = IndexOf(tab);
		if(oldIndex == -1)
          return;

		Suspend();
		Remove(tab);
		base.List.Insert(newIndex, tab);
		Resume(false);
  }
  internal void SetHovered(NTab tab)
  {
	// Clearing first invalidates every other hovered tab, so at most one stays hovered. A selected
	// tab is flagged but not repainted.
	this.ClearHovered();
    tab.m_bHovered  = true;
    if(tab.m_bSelected) 
      return;

		//invalidate only the area occupied by the tab
    Rectangle area = tab.m_Bounds;
    // The 1-pixel margin covers the border: (5,5,10,20) becomes (4,4,12,22).
    area.Inflate(1, 1);
    this.m_Strip.Invalidate(area);
  }
  internal void ClearHovered()
  {
    int count  = this.Count;
    NTab tab;
	Rectangle area;

	for(int i = 0; i < count; i ++)
	{
      tab = this[i];
      if(tab.m_bHovered)
	  {
        tab.m_bHovered = false;
		
		//invalidate only the area occupied by the tab
        area = tab.m_Bounds;
        area.Inflate(1, 1);
        this.m_Strip.Invalidate(area);
	  }
	}
  }

  public NTab TabFromPoint(Point pt)
  {
	// The selected tab is tested first with its drawn path, since it can overlap its neighbours.
	// The others are matched by m_Bounds in list order.
	NTab tab = this.m_Strip.m_SelectedTab; 
    if(tab != null)
	{
      Rectangle r = Rectangle.Round(tab.m_Path.GetBounds());
	  if(r.Contains(pt))
	    return tab;
	}
    
    foreach (NTab t in this)
	  if(t != this.m_Strip.m_SelectedTab && t.m_Bounds.Contains(pt))
	    return t;
    return null;
  }
  #endregion

  #region Clipping

  public NTab GetCapture()
  {
    int count  = this.Count;
    NTab tab;

	// Only the first pressed tab is returned, so ClearCapture resets only that one.
	for(int i = 0; i < count; i++)
	{
      tab = this[i];
      if(tab.m_bPressed)
        return tab;
	}

	return null;
  }
  public void ClearCapture()
  {
    NTab tab = GetCapture();
    if(tab != null)
      tab.m_bPressed = false;
  }

  #endregion

  #region Functions

  internal NTab[] GetTabsSortedByWidth(bool useAlternateBounds)
  {
	int count = this.Count;
    NTab[] arr = new NTab[count];
		base.InnerList.CopyTo(arr);
    int[] keys = new int[count];

		Rectangle r; 
    for(int i = 0; i < count; i ++)
		{
			r = useAlternateBounds ? 
				this[i].m_ContentBounds : this[i].m_Bounds;

      keys[i] = r.Width;
		}

    // Array.Sort reorders arr by keys in ascending order. Widths 40,25,40 put the 25 tab first.
    // Equal widths keep no guaranteed order.
    Array.Sort(keys,arr);
    return arr;
  }
  internal ArrayList GetTabsWiderThan(int width, int inflate)
  {
	int count = this.Count;
    // An empty collection gives null, while no match gives an empty list.
    if(count == 0)
      return null;
    ArrayList arr = new ArrayList();
    
	Rectangle r; 
    for(int i = 0; i < count; i ++)
	{
      r = this[i].m_Bounds;
	  // Width grows by twice the inflate value: width 50 with inflate 3 is tested as 56.
	  r.Inflate(inflate, 0);
      if(r.Width >= width)
	    arr.Add(this[i]);
	}
    return arr;
  }
  public override void Resume(bool update)
  {
    base.Resume(update);
    // Init runs only when the last Suspend is undone and update is true.
    if(this.m_SuspendCount > 0 || update == false)
      return;
    if(this.m_Strip != null)
        this.m_Strip.Init();
  }
  #endregion

  #region Overrides
  protected override void OnInsertComplete(int index, object value)
  {
    base.OnInsertComplete(index, value);
    
    NTab tab = value as NTab;
    // Default names are one-based: the tab inserted at index 0 gets "NTab 1".
    if(tab.m_sText == null)
      tab.m_sText = "NTab " + (index + 1).ToString();

    if(this.m_SuspendCount > 0)
      return;
    this.m_Strip.Init();
  }
  protected override void OnRemoveComplete(int index, object value)
  {
    base.OnRemoveComplete(index, value);
    NTab tab = (NTab)value;

    // Runs before the suspend check, so the selection is cleared even during SetIndex.
    if(this.m_Strip.m_SelectedTab == tab)
      this.m_Strip.m_SelectedTab = null;

    if(this.m_SuspendCount > 0)
      return;

    if(this.Count == 0)
    {
      // With no tabs left there is nothing to lay out, so the strip is just repainted.
      this.m_Strip.Refresh(); 
      return;
    }

    if(this.m_Strip.Parent != null)
      this.m_Strip.Init();
  }
  protected override void OnClearComplete()
  {
    base.OnClearComplete();
    // Clear only drops the selection; it does not call Init.
    if(this.m_Strip != null)
      this.m_Strip.m_SelectedTab = null;  
  }
  #endregion  //Overrides

  #region Private
  /// <summary>
  /// The back reference to the owning strip is left out of serialization.
  /// </summary>
  [NonSerialized]
  internal NTabStrip m_Strip;
  #endregion //Private
  #region IDisposable
  protected override void PerformDispose() 
  {
	this.DisposeChildren();
  }
  #endregion  //IDisposable

}  //NTabCollection
