/*
 * Draws and runs a combo box without a native control: every pixel comes from OnPaint using the
 * colour table of the list's palette, and the items live in an NComboBoxList shown inside an
 * NPopupForm. The selection is kept as the NListBoxItem in m_SelectedItem, and SelectedIndex is
 * recomputed from it on each read. EnterLoop shows the popup and sets m_bEnterLoop. The popup's
 * VisibleChanged handler clears that flag once the popup hides, so any way of closing it resets
 * the state. In editable mode, typed keys rewrite the base text and drop the selection.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A combo box drawn in the palette's colours. Its items live in a drop-down NComboBoxList, so they are
	/// NListBoxItem objects that may show images; SelectedItem is the value an item wraps.
	/// </summary>
	[DefaultEvent("SelectedIndexChanged")]
	[DefaultProperty("Items")]
	public class NComboBox : Control, INPaletteProvider
	{
		public NComboBox()
		{
			// All drawing happens in OnPaint. ResizeRedraw is needed because the button and text
			// rectangles depend on Width, and Selectable lets the Focus call in OnMouseDown work.
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer
				| ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);

			// The list must exist first, because Items, ImageList, Palette and PaletteInheritance
			// all delegate to it, and m_Properties wraps this same list.
			m_List = new NComboBoxList(this);
			m_List.IntegralHeight = false;
			m_Properties = new NListBoxProperties(m_List);

			// Hiding the popup in any way raises VisibleChanged, which is the only place
			// m_bEnterLoop is reset.
			m_DropDown = new NPopupForm(m_List);
			m_DropDown.VisibleChanged += new EventHandler(OnDropDownVisibleChanged);

			TabStop = true;
			ApplyPalette(null);
		}

		protected override void Dispose(bool disposing)
		{
			// The popup is not added to Controls, so it is disposed here explicitly.
			if (disposing)
				m_DropDown.Dispose();
			base.Dispose(disposing);
		}

		protected override Size DefaultSize
		{
			get { return new Size(121, 21); }
		}

		#region Properties

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NListBoxItemCollection Items
		{
			get { return m_List.Items; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NListBoxProperties ListProperties
		{
			get { return m_Properties; }
			// Copies into the existing object rather than replacing it, so m_Properties stays
			// bound to m_List.
			set { m_Properties.Copy(value); }
		}

		/// <summary>
		/// Whether the text can be typed in as well as picked from the list.
		/// </summary>
		[DefaultValue(false)]
		public bool Editable
		{
			get { return m_bEditable; }
			set
			{
				m_bEditable = value;
				Invalidate();
			}
		}

		[DefaultValue(null)]
		public ImageList ImageList
		{
			get { return m_List.ImageList; }
			set
			{
				m_List.ImageList = value;
				Invalidate();
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectedIndex
		{
			// Because the index is recomputed from the stored item, it follows the item when
			// others are inserted or removed before it.
			get { return m_SelectedItem == null ? -1 : Items.IndexOf(m_SelectedItem); }
			set
			{
				// The valid range is -1 to Count-1, and -1 clears the selection. With 3 items, 2
				// selects the last item and 3 throws.
				if (value < -1 || value >= Items.Count)
					throw new ArgumentOutOfRangeException("value");
				NListBoxItem item = value < 0 ? null : Items[value];
				// Reselecting the same item raises no event. This matters because NComboBoxCommand
				// executes itself on SelectedIndexChanged.
				if (item == m_SelectedItem)
					return;
				m_SelectedItem = item;
				Invalidate();
				OnSelectedIndexChanged(EventArgs.Empty);
			}
		}

		/// <summary>
		/// The value of the selected item. Setting a value (or an item) selects the item that wraps it.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object SelectedItem
		{
			get { return m_SelectedItem == null ? null : m_SelectedItem.m_Tag; }
			set { SelectedIndex = value == null ? -1 : Items.IndexOf(value); }
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NListBoxItem SelectedListBoxItem
		{
			get { return m_SelectedItem; }
		}

		public override string Text
		{
			// With no selection, which includes after typing in editable mode, Text falls back to
			// the control's own text, which OnKeyPress edits.
			get { return m_SelectedItem == null ? base.Text : m_SelectedItem.ToString(); }
			set { base.Text = value; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Fills the items with the values of an enumeration, after clearing them if clear is set.
		/// </summary>
		public void FillFromEnum(Type enumType, bool clear)
		{
			if (clear)
				Items.Clear();
			// Enum.GetValues throws for a type that is not an enum. With clear false, the values
			// are appended after the existing items.
			foreach (object value in Enum.GetValues(enumType))
				Items.Add(value);
		}

		/// <summary>
		/// Drops the list down under the combo box.
		/// </summary>
		public void EnterLoop()
		{
			// The flag stops reopening while the list is already shown, and an empty list never
			// drops.
			if (m_bEnterLoop || Items.Count == 0)
				return;
			m_bEnterLoop = true;
			// At most 8 rows are shown plus 2 pixels. With an item height of 15, 20 items give
			// 8*15+2 = 122 and 3 items give 47.
			int height = Math.Min(Items.Count, 8) * m_List.ItemHeight + 2;
			m_List.Font = Font;
			// The open list highlights the current item.
			m_List.SelectedIndex = SelectedIndex;
			m_DropDown.ShowUnder(this, new Size(Width, height));
			m_List.Focus();
			Invalidate();
		}

		public void ExitLoop()
		{
			m_DropDown.Hide();
		}

		/// <summary>
		/// Takes the items, list settings, edit mode, selection and text of another combo box.
		/// </summary>
		public void InitFromCombo(NComboBox combo)
		{
			// Copying from itself would clear its own Items first and then iterate an empty
			// collection, losing every item.
			if (combo == null || combo == this)
				return;
			Items.Clear();
			foreach (NListBoxItem source in combo.Items)
			{
				// Fresh items are built, so the two combos share only the wrapped values, not the
				// item objects.
				NListBoxItem item = new NListBoxItem(source.m_Tag);
				item.m_sText = source.m_sText;
				item.m_nImageIndex = source.m_nImageIndex;
				item.m_bChecked = source.m_bChecked;
				Items.Add(item);
			}
			m_Properties.Copy(combo.m_Properties);
			m_List.ImageList = combo.m_List.ImageList;
			m_bEditable = combo.m_bEditable;
			int index = combo.SelectedIndex;
			// The selection is set by the same index because the items were copied in order. It
			// bypasses SelectedIndex, so no SelectedIndexChanged is raised.
			m_SelectedItem = index < 0 ? null : Items[index];
			base.Text = combo.Text;
			Invalidate();
		}

		#endregion

		#region Events

		public event EventHandler SelectedIndexChanged;

		protected virtual void OnSelectedIndexChanged(EventArgs e)
		{
			if (SelectedIndexChanged != null)
				SelectedIndexChanged(this, e);
		}

		void OnDropDownVisibleChanged(object sender, EventArgs e)
		{
			// Only hiding matters. Clearing the flag lets EnterLoop run again and repaints the
			// button in its unpressed colour.
			if (m_DropDown.Visible)
				return;
			m_bEnterLoop = false;
			Invalidate();
		}

		#endregion

		#region INPaletteProvider

		/// <summary>
		/// The combo box and its list share the list's palette.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get { return m_List.Palette; }
			set
			{
				m_List.Palette = value;
				Invalidate();
			}
		}

		[DefaultValue(PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get { return m_List.PaletteInheritance; }
			set { m_List.PaletteInheritance = value; }
		}

		public virtual void ApplyPalette(NPalette palette)
		{
			m_List.ApplyPalette(palette);
			Invalidate();
		}

		#endregion

		#region Painting and input

		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			NColorTable table = m_List.m_Palette.m_ColorTable;
			Rectangle r = ClientRectangle;
			Rectangle button = GetButtonBounds();

			using (SolidBrush brush = new SolidBrush(Enabled ? table.m_Window.Color : table.m_Control.Color))
				g.FillRectangle(brush, r);
			using (SolidBrush brush = new SolidBrush(m_bEnterLoop ? table.m_PressedLight.Color : table.m_Control.Color))
				g.FillRectangle(brush, button);
			NUIRenderer.DrawArrow(g, button, Direction.Bottom, Enabled ? table.m_ControlText.Color : NColorHelper.ToGrayScale(table.m_ControlText.Color, 0.5f));

			// The text area runs from 3 pixels inside the left edge to 1 pixel left of the button.
			Rectangle text = Rectangle.FromLTRB(r.Left + 3, r.Top, button.Left - 1, r.Bottom);
			// An item without its own image index uses the list's default. If neither index is in
			// range, no image is drawn, but the text still shifts by the image width plus 3.
			if (m_SelectedItem != null && m_List.m_bColumnOnLeft && m_List.m_ImageList != null)
			{
				ImageList images = m_List.m_ImageList;
				int index = m_SelectedItem.m_nImageIndex >= 0 ? m_SelectedItem.m_nImageIndex : m_List.m_nDefaultImageIndex;
				if (index >= 0 && index < images.Images.Count)
					g.DrawImage(images.Images[index], text.Left, text.Top + (text.Height - images.ImageSize.Height) / 2, images.ImageSize.Width, images.ImageSize.Height);
				text.X += images.ImageSize.Width + 3;
				text.Width -= images.ImageSize.Width + 3;
			}
			TextRenderer.DrawText(g, Text, Font, text, Enabled ? table.m_WindowText.Color : NColorHelper.ToGrayScale(table.m_ControlText.Color, 0.5f),
				TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);

			if (Focused && ShowFocusCues)
				ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(text, 0, -2));

			// The border is drawn last so it sits over both fills.
			NUIRenderer.DrawBorder3D(g, new Rectangle(0, 0, Width - 1, Height - 1), BorderStyle3D.Flat, table.m_Control.Color, table.m_Border.Color);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (e.Button != MouseButtons.Left)
				return;
			Focus();
			// A left click toggles the list: it closes an open list, and otherwise opens it only
			// when m_bAutoEnterLoop is set.
			if (m_bEnterLoop)
				ExitLoop();
			else if (m_bAutoEnterLoop)
				EnterLoop();
		}

		protected override bool IsInputKey(Keys keyData)
		{
			// Claiming Up and Down as input keys sends them to OnKeyDown instead of using them for
			// focus navigation.
			return keyData == Keys.Up || keyData == Keys.Down || base.IsInputKey(keyData);
		}

		/// <summary>
		/// Up and Down select the previous and next item; F4 or Alt+Down drops the list.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			// Alt+Down is tested before plain Down, so it opens the list instead of moving the
			// selection.
			if (e.KeyCode == Keys.F4 || (e.KeyCode == Keys.Down && e.Alt))
				EnterLoop();
			else if (e.KeyCode == Keys.Up && SelectedIndex > 0)
				SelectedIndex--;
			else if (e.KeyCode == Keys.Down && SelectedIndex < Items.Count - 1)
				SelectedIndex++;
		}

		/// <summary>
		/// An editable combo box takes typed characters (and Backspace) as its text.
		/// </summary>
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			if (!m_bEditable || e.Handled)
				return;
			string text = Text;
			// Backspace on empty text leaves it empty. Other control characters return without
			// marking the key handled.
			if (e.KeyChar == '\b')
				text = text.Length > 0 ? text.Substring(0, text.Length - 1) : text;
			else if (!char.IsControl(e.KeyChar))
				text += e.KeyChar;
			else
				return;
			// Dropping the selection makes the Text getter return the typed base text. No
			// SelectedIndexChanged is raised.
			m_SelectedItem = null;
			base.Text = text;
			Invalidate();
			e.Handled = true;
		}

		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);
			Invalidate();
		}

		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus(e);
			Invalidate();
		}

		protected override void OnEnabledChanged(EventArgs e)
		{
			base.OnEnabledChanged(e);
			Invalidate();
		}

		Rectangle GetButtonBounds()
		{
			// The button is as wide as the system vertical scroll bar and inset 1 pixel from the
			// right, top and bottom, leaving room for the border.
			int width = SystemInformation.VerticalScrollBarWidth;
			return new Rectangle(Width - width - 1, 1, width, Height - 2);
		}

		#endregion

		#region Fields

		internal NComboBoxList m_List;
		internal NListBoxProperties m_Properties;
		internal NListBoxItem m_SelectedItem;
		internal bool m_bEnterLoop;
		internal bool m_bEditable;
		/// <summary>
		/// It defaults to true, so a left click opens the list.
		/// </summary>
		internal bool m_bAutoEnterLoop = true;
		readonly NPopupForm m_DropDown;

		#endregion
	}
}
