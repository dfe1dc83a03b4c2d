/*
 * Provides the pieces for picking and editing advanced gradient fills: thumbnail panels that
 * render a gradient description, a selector that fills its panel list either with 15 standard
 * gradients of one scheme or with custom gradients read from and written to a gallery, an editor
 * control where gradient points are dragged over a 0–100 percent grid framed by two rulers, and
 * the text form a gallery item uses to store a gradient. The selector keeps custom panels in a
 * second list, so they survive switching between the standard and custom views. In the editor,
 * mouse down picks the nearest point, mouse move rewrites its percent coordinates, and each change
 * drops the cached 128-pixel render and repaints. The ruler rectangles set on Load define the
 * paint area that converts between percents and pixels in both directions.
 */
namespace Nevron.Editors
{
	using System;
	using System.Text;
	using System.Collections;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Drawing.Imaging;
	using System.ComponentModel;
	using System.Windows.Forms;
	
	using Nevron.Utility;
	using Nevron.GraphicsCore;

	
	#region Class NAdvancedGradientImagePanel
	/// <summary>
	/// Thumbnail panel for one gradient description; the selector creates every panel with itself
	/// as the owning ImageSelector and a border distance of 4.
	/// </summary>
	internal class NAdvancedGradientImagePanel : BitmapPanel
	{
		// Variables
		protected NAdvancedGradientFillStyle 	m_AdvancedGradientDescription;
		/// <summary>
		/// Only panels with this flag set are written by SaveGallery and kept by the selector's
		/// SelectedAdvancedGradientDescription setter; panels loaded from the gallery get it set in
		/// Init.
		/// </summary>
		protected bool 							m_bStoreInGallery;
		protected string 						m_sAlias;
		
		public NAdvancedGradientImagePanel(ImageSelector imageSelector, int nDistanceFromBorder, NAdvancedGradientFillStyle advancedGradientDescription) : base(imageSelector, nDistanceFromBorder)
		{
			m_AdvancedGradientDescription = advancedGradientDescription;
			m_bStoreInGallery = false;
			m_sAlias = "";
		}

		// Properties
		public NAdvancedGradientFillStyle AdvancedGradientDescription
		{
			get{return m_AdvancedGradientDescription;}
			set{m_AdvancedGradientDescription = value;}
		}

		public bool StoreInGallery
		{
			get{return m_bStoreInGallery;}
			set{m_bStoreInGallery = value;}
		}

		public string Alias
		{
			get{return m_sAlias;}
			set{m_sAlias = value;}
		}
		
		// Methods
		protected override void OnRequestBitmap(Size szBitmapSize)
		{
			// The previous bitmap is disposed before a new one is assigned, so each request
			// replaces the panel's bitmap rather than adding another.
			if(m_Bitmap != null)
			{
				m_Bitmap.Dispose();
			}

			if(m_bEnableAlphaChannel)
			{
				// A translucent background is previewed with CreatePreview only when the base
				// class enables the alpha channel; an opaque background, or alpha disabled, falls
				// through to the opaque path below.
				if(m_AdvancedGradientDescription.BackgroundColor.A != 255)
				{
					m_Bitmap = m_AdvancedGradientDescription.CreatePreview(szBitmapSize, Color.Black, 0);
					return;
				}
			}

			// create a clone of the advanced gradient so the user won't see
			// the alpha channel changes
			NAdvancedGradientFillStyle advancedGradient = (NAdvancedGradientFillStyle)m_AdvancedGradientDescription.Clone();
			// Only the clone's background alpha is forced to 255, so the stored description keeps
			// its own alpha; for example, a background of alpha 80 still previews fully opaque.
			advancedGradient.BackgroundColor = Color.FromArgb(255, advancedGradient.BackgroundColor);
				
			m_Bitmap = advancedGradient.GetBitmap(szBitmapSize, PixelFormat.Format32bppArgb);
		}

		public override object Clone()
		{
			// MemberwiseClone copies references, so the clone shares the same gradient description
			// object and alias string with the original.
			NAdvancedGradientImagePanel clonedPanel = (NAdvancedGradientImagePanel)this.MemberwiseClone();;
			
			// set the bitmap to null so on request it will be automatically created
			clonedPanel.m_Bitmap = null;
			
			return clonedPanel;
		}

		/// <summary>
		/// Changes the alpha on the shared description itself rather than on a copy, so every clone
		/// made with Clone that shares it sees the new alpha too.
		/// </summary>
		public override void SetAlpha(int nAlpha)
		{
			m_AdvancedGradientDescription.BackgroundColor = Color.FromArgb(nAlpha, m_AdvancedGradientDescription.BackgroundColor);
			this.Clear();
		}

		// the bitmap does not depend on the size
		protected override bool IsBitmapSizeRelevant()
		{
			return false;
		}
	}
	#endregion


	#region Class NAdvancedGradientSelector
	/// <summary>
	/// Holds NAdvancedGradientImagePanel objects in the base m_arrPanels list; the casts in this
	/// class assume no other panel type is ever added to it.
	/// </summary>
	internal class NAdvancedGradientSelector : ImageSelector
	{
		// Variables
		protected bool			m_bUseCustomGradients;
		/// <summary>
		/// Custom panels live here as well as in m_arrPanels while the custom view is shown;
		/// LoadGradientsInSelector copies them back into m_arrPanels after each ClearPanels.
		/// </summary>
		protected ArrayList 	m_arrCustomAdvancedGradients;

