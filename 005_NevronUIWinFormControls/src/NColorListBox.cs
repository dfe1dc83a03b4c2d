using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A list of colours, each drawn as a swatch beside its name. Color is the colour of the selected item.
	/// </summary>
	public class NColorListBox : NListBox
	{
		public NColorListBox()
		{
			ColumnOnLeft = false;
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Color Color
		{
			get
			{
				NListBoxItem item = SelectedItem as NListBoxItem;
				return item != null && item.m_Tag is Color ? (Color)item.m_Tag : Color.Empty;
			}
			set { SelectedIndex = Items.IndexOf(value); }
		}

		/// <summary>
		/// Lists the named web colours (the static colours of Color).
		/// </summary>
		public void PopulateWebColors()
		{
			Populate(typeof(Color));
		}

		/// <summary>
		/// Lists the system colours (the static colours of SystemColors).
		/// </summary>
		public void PopulateSystemColors()
		{
			Populate(typeof(SystemColors));
		}

		void Populate(Type source)
		{
			BeginUpdate();
			Items.Clear();
			foreach (PropertyInfo property in source.GetProperties(BindingFlags.Public | BindingFlags.Static))
			{
				if (property.PropertyType != typeof(Color))
					continue;
				NListBoxItem item = new NListBoxItem(property.GetValue(null, null));
				item.m_sText = property.Name;
				Items.Add(item);
			}
			EndUpdate();
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			base.OnDrawItem(e);
			if (e.Index < 0 || e.Index >= Items.Count || !(Items[e.Index].m_Tag is Color))
				return;

			Rectangle swatch = new Rectangle(e.Bounds.Right - 34, e.Bounds.Top + 3, 30, e.Bounds.Height - 6);
			using (SolidBrush brush = new SolidBrush((Color)Items[e.Index].m_Tag))
				e.Graphics.FillRectangle(brush, swatch);
			e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, swatch);
		}
	}
}
