/*
 * Fills a 4 x 3 string table into a grid data model and hands it to an NGrid. It merges the title
 * row, then shades and borders a 2 x 2 block. The grid is measured on a throwaway Graphics,
 * because its pixel size must be known before the real bitmap can be sized. It is then placed 10
 * px in, rendered onto a white bitmap and saved as PNG. Last, a point is hit-tested back to a cell
 * and its value is read from the same data model.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using Nevron.Graphics2D;
using Nevron.GraphicsCore;
using Nevron.Grid;

// Builds a small grid with a merged title cell, a coloured range with a blue border and grid
// lines, renders it to a PNG (the first argument, or grid.png) and prints a hit test.
class Program
{
	static void Main(string[] args)
	{
		string path = args.Length > 0 ? args[0] : "grid.png";
		// Row 0 holds only the title; its other two cells stay null because the merge at the next
		// step spans all three columns.
		string[,] values =
		{
			{ "Remedies", null, null },
			{ "Name", "Family", "Score" },
			{ "Arnica", "Asteraceae", "12" },
			{ "Sepia", "Sepiidae", "9" }
		};
		// The 4 and 3 match the table's rows and columns; SetValueAt takes row first, then column,
		// like the array.
		NGridData2 data = new NGridData2(4, 3);
		for (int row = 0; row < 4; row++)
			for (int col = 0; col < 3; col++)
				data.SetValueAt(row, col, values[row, col]);

		NGrid grid = new NGrid();
		grid.Data = data;
		grid.SetDefaultAutoSizeColumns(true);
		// Ranges are (column, row, width, height).
		grid.MergeCells(new NRange(new Rectangle(0, 0, 3, 1)));
		// Column 1, row 2, two wide and two high: the Family and Score cells of the Arnica and
		// Sepia rows.
		NRange scores = new NRange(new Rectangle(1, 2, 2, 2));
		NStyle style = new NStyle();
		style[GridStyleAttribute.BackgroundFillStyle] = new NColorFillStyle(Color.LightSkyBlue);
		style[GridStyleAttribute.OuterLeftBorderStyle] = new NStrokeStyle(2, Color.Blue);
		style[GridStyleAttribute.OuterTopBorderStyle] = new NStrokeStyle(2, Color.Blue);
		style[GridStyleAttribute.OuterRightBorderStyle] = new NStrokeStyle(2, Color.Blue);
		style[GridStyleAttribute.OuterBottomBorderStyle] = new NStrokeStyle(2, Color.Blue);
		grid.SetRangeStyle(scores, style);

		Size size;
		// A 1 x 1 bitmap is enough to get a Graphics with a DPI for measuring; it is disposed once
		// the size is known.
		using (Bitmap scratch = new Bitmap(1, 1))
		using (Graphics graphics = Graphics.FromImage(scratch))
		{
			size = grid.Measure(new NGraphicsDevice(graphics));
		}
		// The grid's origin is (10, 10), so the bitmap below, at size + 21, leaves 10 px left and
		// top and 11 px right and bottom.
		grid.SetBounds(new Rectangle(10, 10, size.Width, size.Height), 1, 1);
		using (Bitmap bitmap = new Bitmap(size.Width + 21, size.Height + 21))
		{
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				graphics.Clear(Color.White);
				grid.Render(new NGraphicsDevice(graphics));
			}
			bitmap.Save(path, ImageFormat.Png);
		}
		// The size printed is the measured grid's, not the bitmap's, which is 21 px larger each
		// way.
		Console.WriteLine("Wrote {0} ({1} x {2} grid)", path, size.Width, size.Height);

		// Both coordinates are taken against the origin of the bitmap the grid was rendered to.
		// With the grid at x = 10, an x of size.Width - 5 is 15 px inside the grid's right edge,
		// which lands in the last column if that column is wider than 15 px.
		PointF point = new PointF(size.Width - 5, 45);
		// Filled through ref with X as the column and Y as the row, hence the swapped order in the
		// message; when the point is on no cell nothing is printed.
		Point cell = Point.Empty;
		if (grid.GetCellFromPoint(point, ref cell))
			Console.WriteLine("Point ({0}, {1}) is in row {2}, column {3}: {4}", point.X, point.Y, cell.Y, cell.X, data.GetValueAt(cell.Y, cell.X));
	}
}