		// Construction
		public NAdvancedGradientSelector(Size panelSize, Size panelDistance, LayoutStrategy layoutStrategy) : base(panelSize, panelDistance, layoutStrategy)
		{
			m_bUseCustomGradients			= true;
			m_arrCustomAdvancedGradients	= new ArrayList();
			
			this.Init();
		}
		
		/// <summary>
		/// Defaults to 60x60 panels spaced 2 pixels apart with horizontal overflow layout.
		/// </summary>
		public NAdvancedGradientSelector() : base(new Size(60, 60), new Size(2, 2), LayoutStrategy.lsHorizontalOverflow)
		{
			m_bUseCustomGradients			= true;
			m_arrCustomAdvancedGradients	= new ArrayList();
			
			this.Init();
		}

		// Properties
		public ArrayList CustomAdvancedGradients
		{
			get{return m_arrCustomAdvancedGradients;}
		}

		public NAdvancedGradientFillStyle SelectedAdvancedGradientDescription
		{
			get
			{
				// Returns null when nothing is selected; otherwise the selected panel's
				// description object itself, not a copy.
				NAdvancedGradientImagePanel selectedPanel = (NAdvancedGradientImagePanel)this.SelectedPanel;
				if(selectedPanel == null)
				{
					return null;
				}
				else
				{
					return selectedPanel.AdvancedGradientDescription;
				}

			}
			set
			{
				// Setting a description first reduces the shown list to the gallery-stored panels,
				// then either selects an Equals match or appends a new panel. For example, with [A
				// stored, S1, S2] and a value equal to A, the list becomes [A] and index 0 is
				// selected; with no match it becomes [A, new] and index 1 is selected.
				int nIndex;
				
				// remove the not custom panels
				for(nIndex = m_arrPanels.Count - 1; nIndex >= 0 ; nIndex--)
				{
					NAdvancedGradientImagePanel imagePanel = (NAdvancedGradientImagePanel)m_arrPanels[nIndex];

					if(!imagePanel.StoreInGallery)
					{
						// Panels are removed from the end toward the start, so RemoveAt never
						// shifts an entry that has not been visited yet.
						m_arrPanels.RemoveAt(nIndex);
					}
				}

				// find whether there is already a gradient panel with the specified Advanced Gradient descriptions
				for(nIndex = 0; nIndex < m_arrPanels.Count; nIndex++)
				{
					NAdvancedGradientImagePanel imagePanel = (NAdvancedGradientImagePanel)m_arrPanels[nIndex];
					if(imagePanel.AdvancedGradientDescription.Equals(value))
					{
						break;
					}
				}

				// if not found, create a new one and insert it in the custom collection
				if(nIndex < m_arrPanels.Count)
				{
					this.SelectedPanelIndex = nIndex;
				}
				else
				{
					// The new panel is not flagged StoreInGallery, so the next call to this setter
					// drops it from the shown list, although it stays in the custom list.
					NAdvancedGradientImagePanel newPanel = new 
						NAdvancedGradientImagePanel(this, 4, value);
					m_arrPanels.Add(newPanel);
					m_arrCustomAdvancedGradients.Add(newPanel);

					this.SelectedPanelIndex = m_arrPanels.Count - 1;
					this.RearrangePanels();
				}

				this.SmartInvalidate();
			}
		}
		
		// Methods
		public void LoadGradientsInSelector(bool bUseCustomGradients, AdvancedGradientScheme nAdvancedGradientScheme)
		{
			// The old selection index is kept so the same position can be reselected after
			// reloading, clamped to the new count.
			int nSelectedIndex = this.SelectedPanelIndex;
			
			// clear the panels first
			this.ClearPanels();
			
			if(bUseCustomGradients)
			{
				for(int nIndex = 0; nIndex < m_arrCustomAdvancedGradients.Count; nIndex++)
				{
					// The same panel objects are shared with the custom list, not copies.
					m_arrPanels.Add(m_arrCustomAdvancedGradients[nIndex]);
				}
			}
			else
			{
				NAdvancedGradientImagePanel gradientPanel;
				NAdvancedGradientFillStyle advancedGradient;
				// insert the 15 standard gradients
				for(int nIndex = 0; nIndex < 15; nIndex ++)
				{
					// Each standard gradient is built from the scheme plus its variant number, 0
					// to 14.
					advancedGradient = new NAdvancedGradientFillStyle(nAdvancedGradientScheme, nIndex);

					gradientPanel = new 
						NAdvancedGradientImagePanel(this, 4, advancedGradient);
					m_arrPanels.Add(gradientPanel);
				}
			}

			this.RearrangePanels();

			// Example: index 12 selected in the standard view, then switching to 3 custom panels
			// selects index 2; with no panels the index becomes -1 and no selection is set.
			if(nSelectedIndex >= m_arrPanels.Count)
			{
				nSelectedIndex = m_arrPanels.Count - 1;
			}
			
			if(nSelectedIndex >= 0)
			{
				this.SelectedPanelIndex = nSelectedIndex;
			}
		}
		
