/*
 * Measures, positions and shrinks the tabs of a tab strip, and keeps tab pages, their collection
 * and their strip tabs in step. NTabLayout.Measure sizes each tab and sets a common thickness.
 * Layout then places the tabs in the way their style asks and refreshes each tab's neighbour
 * flags. When the fit mode is Shrink, OnResize lets ShrinkTabs spread the available room over the
 * tabs and lays them out again. NTabPage copies its text, image index and tooltip into its linked
 * NTab through SyncTab, and borrows its renderer, palette and image list from its parent
 * NTabControl. NTabPageCollection adds its pages to the control's Controls on insert and takes
 * them out again on remove or clear.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Nevron.Utility;
namespace Nevron.UI.WinForm.Controls
{
/// <summary>
/// A tab strip with no renderer of its own: it uses the renderer of the NTabControl two parents up
/// and ignores palette and renderer assignments.
/// </summary>
internal class NTabControlDivider : NTabStrip
{
internal NTabControlDivider()
{
}
protected override NTabStripRenderer CreateRendererCore()
{
    // Returning null leaves the strip without its own renderer, so drawing gets its renderer
    // through the Renderer property below.
    return null;
}
public override void ApplyPalette(NPalette palette)
{
}
public override NUIRenderer Renderer
{
    get
    {
        // Only the grandparent is tested for null; it is then cast to NTabControl, so a
        // grandparent of another type makes the cast throw.
        if (base.Parent != null && base.Parent.Parent != null)
        {
            NTabControl tabControl = (NTabControl) base.Parent.Parent;
            return tabControl.m_Renderer;
        }
        return null;
    }
    // Assignments are ignored, so the renderer always follows the tab control.
    set
    {
    }
}
protected override void DrawBorder(Graphics g, NTabStripRenderer renderer, Rectangle r)
{
    // The base border is drawn first; the extra highlight pixel is added only under the Windows
    // classic theme.
    base.DrawBorder(g, renderer, r);
    if (!renderer.m_Palette.IsWindowsClassicThemeEnabled)
    {
        return;
    }
    Color color = renderer.m_Palette.m_ColorTable.m_Control.Color;
    NColorHelper.Light(color);
    Color color2 = NColorHelper.LightLight(color);
    NColorHelper.Dark(color);
    NColorHelper.DarkDark(color);
    Pen pen = renderer.m_Pen;
    // Each case draws a two-point highlight segment at one corner of r in the LightLight shade;
    // for Top with r at (10, 0, 100, 20) the line runs from (9, 19) to (10, 19).
    switch (this.m_Layout.m_Info.Align)
    {
        case TabAlign.Top:
            pen.Color = color2;
            g.DrawLine(pen, (r.Left - 1), (r.Bottom - 1), r.Left, (r.Bottom - 1));
            return;
        case TabAlign.Left:
            pen.Color = color2;
            g.DrawLine(pen, (r.Right - 1), (r.Top - 1), (r.Right - 1), r.Top);
            return;
        case TabAlign.Right:
        // Right and Bottom share the same segment at the top-left corner.
        case TabAlign.Bottom:
            pen.Color = color2;
            g.DrawLine(pen, (r.Left - 1), r.Top, r.Left, r.Top);
            return;
        default:
            return;
    }
}
protected override void UpdateFirstTabOffset()
{
    // Sets where the first tab starts along the strip; a style not listed here leaves the previous
    // offset in place.
    switch (this.m_TabStyle)
    {
        case TabStyle.Standard:
            this.m_iFirstTabOffset = 2;
            return;
        case TabStyle.MultiDocument:
            this.m_iFirstTabOffset = 6;
            return;
        case TabStyle.Buttons:
            this.m_iFirstTabOffset = 0;
            return;
        default:
            return;
    }
}
}
}

namespace Nevron.UI.WinForm.Controls
{
public partial class NTabLayout
{
/// <summary>
/// Most methods read Count without a null check, so the collection must be set before anything but
/// Layout runs.
/// </summary>
internal NTabCollection m_Tabs;
internal NTabInfo m_Info;
/// <summary>
/// ShrinkTabs reads NewSize from this, so OnResize stores it before shrinking.
/// </summary>
internal NResizeInfo m_ResizeInfo;
/// <summary>
/// Common thickness set by Measure; UpdateTabSizes applies m_iTabWidth on left/right strips and
/// m_iTabHeight on top/bottom strips.
/// </summary>
internal int m_iTabWidth;
internal int m_iTabHeight;
internal Size m_TabsSize;
/// <summary>
/// Filled by UpdateTabSizes: the sum of the tab lengths along the strip and the common thickness
/// across it.
/// </summary>
internal Size m_PrefferedSize;
public NTabLayout()
{
    // Default info lets Measure and Layout read settings before SetTabInfo is called.
    this.m_Info = NTabInfo.Default;
}

public NTabLayout(NTabCollection tabs) : this()
{
    this.m_Tabs = tabs;
}

public void SetCollection(NTabCollection tabs)
{
    this.m_Tabs = tabs;
}

public void SetTabInfo(NTabInfo info)
{
    this.m_Info = info;
    // Tab flags are recomputed against the new info at once, which needs m_Tabs to be set.
    this.UpdateTabs();
}

public void Layout()
{
    // With no tabs, positions and flags are left as they were.
    if (this.m_Tabs == null || this.m_Tabs.Count == 0)
    {
        return;
    }
    switch (this.m_Info.Style)
    {
        case TabStyle.Standard:
            this.LayoutStandard();
            break;
        case TabStyle.Buttons:
            this.LayoutButtons();
            break;
        case TabStyle.MultiDocument:
            this.LayoutMultiDocument();
            break;
    }
    // Once positions are set, index, neighbour flags and per-tab info are refreshed.
    this.UpdateTabs();
}

/// <summary>
/// Works from m_ContentBounds, the measured unshrunk sizes. It sums the sizes along the strip with
/// a gap of 2 (Standard), 5 (Buttons) or 0 (MultiDocument) per tab and keeps the largest size
/// across. Three Standard tabs 40, 50 and 60 wide on a top strip give a width of 42 + 52 + 62 =
/// 156.
/// </summary>
public Size GetPrefferedTabsSize()
{
    int width = 0;
    int height = 0;
    int count = this.m_Tabs.Count;
    for (int i = 0; i < count; i++)
    {
        Rectangle bounds = this.m_Tabs[i].m_ContentBounds;
        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                switch (this.m_Info.Style)
                {
                    case TabStyle.Standard:
                        width += (bounds.Width + 2);
                        break;
                    case TabStyle.Buttons:
                        width += (bounds.Width + 5);
                        break;
                    case TabStyle.MultiDocument:
                        width += bounds.Width;
                        break;
                }
                height = Math.Max(bounds.Height, height);
                break;
            case TabAlign.Left:
            case TabAlign.Right:
                switch (this.m_Info.Style)
                {
                    case TabStyle.Standard:
                        height += (bounds.Height + 2);
                        break;
                    case TabStyle.Buttons:
                        height += (bounds.Height + 5);
                        break;
                    case TabStyle.MultiDocument:
                        height += bounds.Height;
                        break;
                }
                width = Math.Max(bounds.Width, width);
                break;
        }
    }
    return new Size(width, height);
}

/// <summary>
/// The tabs' current extents summed along both axes; the shrink code reads the axis of the strip.
/// </summary>
internal Size GetTabsSize()
{
    Size size = Size.Empty;
    foreach (NTab tab in this.m_Tabs)
    {
        // Reads m_Bounds, so after a shrink this reports the shrunk sizes, unlike
        // GetPrefferedTabsSize.
        size.Width += tab.m_Bounds.Width;
        size.Height += tab.m_Bounds.Height;
    }
    return size;
}

/// <summary>
/// Gives every tab the common thickness across the strip and records the total length along it;
/// Measure calls this once the thickness is known.
/// </summary>
internal void UpdateTabSizes()
{
    int count = this.m_Tabs.Count;
    NTab tab;
    // Reset first so repeated calls do not accumulate.
    this.m_PrefferedSize = Size.Empty;
    for (int i = 0; i < count; i++)
    {
        tab = this.m_Tabs[i];
        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                tab.m_Bounds.Height = this.m_iTabHeight;
                this.m_PrefferedSize.Width += tab.m_Bounds.Width;
                this.m_PrefferedSize.Height = this.m_iTabHeight;
                break;
            case TabAlign.Left:
            case TabAlign.Right:
                tab.m_Bounds.Width = this.m_iTabWidth;
                this.m_PrefferedSize.Width = this.m_iTabWidth;
                this.m_PrefferedSize.Height += tab.m_Bounds.Height;
                break;
        }
    }
}

/// <summary>
/// Places tabs end to end from FirstTabOffset with TabSpace between them; firstTabOffset is the
/// cursor on horizontal strips and position on vertical ones. With offset 2, space 1 and widths 40
/// and 50, the X values are 2 and 43.
/// </summary>
internal void LayoutStandard()
{
    int firstTabOffset = this.m_Info.FirstTabOffset;
    int position = firstTabOffset;
    int space = this.m_Info.TabSpace;
    int count = this.m_Tabs.Count;
    int selectedTabOffset = this.m_Info.SelectedTabOffset;
    // With a parent, the tab border padding minus one is added to the across offset used for top
    // and left strips; bottom and right tabs sit at 0.
    if (m_Info.Parent != null)
    {
        selectedTabOffset += (m_Info.Parent.m_iTabBorderPadding - 1);
    }
    for (int i = 0; i < count; i++)
    {
        NTab tab = this.m_Tabs[i];
        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                tab.m_Bounds.X = firstTabOffset;
                tab.m_Bounds.Y = (this.m_Info.Align == TabAlign.Bottom) ? 0: selectedTabOffset;
                firstTabOffset += (tab.m_Bounds.Width + space);
                break;
            case TabAlign.Left:
            case TabAlign.Right:
                tab.m_Bounds.Y = position;
                tab.m_Bounds.X = (this.m_Info.Align == TabAlign.Left) ? selectedTabOffset : 0;
                position += (tab.m_Bounds.Height + space);
                break;
        }
    }
}

/// <summary>
/// Buttons use a fixed 5-pixel gap, an inset of 1 on top and left strips and an inset of 3 on
/// bottom and right strips.
/// </summary>
internal void LayoutButtons()
{
    int firstTabOffset = this.m_Info.FirstTabOffset;
    int position = firstTabOffset;
    int count = this.m_Tabs.Count;
    for (int i = 0; i < count; i++)
    {
        NTab tab = this.m_Tabs[i];
        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                tab.m_Bounds.X = firstTabOffset;
                tab.m_Bounds.Y = (this.m_Info.Align == TabAlign.Bottom) ? 3: 1;
                firstTabOffset += (tab.m_Bounds.Width + 5);
                break;
            case TabAlign.Left:
            case TabAlign.Right:
                tab.m_Bounds.Y = position;
                tab.m_Bounds.X = (this.m_Info.Align == TabAlign.Left) ? 1: 3;
                position += (tab.m_Bounds.Height + 5);
                break;
        }
    }
}

/// <summary>
/// MultiDocument tabs touch with no gap; top and left strips are pushed inward by the parent's tab
/// border padding.
/// </summary>
internal void LayoutMultiDocument()
{
    int firstTabOffset = this.m_Info.FirstTabOffset;
    int position = firstTabOffset;
    int count = this.m_Tabs.Count;
    // m_Info.Parent is read without a null check, so this style needs a parent set in the tab
    // info.
    int m_iTabBorderPadding = this.m_Info.Parent.m_iTabBorderPadding ;
    for (int i = 0; i < count; i++)
    {
        NTab tab = this.m_Tabs[i];
        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                tab.m_Bounds.X = firstTabOffset;
                tab.m_Bounds.Y = (this.m_Info.Align == TabAlign.Top) ? m_iTabBorderPadding: 0;
                firstTabOffset += tab.m_Bounds.Width;
                break;
            case TabAlign.Left:
            case TabAlign.Right:
                tab.m_Bounds.Y = position;
                tab.m_Bounds.X = (this.m_Info.Align == TabAlign.Left) ? m_iTabBorderPadding: 0;
                position += tab.m_Bounds.Height;
                break;
        }
    }
}

/// <summary>
/// Only the Shrink fit mode changes tabs on resize, and a new layout follows only when ShrinkTabs
/// reports that it resized them.
/// </summary>
internal void OnResize(NResizeInfo info)
{
    this.m_ResizeInfo = info;
    bool shrunk = false;
    TabFitMode fitMode = this.m_Info.FitMode;
    if (fitMode == TabFitMode.Shrink)
    {
        shrunk = this.ShrinkTabs();
    }
    if (shrunk)
    {
        this.Layout();
    }
}

/// <summary>
/// Computes the room along the strip and hands it to ShrinkHorizontal or ShrinkVertical. It returns
/// false, changing nothing, when the text is Vertical on a top/bottom strip or Horizontal on a
/// left/right strip; otherwise it returns true.
/// </summary>
internal bool ShrinkTabs()
{
    Size tabsSize = this.GetTabsSize();
    NTabShrinkInfo empty = NTabShrinkInfo.Empty ;
    int count = this.m_Tabs.Count;
    switch (this.m_Info.Align)
    {
        case TabAlign.Top:
        case TabAlign.Bottom:
            if (this.m_Info.TextOrientation == TextOrientation.Vertical)
            {
                return false;
            }
            // Room is the new extent minus the first-tab offset minus a per-style overhead; width
            // 300, offset 2 and four Standard tabs give 300 - 2 - (12 + 2) = 284.
            empty.SizeToFit = this.m_ResizeInfo.NewSize.Width - this.m_Info.FirstTabOffset;
            switch (this.m_Info.Style)
            {
                case TabStyle.Standard:
                    empty.SizeToFit -= ((count * 3) + 2);
                    break;
                case TabStyle.Buttons:
                    empty.SizeToFit -= (count * 5);
                    break;
                case TabStyle.MultiDocument:
                    empty.SizeToFit -= (count + 2);
                    break;
            }
            // The current size comes from m_Bounds, which may already be shrunk, so the gap is
            // measured against what is laid out now.
            empty.CurrentSize = tabsSize.Width;
            empty.PrefferedSize = this.m_PrefferedSize.Width;
            this.ShrinkHorizontal(empty);
            break;
        case TabAlign.Left:
        case TabAlign.Right:
            if (this.m_Info.TextOrientation == TextOrientation.Horizontal)
            {
                return false;
            }
            empty.SizeToFit = this.m_ResizeInfo.NewSize.Height - this.m_Info.FirstTabOffset;
            switch (this.m_Info.Style)
            {
                case TabStyle.Standard:
                    empty.SizeToFit -= ((count * 3) + 2);
                    break;
                case TabStyle.Buttons:
                    empty.SizeToFit -= (count * 5);
                    break;
                case TabStyle.MultiDocument:
                    empty.SizeToFit -= (count + 2);
                    break;
            }
            empty.CurrentSize = tabsSize.Height;
            empty.PrefferedSize = this.m_PrefferedSize.Height;
            this.ShrinkVertical(empty);
            break;
    }
    return true;
}

/// <summary>
/// Spreads the gap over the tabs in proportion to each tab's width, then clamps each width between
/// 3 and its content width.
/// </summary>
internal void ShrinkHorizontal(NTabShrinkInfo info)
{
    int count = this.m_Tabs.Count;
    // A negative gap shrinks tabs and a positive one grows them: current 300 and room 240 give
    // -60, so a 100-wide tab changes by -20 to 80 and a 50-wide tab by -10 to 40.
    int gap = info.SizeToFit - info.CurrentSize;
    for (int i = 0; i < count; i++)
    {
        NTab tab = this.m_Tabs[i];
        int size = tab.m_Bounds.Width;
        float share = ((float) size) / ((float) info.CurrentSize);
        // Ceiling rounds toward positive, so a fractional shrink loses its fraction (-10.4 becomes
        // -10) and the tabs can end up slightly longer than the room.
        int change = (int) Math.Ceiling((double) (share * gap));
        size += change;
        // A tab never grows past the width held in m_ContentBounds, so a positive gap cannot stretch
        // tabs beyond that width.
        size = Math.Min(size, tab.m_ContentBounds.Width);
        // A tab keeps at least 3 pixels even when the room is zero or negative.
        size = Math.Max(3, size);
        tab.m_Bounds.Width = size;
    }
}

/// <summary>
/// The same proportional scheme applied to heights on left and right strips.
/// </summary>
internal void ShrinkVertical(NTabShrinkInfo info)
{
    int count = this.m_Tabs.Count;
    int gap = info.SizeToFit - info.CurrentSize;
    for (int i = 0; i < count; i++)
    {
        NTab tab = this.m_Tabs[i];
        int size = tab.m_Bounds.Height;
        float share = ((float) size) / ((float) info.CurrentSize);
        int change = (int) Math.Ceiling((double) (share * gap));
        size += change;
        // Heights are clamped to the measured content height, like widths.
        size = Math.Min(size, tab.m_ContentBounds.Height);
        size = Math.Max(3, size);
        tab.m_Bounds.Height = size;
    }
}

/// <summary>
/// Sizes each tab from its text and image (the tab measures itself last, so a separator keeps
/// its own size), keeps that size as the tab's content bounds, and makes every tab as thick as
/// the thickest one, at least the strip's tab height.
/// </summary>
internal void Measure(NMeasureStringInfo info)
{
    int count = this.m_Tabs.Count;
    int thickness = this.m_Info.Height;
    bool horizontalStrip = this.m_Info.Align == TabAlign.Top || this.m_Info.Align == TabAlign.Bottom;
    // On top/bottom strips text is horizontal unless set to Vertical; on left/right strips it is
    // horizontal only when set to Horizontal.
    bool horizontalText = horizontalStrip ? this.m_Info.TextOrientation != TextOrientation.Vertical : this.m_Info.TextOrientation == TextOrientation.Horizontal;
    for (int i = 0; i < count; i++)
    {
        NTab tab = this.m_Tabs[i];
        // Each tab gets the strip's info before measuring, so OnMeasure overrides such as the
        // separator's can read Align and Height.
        tab.m_Info = this.m_Info;
        tab.m_TextSize = NUIRenderer.MeasureText(info.Graphics, tab.m_sText, info.Font, info.StringFormat);
        // Unless TextVisibility is All, only the selected tab counts its text width, though the
        // text height still sets the size across.
        bool showText = this.m_Info.TextVisibility == TabTextVisibility.All || tab.m_bSelected;
        int along = 2 * NTabStrip.TabPadding + (showText ? tab.m_TextSize.Width : 0);
        int across = tab.m_TextSize.Height;
        if (tab.GetImage() != null)
        {
            // An image adds its extent along the text direction, plus spacing only when text is
            // shown; the size across takes the larger of text height and image size.
            along += (horizontalText ? this.m_Info.ImageSize.Width : this.m_Info.ImageSize.Height) + (showText ? NTabStrip.ImageTextSpacing : 0);
            across = Math.Max(across, horizontalText ? this.m_Info.ImageSize.Height : this.m_Info.ImageSize.Width);
        }
        across += 2 * NTabStrip.TabPadding;
        // Along and across become width and height for horizontal text and are swapped for
        // vertical text.
        tab.m_Bounds.Size = horizontalText ? new Size(along, across) : new Size(across, along);
        tab.OnMeasure(info);
        // Content bounds keep the measured size, which caps how far a later shrink can grow the
        // tab back.
        tab.m_ContentBounds = tab.m_Bounds;
        thickness = Math.Max(thickness, horizontalStrip ? tab.m_Bounds.Height : tab.m_Bounds.Width);
    }
    // Both fields get the same value; UpdateTabSizes picks one by Align.
    this.m_iTabHeight = thickness;
    this.m_iTabWidth = thickness;
    this.UpdateTabSizes();
}

/// <summary>
/// Sets each tab's index, first/last flags and whether its neighbours are selected, all from the
/// order and selection at the time of the call, then lets the tab update from the info.
/// </summary>
internal void UpdateTabs()
{
    int count = this.m_Tabs.Count;
    for (int i = 0; i < count; i++)
    {
        NTab tab = this.m_Tabs[i];
        tab.m_iIndex = i;
        tab.m_bFirst = i == 0;
        tab.m_bLast = i == (count - 1);
        tab.m_bPrevSelected = i > 0 && this.m_Tabs[i - 1].m_bSelected;
        tab.m_bNextSelected = i < count - 1 && this.m_Tabs[i + 1].m_bSelected;
        tab.Update(this.m_Info);
    }
}
}
/// <summary>
/// Panel holding the content of one tab; it copies its text, image index and tooltip into its NTab
/// and takes renderer, palette and image list from its parent NTabControl.
/// </summary>
[Designer(typeof(NTabPageDesigner))]
[ToolboxItem(false)]
public class NTabPage : Panel, INRendererProvider, INPaletteProvider, INImageListProvider, INUpdateable
{
/// <summary>
/// Fields marked NCloneableField are the ones UpdateFrom copies.
/// </summary>
[NCloneableField]
internal string m_ToolTipText;
[NCloneableField]
internal int m_iImageIndex;
/// <summary>
/// Set and cleared by the NTabPageCollection insert and remove hooks.
/// </summary>
internal NTabPageCollection m_Collection;
/// <summary>
/// The linked strip tab; while it is null, SyncTab does nothing.
/// </summary>
internal NTab m_Tab;
public NTabPage()
{
    this.Dock = DockStyle.Fill;
    this.ResizeRedraw = true;
    this.Visible = false;
    this.Text = "NTabPage";
    this.m_ToolTipText = "";
    // -1 matches the DefaultValue declared on ImageIndex.
    this.m_iImageIndex = -1;
    this.m_Collection = null;
}

public NTabPage(NTab tab) : this()
{
    this.m_Tab = tab;
}

public void UpdateFrom(object from)
{
    if (!(from is NTabPage))
    {
        // Any other type, null included, throws before anything is copied.
        throw new ArgumentException("The object to update from should be a NTabPage!");
    }
    // Cloneable fields (tooltip and image index) are copied first, then control values; the linked
    // tab is not resynced here.
    NUISystem.CopyCloneableFields(from, this);
    NTabPage page = from as NTabPage;
    NUISystem.CopyControlValues(page, this);
}

public virtual void ApplyPalette(NPalette palette)
{
    // A null palette is ignored.
    if (palette == null)
    {
        return;
    }
    NUIManager.UpdateChildControls(this, palette);
}

[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
public NUIRenderer Renderer
{
    get
    {
        // Outside an NTabControl the page has no renderer.
        if (!(base.Parent is NTabControl))
        {
            return null;
        }
        NTabControl parent = (NTabControl) base.Parent;
        return parent.m_Renderer;
    }
    set
    {
        // Setting throws; the renderer belongs to the tab control.
        throw new ArgumentException("You are not allowed to set the renderer of a tab control through a child tabpage!");
    }
}

[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
public NPalette Palette
{
    get
    {
        NUIRenderer renderer = this.Renderer;
        if (renderer == null)
        {
            return null;
        }
        // The palette follows the renderer and is null when the page is not hosted.
        return renderer.m_Palette;
    }
    set
    {
        throw new ArgumentException("You are not allowed to set the Palette through a NTabPage object.");
    }
}

[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
public PaletteInheritance PaletteInheritance
{
    get
    {
        // Reports that everything is inherited; assignments are ignored.
        return PaletteInheritance.All;
    }
    set
    {
    }
}

[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
public ImageList ImageList
{
    get
    {
        // A null parent gives no list; any other parent is cast to NTabControl, so a parent of
        // another type makes the cast throw.
        if (base.Parent == null)
        {
            return null;
        }
        NTabControl parent = (NTabControl) base.Parent;
        return parent.m_TabStripHost.m_TabStrip.m_ImageList;
    }
    set
    {
        // The setter shows a message and stores nothing.
        MessageBox.Show("You may not set the imagelist through the tabpage. Use its parent instead.");
    }
}

protected override void OnPaintBackground(PaintEventArgs e)
{
    // Without a palette that has the XP theme enabled, the standard background is drawn; with one,
    // the parent's themed background is painted into the page.
    if (this.Palette == null || !this.Palette.IsXPThemeEnabled)
    {
        base.OnPaintBackground(e);
    }
    else
    {
        NUIRenderer.DrawThemeParentBackground(base.Handle, e.Graphics, base.ClientRectangle);
    }
}

protected override void OnControlAdded(ControlEventArgs e)
{
    base.OnControlAdded(e);
    // A page with no parent adds the child without a palette.
    if (base.Parent == null)
    {
        return;
    }
    Control control = e.Control;
    // The new child gets the page's palette and is repainted at once.
    NUIManager.ApplyPalette(control, this.Palette, false);
    control.Refresh();
}

/// <summary>
/// Copies the page's values into the linked tab; every setter that changes them calls this.
/// </summary>
internal void SyncTab()
{
    if (this.m_Tab == null)
    {
        return;
    }
    this.m_Tab.m_iImageIndex = this.m_iImageIndex;
    this.m_Tab.m_sText = base.Text;
    this.m_Tab.m_sToolTipText = this.m_ToolTipText;
}

[EditorBrowsable(EditorBrowsableState.Always), Browsable(true)]
public override string Text
{
    get
    {
        return base.Text;
    }
    set
    {
        // The base text is set first so that SyncTab copies the new value; the parent, cast to
        // NTabControl, is then reinitialised.
        base.Text = value;
        this.SyncTab();
        if (base.Parent != null)
        {
            NTabControl parent = (NTabControl) base.Parent;
            parent.Init();
        }
    }
}
[DefaultValue(""), Description("Gets or sets the tooltip text value for the tab page."), Category("Nevron.TabPage")]
public string ToolTipText
{
    get
    {
        return this.m_ToolTipText;
    }
    set
    {
        // Equal values are skipped; a tooltip change is only synced, with no reinitialising.
        if (value != this.m_ToolTipText)
        {
            this.m_ToolTipText = value;
            this.SyncTab();
        }
    }
}

[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
public DockStyle Dock
{
    get
    {
        return base.Dock;
    }
    set
    {
        // Only Fill is accepted; other values are ignored, so the page keeps filling its parent.
        if (value == DockStyle.Fill)
        {
            base.Dock = value;
        }
    }
}
[Category("Nevron.TabPage"), Editor(typeof(NImageIndexEditor), typeof(UITypeEditor)), Description("Gets or sets the image index for the tabpage."), DefaultValue(-1)]
public int ImageIndex
{
    get
    {
        return this.m_iImageIndex;
    }
    set
    {
        if (value != this.m_iImageIndex)
        {
            // After syncing, only the tab strip is reinitialised, not the whole tab control.
            this.m_iImageIndex = value;
            this.SyncTab();
            if (base.Parent != null)
            {
                NTabControl parent = (NTabControl) base.Parent;
                parent.m_TabStripHost.m_TabStrip.Init();
            }
        }
    }
}

[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
public Color BackColor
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

/// <summary>
/// Returning false keeps the designer from writing BackColor into generated code.
/// </summary>
[NObfuscatorVisible(false)]
bool ShouldSerializeBackColor()
{
    return false;
}
[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
public Color ForeColor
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

/// <summary>
/// Returning false keeps the designer from writing ForeColor into generated code.
/// </summary>
[NObfuscatorVisible(false)]
bool ShouldSerializeForeColor()
{
    return false;
}
}
/// <summary>
/// Page list kept in step with the tab control's Controls: insert adds a page as a child, remove
/// detaches it, clear removes all NTabPage children.
/// </summary>
public class NTabPageCollection : NCollectionBase
{
    internal NTabControl m_TabControl;
    public NTabPageCollection(NTabControl tabControl)
    {
        this.m_TabControl = tabControl;
    }
    public int Add(NTabPage page)
    {
        // A duplicate page is rejected with -1.
        if (this.Contains(page))
        {
            return -1;
        }
        return base.List.Add(page);
    }
    public void AddRange(NTabPage[] pages)
    {
        foreach (NTabPage page in pages)
        {
            this.Add(page);
        }
    }
    public void Remove(NTabPage page)
    {
        if (this.Contains(page))
        {
            base.List.Remove(page);
        }
    }
    public void Insert(int index, NTabPage page)
    {
        // Inserting a duplicate is ignored and reports nothing.
        if (!this.Contains(page))
        {
            base.List.Insert(index, page);
        }
    }
    public NTabPage this[int index]
    {
        get
        {
            return (base.List[index] as NTabPage);
        }
    }
    public bool Contains(NTabPage page)
    {
        return base.List.Contains(page);
    }
    public int IndexOf(NTabPage page)
    {
        return base.List.IndexOf(page);
    }
    /// <summary>
    /// Finds the strip tab whose m_Param is this page, by reference, or returns null when no tab
    /// holds it.
    /// </summary>
    internal NTab GetTab(NTabPage page)
    {
        int count = this.m_TabControl.m_TabStripHost.m_TabStrip.m_Tabs.Count;
        for (int i = 0; i < count; i++)
        {
            NTab tab = this.m_TabControl.m_TabStripHost.m_TabStrip.m_Tabs[i];
            NTabPage page2 = (NTabPage) tab.m_Param;
            if (page2 == page)
            {
                return tab;
            }
        }
        return null;
    }
    /// <summary>
    /// Returns the tab's page only when it belongs to this collection, otherwise null.
    /// </summary>
    internal NTabPage GetPage(NTab tab)
    {
        NTabPage page = tab.m_Param as NTabPage;
        int count = this.Count;
        for (int i = 0; i < count; i++)
        {
            NTabPage page2 = this[i];
            if (page == page2)
            {
                return page2;
            }
        }
        return null;
    }
    /// <summary>
    /// Hides every other page; visiblePage itself is not made visible here.
    /// </summary>
    internal void HideAllExcept(NTabPage visiblePage)
    {
        int count = base.Count;
        for (int i = 0; i < count; i++)
        {
            NTabPage page = (NTabPage) base.List[i];
            if (page != visiblePage)
            {
                page.Visible = false;
            }
        }
    }
    /// <summary>
    /// Exchanges the page with the one at index; an index out of range or a page not in the list
    /// changes nothing. With A, B, C, SwapPage(C, 0) gives C, B, A.
    /// </summary>
    internal void SwapPage(NTabPage page, int index)
    {
        if ((index >= 0) && (index <= (this.Count - 1)))
        {
            int index2 = base.List.IndexOf(page);
            if (index2 != -1)
            {
                NTabPage page2 = (NTabPage) base.List[index];
                base.List[index] = page;
                base.List[index2] = page2;
            }
        }
    }
    /// <summary>
    /// Unlike Remove, this skips the membership check and works on InnerList instead of List.
    /// </summary>
    internal void RemoveSilently(NTabPage page)
    {
        base.InnerList.Remove(page);
    }
    /// <summary>
    /// Moves an existing page, or appends a new one, to the end through InnerList; with A, B, C,
    /// MoveToEnd(A) gives B, C, A.
    /// </summary>
    internal void MoveToEnd(NTabPage page)
    {
        if (base.InnerList.Contains(page))
        {
            base.InnerList.Remove(page);
        }
        base.InnerList.Add(page);
    }
    protected override void OnInsertComplete(int index, object value)
    {
        base.OnInsertComplete(index, value);
        NTabPage page = value as NTabPage;
        // The back-reference is set before the page joins the control's children.
        page.m_Collection = this;
        if ((this.m_TabControl != null) && (!this.m_TabControl.Controls.Contains(page)))
        {
            this.m_TabControl.Controls.Add(page);
            // The child index is one past the list position: a page inserted at 0 becomes child 1.
            this.m_TabControl.Controls.SetChildIndex(page, index + 1);
        }
    }
    protected override void OnRemoveComplete(int index, object value)
    {
        NTabPage page = value as NTabPage;
        // Clears the back-reference and detaches the page from the control.
        page.m_Collection = null;
        if (this.m_TabControl.Controls.Contains(page))
        {
            this.m_TabControl.Controls.Remove(page);
        }
        base.OnRemoveComplete(index, value);
    }
    protected override void OnClear()
    {
        base.OnClear();
        int count = this.m_TabControl.Controls.Count;
        // Walks backwards so RemoveAt does not shift children not yet visited; only NTabPage
        // children are removed.
        for (int i = count - 1; i >= 0; i--)
        {
            Control control = this.m_TabControl.Controls[i];
            if (control is NTabPage)
            {
                this.m_TabControl.Controls.RemoveAt(i);
            }
        }
    }
}
}

namespace Nevron.UI.WinForm.Controls
{
/// <summary>
/// Holds a reference to its strip and an untyped ArrayList of items.
/// </summary>
internal class NTabStripItems
{
    internal ArrayList m_Items;
    internal NTabStrip m_Strip;
    internal NTabStripItems(NTabStrip strip)
    {
        this.m_Strip = strip;
        this.m_Items = new ArrayList();
    }
}
/// <summary>
/// Non-selectable, owner-drawn tab with a fixed length of 10 pixels along the strip; the default
/// Space style draws nothing.
/// </summary>
public class NTabSeparator : NTab
{
internal SeparatorStyle m_Style;
public NTabSeparator()
{
    this.m_bSeparator = true;
    this.m_bOwnerDraw = true;
    this.m_bSelectable = false;
    this.m_Style = SeparatorStyle.Space;
}

protected internal override void OnMeasure(NMeasureStringInfo info)
{
    // Replaces the size Measure computed: 10 along the strip and the strip's Height across it.
    switch (this.m_Info.Align)
    {
        case TabAlign.Top:
        case TabAlign.Bottom:
            this.m_Bounds.Size = new Size(10, this.m_Info.Height);
            return;
        case TabAlign.Left:
        case TabAlign.Right:
            this.m_Bounds.Size = new Size(this.m_Info.Height, 10);
            return;
        default:
            return;
    }
}

protected internal override void OnPaint(Graphics g)
{
    // Drawing needs a parent and a palette; the Space style leaves the gap blank.
    if ((this.m_Info.Parent != null) && (this.m_Style != SeparatorStyle.Space))
    {
        NPalette palette = this.m_Info.Parent.Palette;
        if (palette == null)
        {
            return;
        }
        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.Dark;
                g.DrawLine(NUIRenderer.SharedPen, (int) (this.m_Bounds.Left + 5), (int) (this.m_Bounds.Top + 3), (int) (this.m_Bounds.Left + 5), (int) (this.m_Bounds.Bottom - 4));
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.LightLight;
                g.DrawLine(NUIRenderer.SharedPen, (int) (this.m_Bounds.Left + 6), (int) (this.m_Bounds.Top + 4), (int) (this.m_Bounds.Left + 6), (int) (this.m_Bounds.Bottom - 3));
                return;
            case TabAlign.Left:
            case TabAlign.Right:
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.Dark;
                g.DrawLine(NUIRenderer.SharedPen, (int) (this.m_Bounds.Left + 3), (int) (this.m_Bounds.Top + 5), (int) (this.m_Bounds.Right - 4), (int) (this.m_Bounds.Top + 5));
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.LightLight;
                g.DrawLine(NUIRenderer.SharedPen, (int) (this.m_Bounds.Left + 4), (int) (this.m_Bounds.Top + 6), (int) (this.m_Bounds.Right - 3), (int) (this.m_Bounds.Top + 6));
                return;
            default:
                return;
        }
    }
}

public SeparatorStyle Style
{
    get
    {
        return this.m_Style;
    }
    set
    {
        if (this.m_Style != value)
        {
            this.m_Style = value;
            // A change repaints only the separator's own bounds; its size does not depend on the
            // style.
            if (this.m_Info.Parent != null)
            {
                this.m_Info.Parent.Invalidate(this.m_Bounds);
            }
        }
    }
}
}
/// <summary>
/// Inputs for a shrink pass: the room available, the preferred extent and the current extent along
/// the strip.
/// </summary>
public struct NTabShrinkInfo
{
public int SizeToFit;
public int PrefferedSize;
public int CurrentSize;
/// <summary>
/// Empty is the default value with every field zero; ShrinkTabs starts from it.
/// </summary>
public static NTabShrinkInfo Empty;
public NTabShrinkInfo(int sizeToFit, int prefferedSize, int currSize)
{
    this.SizeToFit = sizeToFit;
    this.PrefferedSize = prefferedSize;
    this.CurrentSize = currSize;
}
}
}
