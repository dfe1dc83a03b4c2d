/*
 * Panel type for the owner-drawn status bar and the collection that holds such panels. A panel
 * keeps its outer bounds, an inner rectangle shrunk for border and separator, its measured text
 * size and an optional hosted control that is sized and centered inside the inner area after
 * padding. The bar sets bounds during layout and calls UpdateControl; in turn the panel
 * re-measures or invalidates its area on the bar when its text, image, colors or border change.
 * The collection accepts only these panels, routes adds through Insert so each panel gets a
 * back-link and triggers the bar's OnPanelAdded, and takes hosted controls off the bar when panels
 * are removed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NStatusBarPanel
	[ToolboxItem(false)]
	public class NStatusBarPanel : StatusBarPanel, INImageListProvider, INPaddable
	{
		#region Constructors
		public NStatusBarPanel()
		{
			m_Control = null;
			// -1 means no image list entry.
			m_ilImageIndex = -1;
			m_Bounds = Rectangle.Empty;
			m_Inner = Rectangle.Empty;
			m_BackColor = Color.Empty;
			m_ForeColor = Color.Empty;
			m_b3DBorderStyle = BorderStyle3D.Flat;
			m_iTextSize = Size.Empty;
			// The padding is created with this panel as its owner.
			m_Padding = new NPadding(this);
		}

		public NStatusBarPanel(string text) : this()
		{
			Text = text;
		}
		public NStatusBarPanel(string text, int imageIndex) : this()
		{
			Text = text;
			m_ilImageIndex = imageIndex;
		}
		#endregion
        
		#region Padding
		[Category("Nevron.StatusBarPanel")]
		[Description("Gets or sets the padding information to be applied on hosted control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPadding Padding
		{
			get
			{
				return m_Padding;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException("Padding");

				// Makes this panel the owner of the new padding object.
				this.m_Padding = value;
				m_Padding.m_Parent = this;
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePadding()
		{
			return NUISystem.ShouldSerializeObject(m_Padding);
		}
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public virtual void OnPaddingChanged()
		{
			// Padding affects only the hosted control, so only its placement is recomputed.
			UpdateControl();
		}
		#endregion

		#region IImageListProvider Members
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public ImageList ImageList
		{
			// The list comes from the parent bar, and assignments are ignored.
			get
			{
				// If the parent is null ImageList is null
				if (Parent != null)
					// Return the parent's ImageList
					return Parent.m_ImageList;
				else
					// Return null
					return null;
			}
			set
			{
			}
		}

		/// <summary>
		/// An Icon on the panel takes priority over the image list; otherwise ImageIndex must fall
		/// inside the parent's list, e.g. with 3 images only 0 to 2 yield an image and any other
		/// index returns null.
		/// </summary>
		protected internal virtual Image GetImage()
		{
			// If there is no parent - no image
			if (Parent == null)
				return null;

			// First check if there is icon
			if (this.Icon != null)
                // If so return it
				return this.Icon.ToBitmap();
            
			// Get ImageList
			ImageList imageList = Parent.ImageList;

			// If there is no imagelist - no image
			if (imageList == null)
				return null;
            
			// Check image index - if it's invalid - no image!
			if (m_ilImageIndex < 0 || m_ilImageIndex > imageList.Images.Count - 1)
				return null;

			// Return the image
			return imageList.Images[m_ilImageIndex];
		}
		#endregion
		
		#region Control Handling
		/// <summary>
		/// Moves the hosted control onto the bar, sizes it to the inner rectangle minus padding and
		/// centers it using the size the control actually took, so a control that keeps a height of
		/// 16 in a 20-pixel area sits 2 pixels down. Does nothing without a control or a parent
		/// bar.
		/// </summary>
		protected internal virtual void UpdateControl()
		{
			if (m_Control == null || Parent == null)
				return;

			// Set parent
			if (m_Control.Parent != this.Parent)
				m_Control.Parent = this.Parent;

			// Update size

			Rectangle r = m_Inner;
			this.ApplyPadding(ref r);

			// First update the size
			m_Control.Size = r.Size;

			// Get the actual size
			Size size = m_Control.Size;

			// Set location
			m_Control.Location = new Point(r.Left + (r.Width - size.Width)/2,
				r.Top + (r.Height - size.Height)/2);

			// When the control is more than 2 pixels wider than the panel, MinWidth becomes the
			// control width plus 2.
			if (m_Control.Width > this.Width + 2)
				this.MinWidth = m_Control.Width + 2;
				
		}
		#endregion

		#region Bounds
		/// <summary>
		/// Stores r as the outer bounds, then derives m_Inner: 2 pixels off the right when the bar
		/// draws separators, then 1 pixel off every side. Example: (0, 0, 100, 22) with separators
		/// gives (1, 1, 96, 20). Without a hosted control the inner height loses one more pixel and
		/// m_2DBorder records the border thickness for the style.
		/// </summary>
		protected internal virtual void SetBounds(Rectangle r)
		{
			m_Bounds = r;

			// If there is a parent and it draws separators - shrink the 
			// bounds by 2 pixels
			if (m_Parent != null)
			{
				// Reads the back-link m_Parent set by the collection, not the Parent property.
				if (m_Parent.m_bSeparators)
					r.Width -= 2;
			}

			r.Inflate(-1, -1);

			if (m_Control != null)
			{
				m_Inner = r;
				
			}
			else
			{
				m_Inner = r;
				m_Inner.Height -= 1;

				// Raised, Sunken, Etched and Bump give 1, RaisedFrame gives 2, any other style 0.
				switch (m_b3DBorderStyle)
				{
					case BorderStyle3D.Raised:
					case BorderStyle3D.Sunken:
					case BorderStyle3D.Etched:
					case BorderStyle3D.Bump:
						m_2DBorder = 1;
						break;
					case BorderStyle3D.RaisedFrame:
						m_2DBorder = 2;
						break;
					default:
						m_2DBorder = 0;
						break;
				}
			}
		}
		#endregion

		#region Measure
		/// <summary>
		/// Caches the text size with the bar's font and the renderer's string format; without a
		/// parent bar the old size is kept.
		/// </summary>
		protected internal virtual void Measure(System.Drawing.Graphics g)
		{
			NStatusBar statusBar = this.Parent;
			
			if (statusBar == null)
				return;

			m_iTextSize = NUIRenderer.MeasureText(g, Text, statusBar.Font, statusBar.m_Renderer.m_StringFormat);
		}
		#endregion

		/// <summary>
		/// Example: Left 2 and Right 3 move X by 2 and reduce Width by 5; Top and Bottom work the
		/// same on Y and Height.
		/// </summary>
		protected virtual void ApplyPadding(ref Rectangle r)
		{
			r.X += m_Padding.Left;
			r.Width -= m_Padding.Left + m_Padding.Right;
			r.Y += m_Padding.Top;
			r.Height -= m_Padding.Top + m_Padding.Bottom;
		}

		#region Properties
		[Browsable(false)]
		public Rectangle Bounds
		{
			get
			{
				return m_Bounds;
			}
		}
		
		[DefaultValue(-1)]
		[Category("Nevron.StatusBarPanel")]
		[Description("Gets or sets the border style for the NStatusBarPanel.")]
		public int ImageIndex
		{
			get
			{
				return m_ilImageIndex;
			}
			// Not range-checked here; GetImage returns null for an index outside the list.
			set
			{
				m_ilImageIndex = value;

				if (Parent != null)
					Parent.Invalidate(m_Bounds);
			}
		}
		
		[Category("Nevron.StatusBarPanel")]
		[DefaultValue("")]
		[Description("Gets or sets the text of the panel.")]
		public string Text
		{
			get
			{
				return base.Text;
			}
			set
			{
                // Exceptions from setting or measuring the text are swallowed, leaving whatever
                // state was reached.
                try
                {
					base.Text = value;

					if (Parent != null)
					{
						Parent.MeasurePanel(this);
						Parent.Invalidate(m_Bounds);
					}
                }
				catch
				{}
			}
		}

		/// <summary>
		/// Derived from the base panel's parent, which can differ from the m_Parent back-link the
		/// collection sets.
		/// </summary>
		[Browsable(false)]
		public NStatusBar Parent
		{
			get
			{
				return base.Parent as NStatusBar;
			}
		}

		[Category("Nevron.StatusBarPanel")]
		[Description("Gets or sets the border style for the NStatusBarPanel.")]
		[DefaultValue(BorderStyle3D.Flat)]
		public BorderStyle3D BorderStyle
		{
			get
			{
				return m_b3DBorderStyle;
			}
			set
			{
				if (m_b3DBorderStyle == value)
					return;

				m_b3DBorderStyle = value;

				if (Parent != null)
					Parent.Invalidate(m_Bounds);
			}
		}

		[Category("Nevron.StatusBarPanel")]
		[DefaultValue(null)]
		[Description("Gets or sets the control hosted by the NStatusBarPanel.")]
		public Control Control
		{
			get
			{
				return m_Control;
			}
			set
			{
				// A layout pass on the bar places the new control through UpdatePanels and
				// UpdateControl.
				m_Control = value;

				if (Parent != null)
					Parent.PerformLayout();
			}
		}
		
		[Browsable(false)]
		public int Index
		{
			get
			{
				if (Parent == null)
					return -1;

				// -1 when the panel is not on a status bar.
				return Parent.Panels.IndexOf(this);
			}
		}
		
		[Category("Nevron.StatusBarPanel")]
		[Description("Gets or sets the Color used to fill the panel's background.")]
		public Color BackColor
		{
			get
			{
				// Empty falls back to the palette's light control color while on a bar;
				// ShouldSerializeBackColor writes only an explicit color.
				if (m_BackColor == Color.Empty && Parent != null)
					return Parent.m_Renderer.m_Palette.m_ColorTable.m_Control.Light;

				return m_BackColor;
			}
			set
			{
				if (m_BackColor == value)
					return;

				m_BackColor = value;

				if (Parent != null)
					Parent.Invalidate(m_Bounds);
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			return m_BackColor != Color.Empty;
		}
		
		[Description("Gets or sets the Color used to draw panel's text.")]
		[Category("Nevron.StatusBarPanel")]
		public Color ForeColor
		{
			get
			{
				// Empty falls back to the palette's control-text color while on a bar.
				if (m_ForeColor == Color.Empty && Parent != null)
					return Parent.m_Renderer.m_Palette.m_ColorTable.m_ControlText.Color;

				return m_ForeColor;
			}
			set
			{
				if (m_ForeColor == value)
					return;

				m_ForeColor = value;

				if (Parent != null)
					Parent.Invalidate(m_Bounds);
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return m_ForeColor != Color.Empty;
		}
		#endregion

		#region Fields

		internal Control m_Control;

		/// <summary>
		/// Outer rectangle from the bar's layout; used for paint clipping and invalidation.
		/// </summary>
		internal Rectangle m_Bounds;

		/// <summary>
		/// Inner area after border and separator trimming; the hosted control is placed inside it
		/// after padding.
		/// </summary>
		internal Rectangle m_Inner;

		/// <summary>
		/// Text size cached by Measure.
		/// </summary>
		internal Size m_iTextSize;
		
		/// <summary>
		/// Index into the parent's image list, used only when no Icon is set.
		/// </summary>
		internal int m_ilImageIndex;

		internal	Color m_BackColor;

		internal	Color m_ForeColor;

		internal	BorderStyle3D m_b3DBorderStyle;

		/// <summary>
		/// Back-link set by the collection on insert and cleared by Remove.
		/// </summary>
		[NonSerialized]
		internal NStatusBar m_Parent = null;
		
		/// <summary>
		/// Border thickness chosen in SetBounds from the 3D style; set only while no control is
		/// hosted.
		/// </summary>
		[NonSerialized]
		internal int m_2DBorder = 0;

		internal NPadding m_Padding;

		#endregion

	}
	#endregion

	#region NStatusBarPanelCollection
	public class NStatusBarPanelCollection : StatusBar.StatusBarPanelCollection
	{
		public NStatusBarPanelCollection(NStatusBar sb)
			: base(sb)
		{
			m_Parent = sb;
		}

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override int Add(StatusBarPanel panel)
		{
			// Validates the type, then appends by inserting at Count and returns that index.
			if (!(panel is NStatusBarPanel))
				throw new ArgumentException("You may add only NStatusBarPanel panels to a NStatusBar!");

			// Adding goes through Insert, which links the panel to the bar; the base Add does not call it
			// everywhere (Mono).
			int ret = Count;
			Insert(ret, panel);

			return ret;
		}

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override StatusBarPanel Add(string text)
		{
			// Wraps the text in a new panel and adds it, so it is linked like any other.
			NStatusBarPanel panel = new NStatusBarPanel();
			panel.Text = text;

			Add(panel);

			return panel;
		}

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override void AddRange(StatusBarPanel[] panels)
		{
			// Panels of other types are skipped without an exception; accepted ones go to
			// base.Add.
			foreach (StatusBarPanel panel in panels)
			{
				if (panel is NStatusBarPanel)
					base.Add (panel);
			}
		}

		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override void Insert(int index, StatusBarPanel panel)
		{
			if (!(panel is NStatusBarPanel))
				throw new ArgumentException("You may add only NStatusBarPanel panels to a NStatusBar!");

			// After the base insert the back-link is set, then the bar measures, lays out and
			// repaints.
			base.Insert (index, panel);

			NStatusBarPanel pan = (NStatusBarPanel)panel;
			pan.m_Parent = this.m_Parent;

			if (m_Parent != null)
				m_Parent.OnPanelAdded(pan);


		}

		/// <summary>
		/// Clears every child control of the bar, not only the hosted ones.
		/// </summary>
		public override void Clear()
		{
			base.Clear();

			if (m_Parent != null)
				m_Parent.Controls.Clear();
		}

		public override void Remove(StatusBarPanel panel)
		{
			if (!(panel is NStatusBarPanel))
				throw new ArgumentException("You may add only NStatusBarPanels to a NStatusBar.");

			NStatusBarPanel nPanel = panel as NStatusBarPanel;

			// The hosted control is taken off the bar before the panel leaves, and the back-link
			// is cleared.
			if (nPanel.m_Control != null)
				m_Parent.Controls.Remove(nPanel.m_Control);

			nPanel.m_Parent = null;
			base.Remove (panel);
		}

		public override void RemoveAt(int index)
		{
			// Failures looking up the panel or removing its control are ignored; the base removal
			// still runs.
			try
			{
				Control ctrl = this[index].m_Control;

				if (ctrl != null)
					m_Parent.Controls.Remove(ctrl);
			}
			catch
			{}
			base.RemoveAt (index);
		}

		public int Add(NStatusBarPanel panel)
		{
			return Add((StatusBarPanel)panel);
		}

		public void AddRange(NStatusBarPanel[] panels)
		{
			for (int i = 0; i < panels.Length; i++)
				Add(panels[i]);
		}
		
		public void Insert(int index, NStatusBarPanel panel)
		{
			Insert(index, (StatusBarPanel)panel);
		}

		/// <summary>
		/// The as-cast yields null for entries of another type.
		/// </summary>
		public new NStatusBarPanel this[int index]
		{
			get
			{
				return base[index] as NStatusBarPanel;
			}
			set
			{
				base[index] = value;
			}
		}

		/// <summary>
		/// Owning bar given to the constructor; receives OnPanelAdded and loses hosted controls on
		/// removal.
		/// </summary>
		internal NStatusBar m_Parent;
	}
	#endregion
}