		internal void SaveGallery()
		{
			int nIndex;
			NAdvancedGradientImagePanel imagePanel;
			NAdvancedGradientGallery gradientGallery = new NAdvancedGradientGallery();
			
			// Clearing first ensures the registry receives only the flagged panels added below,
			// whatever the new gallery object starts with.
			gradientGallery.Clear();
			
			for(nIndex = 0; nIndex < m_arrCustomAdvancedGradients.Count; nIndex++)
			{
				imagePanel = (NAdvancedGradientImagePanel)m_arrCustomAdvancedGradients[nIndex];
				if(imagePanel.StoreInGallery)
				{
					gradientGallery.Add(new NAdvancedGradientGalleryItem(imagePanel.AdvancedGradientDescription, imagePanel.Alias));
				}
			}
			
			gradientGallery.WriteToRegistry();
		}
        
		protected void Init()
		{
			// clear the panels
			this.ClearPanels();
			// Init rebuilds the custom list from scratch, so calling it again does not duplicate
			// gallery entries.
			m_arrCustomAdvancedGradients.Clear();

			// read all custom advanced gradients from the registry
			NAdvancedGradientImagePanel pPanel;
			NAdvancedGradientGalleryItem pGradient;
			NAdvancedGradientGallery pGradientGallery = new NAdvancedGradientGallery();
			
			for(int nIndex = 0; nIndex < pGradientGallery.Count; nIndex++)
			{
				pGradient = (NAdvancedGradientGalleryItem)pGradientGallery[nIndex];
				pPanel = new NAdvancedGradientImagePanel(this, 4, pGradient.AdvancedGradientDescription);
				pPanel.Alias = pGradient.Alias;
				pPanel.StoreInGallery = true;
				m_arrCustomAdvancedGradients.Add(pPanel);
			}

			// Both constructors set m_bUseCustomGradients to true, so this shows the custom list
			// and the default scheme is not used here.
			this.LoadGradientsInSelector(m_bUseCustomGradients, default(AdvancedGradientScheme));
			this.RearrangePanels();
		}
        
		/// <summary>
		/// Disposes every panel currently shown before emptying the list.
		/// </summary>
		protected void ClearPanels()
		{
			for (int nIndex = 0; nIndex < m_arrPanels.Count; nIndex++)
			{
				NAdvancedGradientImagePanel imagePanel = (NAdvancedGradientImagePanel)m_arrPanels[nIndex];
				imagePanel.Dispose();
			}
			m_arrPanels.Clear();
		}
	}
	#endregion

	#region Class NAGEditorUC
	/// <summary>
	/// Editor surface for one gradient description: the gradient is drawn stretched over the area
	/// between the rulers, and each point is a small square that can be dragged. Point X and Y are
	/// percents, 0 to 100, of that area.
	/// </summary>
	[
	ToolboxItem(false),
	EditorBrowsable(EditorBrowsableState.Never)
	]
	public class NAGEditorUC : UserControl
	{
		// Variables
		private NRuler				m_HorzRuler;
		private NRuler				m_VertRuler;
		
		protected bool				m_bDraggingPoint;
		/// <summary>
		/// Index into the description's Points; the setter does not range-check, and ActivePoint
		/// returns null when the index is out of range.
		/// </summary>
		protected int				m_nActivePointIndex;
		/// <summary>
		/// Half-size in pixels of each point's marker square; OnMouseDown also scales it into
		/// percent units for hit testing.
		/// </summary>
		protected int				m_nHotSpotArea;
		/// <summary>
		/// Width and height in pixels of the cached gradient render, which is then stretched to the
		/// paint area.
		/// </summary>
		protected int				m_nRenderSize;
		protected NAdvancedGradientFillStyle	 m_GradientDescription;
		
		/// <summary>
		/// Render of the current description; ClearCachedBitmap disposes it and OnPaint recreates
		/// it on demand.
		/// </summary>
		private Bitmap 				m_ImageCache;
		
		private System.ComponentModel.Container components = null;
		private System.EventHandler m_GradientChanged;

		// Construction
		public NAGEditorUC()
		{
			this.InitializeComponent();
			
			m_HorzRuler = new NRuler();
			m_VertRuler = new NRuler();

			m_bDraggingPoint		= false;
			m_nHotSpotArea			= 3;
			m_nRenderSize			= 128;

			m_HorzRuler.MinValue = 0;
			m_HorzRuler.MaxValue = 100;
			m_HorzRuler.Horz     = true;

			m_VertRuler.MinValue = 0;
			m_VertRuler.MaxValue = 100;
			m_VertRuler.Horz     = false;
		}

		// Properties
		public int ActivePointIndex
		{
			get{return m_nActivePointIndex;}
			set{m_nActivePointIndex = value;}
		}

		public NAdvancedGradientPoint ActivePoint
		{
			get
			{
				if(m_nActivePointIndex >= 0 && m_nActivePointIndex < m_GradientDescription.Points.Count)
				{
					return (NAdvancedGradientPoint)m_GradientDescription.Points[m_nActivePointIndex];
				}

				return null;
			}
		}

		public NAdvancedGradientFillStyle AdvancedGradientDescription
		{
			get{return m_GradientDescription;}
			set{m_GradientDescription = value;}
		}
		
