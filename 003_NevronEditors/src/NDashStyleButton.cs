/*
 * Shows the current line pattern as a line drawn across the button face and lets the user pick
 * another from a drop-down list. The constructor fills an owner-drawn ListBox with every
 * LinePattern value and installs it as the drop-down control. The button face and each list item
 * are both painted by the shared DrawPattern. A click on an item closes the drop-down, stores the
 * pattern through the LinePattern property, which repaints the button, and then raises
 * LinePatternChanged.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// A drop-down button that shows a line pattern and picks one of the predefined patterns from a list.
	/// </summary>
	public class NDashStyleButton : NControlDropDownButton
	{
		#region Constructors
		public NDashStyleButton()
		{
			m_LinePattern = LinePattern.Solid;
			m_PatternList = new ListBox();
			m_PatternList.BorderStyle = BorderStyle.None;
			m_PatternList.DrawMode = DrawMode.OwnerDrawFixed;
			m_PatternList.ItemHeight = 16;
			foreach (LinePattern linePattern in Enum.GetValues(typeof(LinePattern)))
			{
				m_PatternList.Items.Add(linePattern);
			}
			// The list height fits its items exactly: an enum with five values would give 5 * 16 +
			// 4 = 84 pixels.
			m_PatternList.Size = new Size(160, m_PatternList.Items.Count * m_PatternList.ItemHeight + 4);
			m_PatternList.DrawItem += new DrawItemEventHandler(OnDrawPatternItem);
			m_PatternList.Click += new EventHandler(OnPatternListClick);
			DropDownControl = m_PatternList;
		}
		#endregion

		#region Properties
		public LinePattern LinePattern
		{
			get
			{
				return m_LinePattern;
			}
			set
			{
				m_LinePattern = value;
				Invalidate();
			}
		}
		#endregion

		#region Events
		public event EventHandler LinePatternChanged;
		#endregion

		#region Overrides
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			// The line runs from x = 6 to 22 pixels short of the right edge; a disabled button
			// draws it in the gray text color.
			DrawPattern(e.Graphics, new Rectangle(6, 0, Width - 28, Height), m_LinePattern, Enabled ? ForeColor : SystemColors.GrayText);
		}
		#endregion

		#region Implementation
		private static void DrawPattern(Graphics graphics, Rectangle bounds, LinePattern linePattern, Color color)
		{
			NStrokeStyle strokeStyle = new NStrokeStyle(2, color);
			strokeStyle.m_lLinePattern = (int)linePattern;
			using (Pen pen = strokeStyle.CreatePen(new NLengthConverter(new NResolution(graphics.DpiX, graphics.DpiY))))
			{
				int y = bounds.Top + bounds.Height / 2;
				graphics.DrawLine(pen, bounds.Left, y, bounds.Right, y);
			}
		}
		private void OnDrawPatternItem(object sender, DrawItemEventArgs e)
		{
			if (e.Index < 0)
			{
				return;
			}
			e.DrawBackground();
			Rectangle bounds = e.Bounds;
			bounds.Inflate(-4, 0);
			DrawPattern(e.Graphics, bounds, (LinePattern)m_PatternList.Items[e.Index], e.ForeColor);
		}
		private void OnPatternListClick(object sender, EventArgs e)
		{
			if (m_PatternList.SelectedIndex < 0)
			{
				return;
			}
			HideDropDown();
			LinePattern = (LinePattern)m_PatternList.SelectedItem;
			// Only a list click raises LinePatternChanged; assigning the LinePattern property in
			// code does not.
			if (LinePatternChanged != null)
			{
				LinePatternChanged(this, e);
			}
		}
		#endregion

		#region Fields
		private LinePattern m_LinePattern;
		private ListBox m_PatternList;
		#endregion
	}
}
