using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A button with a drop-down arrow on its right. A click on the arrow, or anywhere when ArrowClickOptions is
	/// false, opens the options: by default the DropDownControl under the button; CloseDropDown is raised when it
	/// closes. With ArrowClickOptions set, a click beside the arrow is a plain click.
	/// </summary>
	public class NControlDropDownButton : NButton
	{
		public NControlDropDownButton()
		{
			m_bArrowClickOptions = true;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && m_DropDown != null)
				m_DropDown.Dispose();
			base.Dispose(disposing);
		}

		[DefaultValue(true)]
		public bool ArrowClickOptions
		{
			get { return m_bArrowClickOptions; }
			set { m_bArrowClickOptions = value; }
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Control DropDownControl
		{
			get { return m_DropDownControl; }
			set
			{
				if (m_DropDown != null)
					m_DropDown.Dispose();
				m_DropDownControl = value;
				m_DropDown = null;
				if (value == null)
					return;
				m_DropDownSize = value.Size;
				m_DropDown = new NPopupForm(value);
				m_DropDown.VisibleChanged += new EventHandler(OnDropDownVisibleChanged);
			}
		}

		public event EventHandler CloseDropDown;

		/// <summary>
		/// Shows the drop-down control under the button.
		/// </summary>
		protected virtual void ShowOptions()
		{
			if (m_DropDown != null)
				m_DropDown.ShowUnder(this, m_DropDownSize);
		}

		public void HideDropDown()
		{
			if (m_DropDown != null)
				m_DropDown.Hide();
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			m_bArrowClicked = e.Button == MouseButtons.Left && (!m_bArrowClickOptions || ArrowBounds.Contains(e.Location));
			base.OnMouseDown(e);
		}

		protected override void OnClick(EventArgs e)
		{
			if (m_bArrowClicked || !m_bArrowClickOptions)
				ShowOptions();
			else
				base.OnClick(e);
			m_bArrowClicked = false;
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			NUIRenderer.DrawArrow(e.Graphics, ArrowBounds, Direction.Bottom, Enabled ? ForeColor : SystemColors.GrayText);
		}

		void OnDropDownVisibleChanged(object sender, EventArgs e)
		{
			if (!m_DropDown.Visible && CloseDropDown != null)
				CloseDropDown(this, EventArgs.Empty);
		}

		internal Rectangle ArrowBounds
		{
			get { return new Rectangle(Width - 16, 0, 12, Height); }
		}

		internal bool m_bArrowClickOptions;
		internal bool m_bArrowClicked;
		internal Control m_DropDownControl;
		internal Size m_DropDownSize;
		internal NPopupForm m_DropDown;
	}

	/// <summary>
	/// A drop-down button showing its Color as a swatch. Its options pick the colour: a colour dialog in Modal
	/// mode, a list of the web colours dropped under the button in DropDown mode.
	/// </summary>
	[DefaultEvent("ColorChanged")]
	public class NColorButton : NControlDropDownButton
	{
		public NColorButton()
		{
			m_Color = Color.Black;
			m_Mode = OptionButtonMode.DropDown;
		}

		public Color Color
		{
			get { return m_Color; }
			set
			{
				if (m_Color == value)
					return;
				m_Color = value;
				Invalidate();
				OnColorChanged(EventArgs.Empty);
			}
		}

		[DefaultValue(OptionButtonMode.DropDown)]
		public OptionButtonMode Mode
		{
			get { return m_Mode; }
			set { m_Mode = value; }
		}

		public event EventHandler ColorChanged;

		protected virtual void OnColorChanged(EventArgs e)
		{
			if (ColorChanged != null)
				ColorChanged(this, e);
		}

		protected override void ShowOptions()
		{
			if (m_Mode == OptionButtonMode.Modal)
			{
				using (NColorDialog dialog = new NColorDialog(m_Color))
				{
					NUIManager.ApplyPalette(dialog, Palette);
					if (dialog.ShowDialog(this) == DialogResult.OK)
						Color = dialog.Color;
				}
				return;
			}

			if (m_List == null)
			{
				m_List = new NColorListBox();
				m_List.Size = new Size(Math.Max(Width, 160), 200);
				m_List.PopulateWebColors();
				m_List.Click += new EventHandler(OnListClick);
				DropDownControl = m_List;
			}
			m_List.Color = m_Color;
			base.ShowOptions();
		}

		void OnListClick(object sender, EventArgs e)
		{
			if (m_List.SelectedIndex >= 0)
				Color = m_List.Color;
			HideDropDown();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			Rectangle swatch = new Rectangle(4, 4, Math.Max(0, ArrowBounds.Left - 8), Height - 8);
			using (SolidBrush brush = new SolidBrush(m_Color))
				e.Graphics.FillRectangle(brush, swatch);
			e.Graphics.DrawRectangle(SystemPens.ControlDark, swatch);
		}

		internal Color m_Color;
		internal OptionButtonMode m_Mode;
		NColorListBox m_List;
	}
}