		// Methods
		public void AddPoint()
		{
			// The new white point becomes the active one (the last index), and the preview is
			// redrawn at once.
			m_GradientDescription.Points.Add(new NAdvancedGradientPoint(Color.White, 50f, 50f, 0f, 50f, default(AGPointShape)));
			m_nActivePointIndex = m_GradientDescription.Points.Count - 1;
			this.UpdatePreview();
		}

		public void DeletePoint(int nIndex)
		{
			if(nIndex < 0 || nIndex >= m_GradientDescription.Points.Count)
			{
				return;
			}
			
			m_GradientDescription.Points.RemoveAt(nIndex);
			// Keeps the active index on the same point when an earlier one is removed. Example: 3
			// points, active 2, delete 0 gives active 1; deleting the active point 0 gives -1,
			// which the next check moves to the last point, or leaves at -1 when the list is
			// empty.
			if(m_nActivePointIndex >= nIndex)
			{
				m_nActivePointIndex --;
			}
			if(m_nActivePointIndex < 0)
			{
				m_nActivePointIndex = m_GradientDescription.Points.Count - 1;
			}
			
			this.UpdatePreview();
		}

		public event EventHandler GradientChanged
		{
			add{m_GradientChanged += value;}
			remove{m_GradientChanged -= value;}
		}
	
