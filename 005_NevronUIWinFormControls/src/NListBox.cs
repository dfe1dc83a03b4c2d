using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// An item of an NListBox: it wraps a value and may carry its own text, image and check state.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NListBoxItem
	{
		public NListBoxItem() : this(null)
		{
		}

		public NListBoxItem(object item)
		{
			m_Tag = item;
			m_nImageIndex = -1;
		}

		/// <summary>
		/// An item whose value is the index (of an image, for example), with its text and check state.
		/// </summary>
		public NListBoxItem(int index, string text, bool isChecked) : this(index)
		{
			m_nImageIndex = index;
			m_sText = text;
			m_bChecked = isChecked;
		}

		public override string ToString()
		{
			if (m_sText != null)
				return m_sText;
			return m_Tag == null ? string.Empty : m_Tag.ToString();
		}

		/// <summary>
		/// The wrapped value.
		/// </summary>
		[Browsable(false)]
		public object Item
		{
			get { return m_Tag; }
		}

		public object ItemData
		{
			get { return m_Tag; }
			set { m_Tag = value; }
		}

		/// <summary>
		/// Any object the caller keeps with the item; it is not shown.
		/// </summary>
		[Browsable(false)]
		public object Tag
		{
			get { return m_UserTag; }
			set { m_UserTag = value; }
		}

		public string Text
		{
			get { return ToString(); }
			set
			{
				m_sText = value;
				Invalidate();
			}
		}

		[DefaultValue(-1)]
		public int ImageIndex
		{
			get { return m_nImageIndex; }
			set
			{
				m_nImageIndex = value;
				Invalidate();
			}
		}

		/// <summary>
		/// Setting the check state raises the list's CheckedChanged event.
		/// </summary>
		[DefaultValue(false)]
		public bool Checked
		{
			get { return m_bChecked; }
			set
			{
				if (m_bChecked == value)
					return;
				m_bChecked = value;
				if (m_List != null)
				{
					// a handler may refuse the change by setting the event's Checked back
					NListBoxItemCheckEventArgs e = new NListBoxItemCheckEventArgs(this, value);
					m_List.OnCheckedChanged(e);
					m_bChecked = e.Checked;
				}
				Invalidate();
			}
		}

		void Invalidate()
		{
			if (m_List != null)
				m_List.Invalidate();
		}

		internal NListBox m_List;
		internal object m_Tag;
		internal object m_UserTag;
		internal string m_sText;
		internal int m_nImageIndex;
		internal bool m_bChecked;
	}

	/// <summary>
	/// A list box that draws its NListBoxItem items in the palette's colours, with an optional image column on the
	/// left and optional check boxes.
	/// </summary>
	public class NListBox : ListBox, INPaletteProvider
	{
		public NListBox()
		{
			m_Palette = new NUIPalette();
			m_CheckStyle = CheckStyle.Standard;
			m_bColumnOnLeft = true;
			m_nDefaultImageIndex = -1;
			DrawMode = DrawMode.OwnerDrawFixed;
			ItemHeight = 20;
			ApplyPalette(null);
		}

		protected override ListBox.ObjectCollection CreateItemCollection()
		{
			return new NListBoxItemCollection(this);
		}

		#region Properties

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public new NListBoxItemCollection Items
		{
			get { return (NListBoxItemCollection)base.Items; }
		}

		[DefaultValue(false)]
		public bool CheckBoxes
		{
			get { return m_bCheckBoxes; }
			set
			{
				m_bCheckBoxes = value;
				Invalidate();
			}
		}

		[DefaultValue(false)]
		public bool CheckOnClick
		{
			get { return m_bCheckOnClick; }
			set { m_bCheckOnClick = value; }
		}

		[DefaultValue(CheckStyle.Standard)]
		public CheckStyle CheckStyle
		{
			get { return m_CheckStyle; }
			set
			{
				m_CheckStyle = value;
				Invalidate();
			}
		}

		[DefaultValue(true)]
		public bool ColumnOnLeft
		{
			get { return m_bColumnOnLeft; }
			set
			{
				m_bColumnOnLeft = value;
				Invalidate();
			}
		}

		[Browsable(false)]
		public NListBoxItem[] CheckedItems
		{
			get { return Items.CheckedItems; }
		}

		[DefaultValue(null)]
		public ImageList ImageList
		{
			get { return m_ImageList; }
			set
			{
				m_ImageList = value;
				Invalidate();
			}
		}

		#endregion

		#region Events

		public event NListBoxItemCheckedEventHandler CheckedChanged;

		protected internal virtual void OnCheckedChanged(NListBoxItemCheckEventArgs e)
		{
			if (CheckedChanged != null)
				CheckedChanged(this, e);
		}

		#endregion

		#region INPaletteProvider

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get { return m_Palette; }
			set
			{
				m_Palette = NControlPalette.Replace(m_Palette, value);
				ApplyPalette(null);
			}
		}

		[DefaultValue(PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get { return m_Palette.m_Inheritance; }
			set { m_Palette.m_Inheritance = value; }
		}

		public virtual void ApplyPalette(NPalette palette)
		{
			NControlPalette.ApplyWindowColors(this, m_Palette, palette);
			Invalidate();
		}

		#endregion

		#region Drawing and input

		/// <summary>
		/// Repaints the items after their images, texts or check states changed.
		/// </summary>
		public void UpdateItems()
		{
			Invalidate();
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			if (e.Index < 0 || e.Index >= Items.Count)
				return;

			NListBoxItem item = Items[e.Index];
			NColorTable table = m_Palette.m_ColorTable;
			bool selected = (e.State & DrawItemState.Selected) != 0;
			Rectangle r = e.Bounds;
			Graphics g = e.Graphics;

			using (SolidBrush brush = new SolidBrush(selected ? table.m_Highlight.Color : table.m_Window.Color))
				g.FillRectangle(brush, r);

			int x = r.Left + 2;
			if (m_bCheckBoxes)
			{
				Rectangle check = GetCheckBounds(r);
				ButtonState state = item.m_bChecked ? ButtonState.Checked : ButtonState.Normal;
				if (m_CheckStyle == CheckStyle.Radio)
					NUIRenderer.DrawRadioButton(g, m_Palette, check, state, false);
				else
					NUIRenderer.DrawCheckBox(g, m_Palette, check, state, false);
				x = check.Right + 3;
			}

			if (m_bColumnOnLeft && m_ImageList != null)
			{
				int index = item.m_nImageIndex >= 0 ? item.m_nImageIndex : m_nDefaultImageIndex;
				Size size = m_ImageList.ImageSize;
				if (index >= 0 && index < m_ImageList.Images.Count)
					g.DrawImage(m_ImageList.Images[index], x, r.Top + (r.Height - size.Height) / 2, size.Width, size.Height);
				x += size.Width + 3;
			}

			TextRenderer.DrawText(g, item.ToString(), Font, Rectangle.FromLTRB(x, r.Top, r.Right, r.Bottom),
				selected ? table.m_HighlightText.Color : table.m_WindowText.Color,
				TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);

			if ((e.State & DrawItemState.Focus) != 0)
				ControlPaint.DrawFocusRectangle(g, r);
		}

		/// <summary>
		/// A click on an item's check box, or anywhere on the item with CheckOnClick, toggles its check state.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			int index = IndexFromPoint(e.Location);
			if (!m_bCheckBoxes || e.Button != MouseButtons.Left || index < 0)
				return;

			if (m_bCheckOnClick || GetCheckBounds(GetItemRectangle(index)).Contains(e.Location))
				Items[index].Checked = !Items[index].m_bChecked;
		}

		static Rectangle GetCheckBounds(Rectangle item)
		{
			return new Rectangle(item.Left + 2, item.Top + (item.Height - 13) / 2, 13, 13);
		}

		#endregion

		#region Fields

		internal NPalette m_Palette;
		internal ImageList m_ImageList;
		internal int m_nDefaultImageIndex;
		internal CheckStyle m_CheckStyle;
		internal bool m_bCheckBoxes;
		internal bool m_bCheckOnClick;
		internal bool m_bColumnOnLeft;

		#endregion
	}

	/// <summary>
	/// The drop-down list of an NComboBox: choosing an item selects it in the combo box and closes the list.
	/// </summary>
	[ToolboxItem(false)]
	public class NComboBoxList : NListBox
	{
		public NComboBoxList(NComboBox parent)
		{
			m_Parent = parent;
			BorderStyle = BorderStyle.FixedSingle;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			int index = IndexFromPoint(e.Location);
			if (index >= 0 && index != SelectedIndex)
				SelectedIndex = index;
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			if (e.Button == MouseButtons.Left && IndexFromPoint(e.Location) >= 0)
				Choose();
		}

		protected override bool IsInputKey(Keys keyData)
		{
			return keyData == Keys.Enter || keyData == Keys.Escape || base.IsInputKey(keyData);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (e.KeyCode == Keys.Enter)
				Choose();
			else if (e.KeyCode == Keys.Escape)
				m_Parent.ExitLoop();
		}

		void Choose()
		{
			m_Parent.SelectedIndex = SelectedIndex;
			m_Parent.ExitLoop();
		}

		internal NComboBox m_Parent;
	}
}