		protected override void Dispose(bool disposing)
		{
			if(disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		protected void OnGradientChanged()
		{
			// In this class the event is raised only when a point is picked or dragged, not by
			// AddPoint or DeletePoint.
			if(this.m_GradientChanged != null)
			{
				m_GradientChanged(this, new EventArgs());
			}
		}
		
		/// <summary>
		/// Draws immediately through a Graphics created from the window handle instead of waiting
		/// for a Paint message, after dropping the cache so the new render reflects the current
		/// description.
		/// </summary>
		public void UpdatePreview()
		{
			this.ClearCachedBitmap();
			this.OnPaint(null);
		}

		protected void ClearCachedBitmap()
		{
			if(m_ImageCache != null)
			{
				m_ImageCache.Dispose();
				m_ImageCache = null;
			}
		}

		/// <summary>
		/// Draws the cached gradient, then the point markers, then both rulers, then the frame, in
		/// that order, so markers and rulers sit on top of the gradient.
		/// </summary>
		protected void OnPaint(Graphics graphics)
		{
			if(m_GradientDescription == null)
			{
				return;
			}
			
			Graphics ownGraphics;
			// A null argument means this method creates its own Graphics from the window handle;
			// only that one is disposed at the end, while a caller's Graphics is left open.
			if(graphics == null)
			{
				ownGraphics = Graphics.FromHwnd(this.Handle);
			}
			else
			{
				ownGraphics = graphics;
			}
			
			// The gradient is rendered only when the cache is empty, so marker or ruler updates
			// that skip ClearCachedBitmap reuse the old render.
			if(m_ImageCache == null)
			{
				m_ImageCache = m_GradientDescription.GetBitmap(new Size(m_nRenderSize, m_nRenderSize), PixelFormat.Format32bppArgb);
			}
			
			ownGraphics.DrawImage(m_ImageCache, GetPaintArea(),
										   0, 0, m_nRenderSize, m_nRenderSize, GraphicsUnit.Pixel);

			for(int nIndex = 0; nIndex < m_GradientDescription.Points.Count; nIndex++)
			{
				NAdvancedGradientPoint gradientPoint = (NAdvancedGradientPoint)m_GradientDescription.Points[nIndex];
				// Point coordinates are truncated to whole percents before mapping, so 49.9 maps
				// as 49.
				Point ptPoint = GetPaintPoint(new Point((int)gradientPoint.X, (int)gradientPoint.Y));
				
				Color trackColor = GetTrackColorFromPoint(m_GradientDescription.BackgroundColor, gradientPoint);
				
				Pen trackPen = new Pen(trackColor, 1);
				trackPen.ResetTransform();
				// With m_nHotSpotArea 3, each marker is a 6x6 square centred on the point's pixel.
				ownGraphics.DrawRectangle(trackPen, ptPoint.X - m_nHotSpotArea, ptPoint.Y - m_nHotSpotArea, 
					m_nHotSpotArea * 2, m_nHotSpotArea * 2);

				// The active point also gets a cross inside its square, inset one pixel from the
				// edges.
				if(m_nActivePointIndex == nIndex)
				{
					ownGraphics.DrawLine(trackPen, ptPoint.X, ptPoint.Y - m_nHotSpotArea + 1, ptPoint.X, ptPoint.Y + m_nHotSpotArea - 1);
					ownGraphics.DrawLine(trackPen, ptPoint.X - m_nHotSpotArea + 1, ptPoint.Y, ptPoint.X + m_nHotSpotArea - 1, ptPoint.Y);
				}
				trackPen.Dispose();
			}
			
			m_HorzRuler.OnPaint(ownGraphics);
			m_VertRuler.OnPaint(ownGraphics);

			// draw the own frame
			this.Draw3DFrame(ownGraphics, new Rectangle(0, 0, this.Width, this.Height), Color.FromKnownColor(KnownColor.ControlDark), Color.FromKnownColor(KnownColor.ControlLightLight));

			if(graphics == null)
			{
				ownGraphics.Dispose();
			}
		}

		/// <summary>
		/// Picks black or white for the marker so it contrasts with what is under it; points with
		/// intensity below 5 are judged against the background colour instead of their own colour.
		/// </summary>
		protected Color GetTrackColorFromPoint(Color backgroundColor, NAdvancedGradientPoint advancedGradientPoint)
		{
			double nDistance;
			
			if(advancedGradientPoint.Intensity < 5)
			{
				// use the background color
				nDistance = backgroundColor.R * backgroundColor.R + 
							backgroundColor.G * backgroundColor.G + 
							backgroundColor.B * backgroundColor.B;
			}
			else
			{
				// use the point color
				nDistance = advancedGradientPoint.Color.R * advancedGradientPoint.Color.R + 
							advancedGradientPoint.Color.G * advancedGradientPoint.Color.G + 
							advancedGradientPoint.Color.B * advancedGradientPoint.Color.B;
			}
			
			// The threshold is 128*128*3 = 49152. Example: grey (200,200,200) sums to 120000 and
			// gets black; grey (128,128,128) sums to exactly 49152 and gets white.
			if(nDistance > 128*128*3)
			{
				// the color is light so return black as a track color
				return Color.Black;
			}
			
			// the color is dark so return white as a track color
			return Color.White;
		}
		
		/// <summary>
		/// OnPaint passes ControlDark as the first colour, so the top and left edges come out dark
		/// and the bottom and right light, which looks sunken.
		/// </summary>
		protected void Draw3DFrame(Graphics graphics, Rectangle rect, Color colorLight, Color colorDark)
		{
			Pen penLight = new Pen(colorLight, 1);
			Pen penDark  = new Pen(colorDark, 1);
			graphics.DrawLine(penLight, rect.Left, rect.Top, rect.Right - 1, rect.Top);
			graphics.DrawLine(penLight, rect.Left, rect.Top, rect.Left, rect.Bottom - 1);
			
			graphics.DrawLine(penDark, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1);
			graphics.DrawLine(penDark, rect.Left, rect.Bottom - 1, rect.Right, rect.Bottom - 1);
			
			penLight.Dispose();
			penDark.Dispose();
		}
		
		protected Rectangle GetPaintArea()
		{
			// The paint area takes its X and width from the horizontal ruler and its Y and height
			// from the vertical ruler, so it is empty until OnLoad positions them.
			return new Rectangle(m_HorzRuler.Position.Left, m_VertRuler.Position.Top, m_HorzRuler.Position.Width, m_VertRuler.Position.Height);
		}

		protected Point GetPaintPoint(Point ptPercentPoint)
		{
			// get the area in which the gradient must be drawn
			Rectangle rcPaintArea = GetPaintArea();
			
			// validate the paint area size
			if(rcPaintArea.Width	== 0 ||
			   rcPaintArea.Height	== 0)
			{
				return new Point(0,0);
			}

			// Adding .5 rounds to the nearest pixel. Example: for a 288-pixel client area OnLoad
			// gives an area at (11,11) sized 276x276, so 50 percent maps to 138.5, giving 138, and
			// then pixel 149.
			int nX = (int)((float)ptPercentPoint.X * (float)rcPaintArea.Width / 100f + .5f);
			int nY = (int)((float)ptPercentPoint.Y * (float)rcPaintArea.Height / 100f + .5f);

			return new Point(rcPaintArea.Left + nX, rcPaintArea.Top + nY);
		}
		
		protected Point GetPercentPoint(Point ptMouse)
		{
			// get the area in which the gradient must be drawn
			Rectangle rcPaintArea = GetPaintArea();
			
			// validate the area size
			if(rcPaintArea.Width	== 0 ||
			   rcPaintArea.Height	== 0)
			{
				return new Point(0,0);
			}

			// offset the mouse with the origin of the paint area
			// doing this will make the remaining calculations esier
			ptMouse.X -= rcPaintArea.Left;
			ptMouse.Y -= rcPaintArea.Top;

			// Integer division truncates. Example with the 276-pixel area at left 11: mouse x 149
			// becomes 138, then 138*100/276 = 50; positions outside the area are clamped into 0 to
			// 100 below.
			int nX = ptMouse.X * 100 / rcPaintArea.Width;
			int nY = ptMouse.Y * 100 / rcPaintArea.Height;
			
			// normally we in general should not need it, but just in case
			if(nX < 0)
			{
				nX = 0;
			}
			if(nX > 100)
			{
				nX = 100;
			}
			if(nY < 0)
			{
				nY = 0;
			}
			if(nY > 100)
			{
				nY = 100;
			}

			return new Point(nX, nY);
		}

		// Event handlers
		private void OnMouseDown(object sender, MouseEventArgs e)
		{
			// get the area in which the gradient must be drawn
			Rectangle rcPaintArea = GetPaintArea();
			
			// calculate the percent point of the mouse
			Point ptPercentPoint = GetPercentPoint(new Point(e.X, e.Y));
			
			m_bDraggingPoint = false;
			
			
			// loop through hotspots of increasing area
			int nMaxHotSpotArea = this.m_nHotSpotArea * this.m_nRenderSize / 100 + 1;
			for(int hotspotArea = 0; hotspotArea <= nMaxHotSpotArea; hotspotArea ++)
			{
				// Rectangle.Contains includes the left and top edges but excludes the right and
				// bottom ones, so radius r accepts percents from p-r to p+r-1.
				Rectangle hotSpotRect = new Rectangle(ptPercentPoint.X - hotspotArea, ptPercentPoint.Y - hotspotArea, hotspotArea * 2, hotspotArea * 2);
				for(int nIndex = 0; nIndex < m_GradientDescription.Points.Count; nIndex ++)
				{
					NAdvancedGradientPoint gradientPoint = (NAdvancedGradientPoint)m_GradientDescription.Points[nIndex];
					if(hotSpotRect.Contains(new Point((int)gradientPoint.X, (int)gradientPoint.Y)))
					{
						// Setting the radius to its maximum and breaking makes the outer loop's
						// increment pass the limit, so both loops end at the first hit; a miss
						// leaves the active index unchanged and no drag starts.
						hotspotArea = nMaxHotSpotArea;
						m_nActivePointIndex = nIndex;
						m_bDraggingPoint = true;
						this.Capture = true;
						OnPaint(null);
						OnGradientChanged();
						break;
					}
				}
			}
		}

		private void OnMouseMove(object sender, MouseEventArgs e)
		{
			// The rulers track the mouse relative to their own origins, clamped in SetMouseTrack
			// to their length.
			int nPosX = e.X - m_HorzRuler.Position.Left;
			int nPosY = e.Y - m_VertRuler.Position.Top;
			m_HorzRuler.SetMouseTrack(nPosX);
			m_VertRuler.SetMouseTrack(nPosY);

			// While dragging, the active point gets the clamped percent position, listeners are
			// told, and UpdatePreview re-renders the whole gradient for every move.
			if(m_bDraggingPoint)
			{
				// calculate the percent point of the mouse
				Point ptPercentPoint = GetPercentPoint(new Point(e.X, e.Y));

				// set the point position
				((NAdvancedGradientPoint)m_GradientDescription.Points[m_nActivePointIndex]).X	= ptPercentPoint.X;
				((NAdvancedGradientPoint)m_GradientDescription.Points[m_nActivePointIndex]).Y	= ptPercentPoint.Y;
				
				OnGradientChanged();
				// draw the changes
				this.UpdatePreview();
			}
			// there is no changes so just refresh at last the ruler
			else
			{
				// Without a drag only the rulers are redrawn, so just their mouse-track lines move
				// and the gradient cache is left alone.
				Graphics graphics = Graphics.FromHwnd(this.Handle);
				m_HorzRuler.OnPaint(graphics);
				m_VertRuler.OnPaint(graphics);
				graphics.Dispose();
			}
		}

		private void OnMouseUp(object sender, MouseEventArgs e)
		{
			// Capture is released only if OnMouseDown took it by hitting a point.
			if(m_bDraggingPoint)
			{
				this.Capture = false;
			}
			
			m_bDraggingPoint = false;
		}

		private void OnMouseLeave(object sender, EventArgs e)
		{
		}

		private void OnMouseEnter(object sender, EventArgs e)
		{
		}

		private void OnLoad(object sender, EventArgs e)
		{
			int nMarginSize = 1;
			int nRulerSize = 10;
			
			// The horizontal ruler runs along the top, starting right of the vertical ruler; the
			// vertical ruler runs down the left side; both are 10 pixels thick with a 1-pixel
			// margin.
			this.m_HorzRuler.Position = new Rectangle(nRulerSize + nMarginSize, nMarginSize, this.ClientRectangle.Width - nRulerSize - nMarginSize * 2, nRulerSize);
			this.m_VertRuler.Position = new Rectangle(nMarginSize, nRulerSize + nMarginSize, nRulerSize, this.ClientRectangle.Height - nRulerSize - nMarginSize * 2);
		}

		private void OnPaintEvent(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			this.OnPaint(e.Graphics);
		}

		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// NAGEditorUC
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {});
			this.Name = "NAGEditorUC";
			this.Size = new System.Drawing.Size(288, 288);
			this.Load += new System.EventHandler(this.OnLoad);
			this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.OnMouseUp);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.OnPaintEvent);
			this.MouseEnter += new System.EventHandler(this.OnMouseEnter);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.OnMouseMove);
			this.MouseLeave += new System.EventHandler(this.OnMouseLeave);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.OnMouseDown);
			this.ResumeLayout(false);

		}
	}
	#endregion

	#region Class NAdvancedGradientGalleryItem
	/// <summary>
	/// Gallery entry holding one gradient description plus the alias kept by the base GalleryItem.
	/// </summary>
	internal class NAdvancedGradientGalleryItem : GalleryItem
	{
		// Variables
		protected NAdvancedGradientFillStyle m_AdvancedGradientDescription;

		// Construction
		public NAdvancedGradientGalleryItem()
		{
			m_AdvancedGradientDescription	= new NAdvancedGradientFillStyle();
		}

		public NAdvancedGradientGalleryItem(NAdvancedGradientFillStyle advancedGradientDescription, string sAlias) : base(sAlias)
		{
			m_AdvancedGradientDescription	= advancedGradientDescription;
		}

		// Properties
		public NAdvancedGradientFillStyle AdvancedGradientDescription
		{
			get{return m_AdvancedGradientDescription;}
			set{m_AdvancedGradientDescription = value;}
		}

		// Methods
		internal override string SaveToString()
		{
			int nPointCount, nIndex;
			NAdvancedGradientPoint gradientPoint;
			StringBuilder stringBuilder = new StringBuilder();
			
			nPointCount = m_AdvancedGradientDescription.Points.Count;
			
			// The layout is background;count; then color;angle;shape;intensity;x;y; for each
			// point, then an empty field, then the base text. Example: one point produces fields 0
			// and 1, point fields 2 to 7, an empty field 8 and the base text at field 9.
			stringBuilder.Append(NColorStringConverter.Color2String(m_AdvancedGradientDescription.BackgroundColor) + ";");
			stringBuilder.Append(nPointCount.ToString() + ";");
			for (nIndex = 0; nIndex < nPointCount ; nIndex ++)
			{
				gradientPoint = (NAdvancedGradientPoint)m_AdvancedGradientDescription.Points[nIndex];

				stringBuilder.Append(NColorStringConverter.Color2String(gradientPoint.Color) + ";");
				stringBuilder.Append(gradientPoint.Angle.ToString() + ";");
				stringBuilder.Append(((int)gradientPoint.Shape).ToString() + ";");
				stringBuilder.Append(gradientPoint.Intensity.ToString() + ";");
				stringBuilder.Append(gradientPoint.X.ToString() + ";");
				stringBuilder.Append(gradientPoint.Y.ToString() + ";");
			}

			// The extra ";" leaves an empty field between the points and the base part, which
			// LoadFromString skips.
			return stringBuilder.ToString() + ";" + base.SaveToString();
		}

		internal override bool LoadFromString(string sValue)
		{
			try
			{
				string[] aParameters = sValue.Split(';');
				
				// check the length of the parameters
				if(aParameters.Length <= 3)
				{
					// Fewer than four fields cannot hold the background, the count, the empty
					// field and the base text.
					return false;
				}
				
				int nIndex;
				
				nIndex = 0;
				// read the color parameters since it is more time consuming then others
				m_AdvancedGradientDescription.BackgroundColor = NColorStringConverter.String2Color(aParameters[nIndex++]);
							
				// The count read here drives how many six-field groups are consumed; too few
				// fields make the indexing throw, which the catch turns into false.
				int nPointCount = int.Parse(aParameters[nIndex++]);
				// Points are cleared before parsing, so on failure the description may already
				// hold the new background and only part of the point list.
				m_AdvancedGradientDescription.Points.Clear();
				for (int nAdvGradIndex = 0; nAdvGradIndex < nPointCount; nAdvGradIndex++)
				{
					NAdvancedGradientPoint gradientPoint = new NAdvancedGradientPoint();
					gradientPoint.Color		= NColorStringConverter.String2Color(aParameters[nIndex++]);
					gradientPoint.Angle		= float.Parse(aParameters[nIndex++]);
					gradientPoint.Shape		= (AGPointShape)int.Parse(aParameters[nIndex++]);
					gradientPoint.Intensity	= float.Parse(aParameters[nIndex++]);
					gradientPoint.X			= int.Parse(aParameters[nIndex++]);
					gradientPoint.Y			= int.Parse(aParameters[nIndex++]);
					
					m_AdvancedGradientDescription.Points.Add(gradientPoint);
				}
				
				// The field after the empty one that follows the points goes to the base class;
				// base text containing ";" would be cut at its first separator.
				return base.LoadFromString(aParameters[nIndex + 1]);
			}
			catch(System.Exception)
			{
				// Any parse or index error reports failure instead of propagating.
				return false;
			}
		}
	}
	#endregion

	#region Class NRuler
	/// <summary>
	/// Draws a tick scale into an off-screen bitmap and copies it to Position in one DrawImage
	/// call, plus a line at the current mouse track.
	/// </summary>
	internal class NRuler
	{
		// Variables
		protected int			m_nMinorTickSize;
		/// <summary>
		/// Tick lengths in pixels: every fifth tick uses the major length 7, the others the minor
		/// length 3.
		/// </summary>
		protected int			m_nMajorTickSize;
		protected int			m_nMaxValue;
		protected int			m_nMinValue;
		protected int			m_nMouseTrack;
		protected bool			m_bDrawMouseTrack;
		protected bool			m_bNeedRepaintMouseTrack;
		protected bool			m_bHorz;
		
		protected Rectangle 	m_rcPosition;
		
		public NRuler()
		{
			m_nMouseTrack				= 0;
			m_bNeedRepaintMouseTrack	= false;
			m_nMinorTickSize			= 3;
			m_nMajorTickSize			= 7;
			m_bHorz						= false;
			m_bDrawMouseTrack			= true;
			
			// NAGEditorUC overwrites these with MinValue 0 and MaxValue 100 right after
			// construction.
			m_nMaxValue					= 0;
			m_nMinValue					= 100;
			m_nMouseTrack				= 0;
		}

		// Properties
		public Rectangle Position
		{
			get{return m_rcPosition;}
			set{m_rcPosition = value;}
		}

		public int MaxValue
		{
			get{return m_nMaxValue;}
			set{m_nMaxValue = value;}
		}

		public int MinValue
		{
			get{return m_nMinValue;}
			set{m_nMinValue = value;}
		}

		public bool Horz
		{
			get{return m_bHorz;}
			set{m_bHorz = value;}
		}

		// Methods
		public void OnPaint(Graphics graphics)
		{
			Rectangle rcPosition = new Rectangle(0, 0, m_rcPosition.Width, m_rcPosition.Height);

			// The scratch bitmap matches Position's size and is drawn in its own coordinates from
			// (0,0).
			Bitmap memoryBitmap = new Bitmap(m_rcPosition.Width, m_rcPosition.Height, PixelFormat.Format24bppRgb);
			Graphics memoryGraphics = Graphics.FromImage(memoryBitmap);

			memoryGraphics.FillRectangle(Brushes.White, rcPosition);

			int nValueInc = 1;
			int nTotalValues;
			// Finds the step that first leaves at most one step in the range, then uses a
			// twentieth of it. Example: range 100 gives 10, then 100 with a count of 1; dividing
			// by 10 and by 2 leaves a tick every 5 units.
			do
			{
				nValueInc *= 10;
				nTotalValues = (m_nMaxValue - m_nMinValue) / nValueInc;
			}
			while (nTotalValues > 1);

			nValueInc /= 10;
			nValueInc /= 2;

			if (m_bHorz)
			{
				int nNormalizedValue;
				// Scales values to pixels across the ruler's length; ticks are drawn from 0 up to
				// but excluding MaxValue, so for 0 to 100 the last tick is at 95.
				float fHorzScale = (float)rcPosition.Width / (float)(m_nMaxValue - m_nMinValue);
				nTotalValues = 0;
				for(int nValue = 0; nValue < m_nMaxValue; nValue += nValueInc)
				{
					nNormalizedValue = (int)(nValue * fHorzScale);
					// With a step of 5, ticks at 0, 25, 50 and 75 are the major ones.
					if(nTotalValues % 5 != 0)
					{
						memoryGraphics.DrawLine(Pens.Black, nNormalizedValue, rcPosition.Bottom, nNormalizedValue, rcPosition.Bottom - m_nMinorTickSize);	
					}
					else
					{
						memoryGraphics.DrawLine(Pens.Black, nNormalizedValue, rcPosition.Bottom, nNormalizedValue, rcPosition.Bottom - m_nMajorTickSize);	
					}
					nTotalValues++;
				}
			}
			else
			{
				int nNormalizedValue;
				float fVertScale = (float)rcPosition.Height / (float)(m_nMaxValue - m_nMinValue);
				nTotalValues = 0;
				for (int nValue = 0; nValue < m_nMaxValue; nValue += nValueInc)
				{
					nNormalizedValue = (int)(nValue * fVertScale);
					if(nTotalValues % 5 != 0)
					{
						memoryGraphics.DrawLine(Pens.Black, rcPosition.Right, nNormalizedValue, rcPosition.Right - m_nMinorTickSize, nNormalizedValue);	
					}
					else
					{
						memoryGraphics.DrawLine(Pens.Black, rcPosition.Right, nNormalizedValue, rcPosition.Right - m_nMajorTickSize, nNormalizedValue);	
					}
					nTotalValues++;
				}
			}

			// The track line is drawn at m_nMouseTrack in the ruler's own coordinates, set by
			// SetMouseTrack.
			if (m_bDrawMouseTrack)
			{
				if (m_bHorz)
				{
					memoryGraphics.DrawLine(Pens.Black, m_nMouseTrack, rcPosition.Top, m_nMouseTrack, rcPosition.Bottom + 1);
				}
				else
				{
					memoryGraphics.DrawLine(Pens.Black, rcPosition.Left, m_nMouseTrack, rcPosition.Right + 1, m_nMouseTrack);
				}
			}
			// Copies the finished ruler to its place on the target Graphics, then releases the
			// scratch bitmap and its Graphics.
			graphics.DrawImage(memoryBitmap, m_rcPosition,
											 0, 0, m_rcPosition.Width, m_rcPosition.Height, GraphicsUnit.Pixel);
			memoryBitmap.Dispose();
			memoryGraphics.Dispose();
		}
		
		/// <summary>
		/// Example: a horizontal ruler 276 pixels long clamps 300 to 276 and -4 to 0, keeping the
		/// track line on the ruler.
		/// </summary>
		public void SetMouseTrack(int nMouseTrack)
		{
			m_nMouseTrack = nMouseTrack;

			// normally in general we should not need it, but just in case
			if(m_bHorz)
			{
				if(m_nMouseTrack > m_rcPosition.Width)
				{
					m_nMouseTrack = m_rcPosition.Width;
				}
			}
			else
			{
				if(m_nMouseTrack > m_rcPosition.Height)
				{
					m_nMouseTrack = m_rcPosition.Height;
				}	
			}
			if(m_nMouseTrack < 0)
			{
				m_nMouseTrack = 0;
			}
		}

		private void OnPaint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			OnPaint(e.Graphics);
		}
	}
	#endregion
}
