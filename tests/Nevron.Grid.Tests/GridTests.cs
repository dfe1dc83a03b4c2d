/*
 * Tests grid data storage and cloning, range styles layered newest first, merged cells,
 * auto-sizing, bitmap rendering, hit testing, HTML image maps and the row and column size table.
 * Grid wraps an NGridData2 in an NGrid. Style builds an NStyle with a single attribute. UseBoxes
 * puts a BoxControl on every cell, so a SizeF value sets that cell's measured size and each draw
 * or map call is recorded as text. Render measures the full range, places the grid at (10, 10)
 * with scale 1 and renders it onto a white bitmap that has a 10 px margin. The tests read internal
 * fields such as m_Data and m_nCols directly.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.Graphics2D;
using Nevron.GraphicsCore;
using Xunit;

namespace Nevron.Grid.Tests
{
	public class GridTests
	{
		// Measures a cell as the SizeF it holds and records what it draws and maps.
		class BoxControl : NCellControl
		{
			/// <summary>
			/// Each entry is the value's ToString, a space, then the bounds' ToString, which is the
			/// form the assertions compare against.
			/// </summary>
			public readonly List<string> Drawn = new List<string>();
			public readonly List<string> Mapped = new List<string>();

			public override SizeF Measure(NGraphicsDevice device, object obj)
			{
				// The cell's value is its size, so a cell holding a SizeF of 30 x 9.4 measures as
				// exactly that before the grid rounds it.
				return (SizeF)obj;
			}

			public override void Draw(NGraphicsDevice device, RectangleF rcBounds, object obj)
			{
				Drawn.Add(obj + " " + rcBounds);
			}

			public override void WriteToImageMap(INHtmlMapWriter htmlMapWriter, RectangleF rcBounds, object obj)
			{
				Mapped.Add(obj + " " + rcBounds);
			}
		}

		/// <summary>
		/// Records the order of push, set (with the six matrix elements) and pop calls the grid
		/// makes during WriteToHtmlMap.
		/// </summary>
		class MapWriter : INHtmlMapWriter, INTransoformableDevice
		{
			public readonly List<string> Calls = new List<string>();

			public void PushTransform() { Calls.Add("push"); }
			public void SetTransform(Matrix matrix) { Calls.Add("set " + string.Join(",", matrix.Elements)); }
			public void PopTransform() { Calls.Add("pop"); }
		}

		static NGrid Grid(int rows, int cols)
		{
			NGridData2 data = new NGridData2(rows, cols);
			NGrid grid = new NGrid();
			grid.Data = data;
			return grid;
		}

		static NStyle Style(GridStyleAttribute attribute, object value)
		{
			NStyle style = new NStyle();
			style[attribute] = value;
			return style;
		}

		static BoxControl UseBoxes(NGrid grid)
		{
			BoxControl control = new BoxControl();
			// The Rectangle's X and width count columns, and its Y and height count rows.
			// Rectangle(0, 0, cols, rows) therefore covers every cell.
			grid.SetRangeStyle(new NRange(new Rectangle(0, 0, grid.m_nCols, grid.m_nRows)), Style(GridStyleAttribute.Control, control));
			return control;
		}

		// Renders the grid at (10, 10) with unit scale onto a white bitmap.
		static Bitmap Render(NGrid grid)
		{
			// MeasureCached gives the pixel size of the whole range. Adding 20 leaves a 10 px
			// white margin on each side of the grid at (10, 10).
			Size size = grid.MeasureCached(new Rectangle(0, 0, grid.m_nCols, grid.m_nRows));
			Bitmap bitmap = new Bitmap(size.Width + 20, size.Height + 20);
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				graphics.Clear(Color.White);
				grid.SetBounds(new Rectangle(10, 10, size.Width, size.Height), 1, 1);
				grid.Render(new NGraphicsDevice(graphics));
			}
			return bitmap;
		}

		static Size Measure(NGrid grid)
		{
			using (Bitmap bitmap = new Bitmap(1, 1))
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				// The 1 x 1 bitmap only supplies a Graphics for the device that Measure needs.
				return grid.Measure(new NGraphicsDevice(graphics));
			}
		}

		[Fact]
		public void GridDataHoldsValuesAndClonesThem()
		{
			NGridData2 data = new NGridData2(2, 3);
			data.SetValueAt(1, 2, "x");
			// Changing the original after Clone leaves the copy at "x", so the clone holds its own
			// values.
			NGridData2 copy = (NGridData2)data.Clone();
			data.SetValueAt(1, 2, "y");

			Assert.Equal(2, copy.Rows);
			Assert.Equal(3, copy.Cols);
			Assert.Equal("x", copy.GetValueAt(1, 2));
			Assert.Equal("y", data.GetValueAt(1, 2));
		}

		[Fact]
		public void NewestRangeStyleWins()
		{
			NGrid grid = Grid(4, 4);
			NColorFillStyle red = new NColorFillStyle(Color.Red);
			NColorFillStyle blue = new NColorFillStyle(Color.Blue);
			// Red covers rows and columns 0 to 2, and blue covers only row 1, column 1.
			// GetStyleRowCol takes the row first.
			grid.SetRangeStyle(new NRange(new Rectangle(0, 0, 3, 3)), Style(GridStyleAttribute.BackgroundFillStyle, red));
			grid.SetRangeStyle(new NRange(new Rectangle(1, 1, 1, 1)), Style(GridStyleAttribute.BackgroundFillStyle, blue));

			Assert.Same(blue, grid.m_CellColors.GetStyleRowCol(1, 1));
			// The older range keeps the pieces around the newer one: above, left of and below it.
			Assert.Same(red, grid.m_CellColors.GetStyleRowCol(0, 1));
			Assert.Same(red, grid.m_CellColors.GetStyleRowCol(1, 0));
			Assert.Same(red, grid.m_CellColors.GetStyleRowCol(2, 0));
			// Cell (3, 3) lies outside both ranges, so it gets the default white fill.
			Assert.Equal(Color.White, ((NColorFillStyle)grid.m_CellColors.GetStyleRowCol(3, 3)).Color);
		}

		[Fact]
		public void TransparentFillLetsOlderRangeShowThrough()
		{
			NGrid grid = Grid(2, 2);
			grid.SetRangeStyle(new NRange(new Rectangle(0, 0, 2, 2)), Style(GridStyleAttribute.BackgroundFillStyle, new NColorFillStyle(Color.Red)));
			grid.SetRangeStyle(new NRange(new Rectangle(0, 0, 1, 1)), Style(GridStyleAttribute.BackgroundFillStyle, new NColorFillStyle(Color.Transparent)));

			using (Bitmap bitmap = Render(grid))
			{
				// Pixel (20, 20) lies in cell (0, 0), which spans 10 to 30. Its transparent fill
				// lets the older red range show.
				Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(20, 20).ToArgb());
			}
		}

		[Fact]
		public void MergedCellIsDrawnOnceAcrossItsRange()
		{
			NGrid grid = Grid(2, 3);
			BoxControl control = UseBoxes(grid);
			grid.m_Data.SetValueAt(0, 0, new SizeF(1, 1));
			grid.m_Data.SetValueAt(0, 1, new SizeF(2, 2));
			grid.m_Data.SetValueAt(1, 1, new SizeF(3, 3));
			// Merges row 0, columns 0 and 1. The covered cell (0, 1) is never drawn, (1, 1) is
			// drawn at (30, 30), and the master is drawn once across 40 x 20, after the single
			// cells.
			grid.MergeCells(new NRange(new Rectangle(0, 0, 2, 1)));

			Render(grid).Dispose();

			Assert.True(grid.IsMasterCell(0, 0));
			Assert.False(grid.IsMasterCell(0, 1));
			Assert.Equal(new[] { "{Width=3, Height=3} {X=30,Y=30,Width=20,Height=20}", "{Width=1, Height=1} {X=10,Y=10,Width=40,Height=20}" }, control.Drawn);
		}

		[Fact]
		public void MeasureAutoSizesAndWidensTheLastColumnOfAMergedRange()
		{
			NGrid grid = Grid(3, 2);
			UseBoxes(grid);
			grid.SetDefaultAutoSizeColumns(true);
			grid.SetDefaultAutoSizeRows(true);
			grid.m_Data.SetValueAt(0, 0, new SizeF(12, 6.6f));
			grid.m_Data.SetValueAt(1, 0, new SizeF(30, 9.4f));
			grid.m_Data.SetValueAt(0, 1, new SizeF(5, 5));
			grid.m_Data.SetValueAt(2, 0, new SizeF(50, 4));
			grid.MergeCells(new NRange(new Rectangle(0, 2, 2, 1)));

			// Half-up rounding gives row 0 its height of 7 (from 6.6) and row 1 its height of 9
			// (from 9.4). Columns 30 and 20 add up to the merged cell's 50, and the rows add up to
			// 20.
			Size size = Measure(grid);

			// Sizes round half up. Columns 30 and 5, then the merged row needs 50, so the last
			// column grows to 20; the merged row has no single cell, so its height is 0 until the
			// merge adds 4.
			Assert.Equal(30, grid.Columns.GetScaledValueAt(0));
			Assert.Equal(20, grid.Columns.GetScaledValueAt(1));
			Assert.Equal(new Size(50, 7 + 9 + 4), size);
		}

		[Fact]
		public void MeasureClipsAMergedRangeThatRunsPastTheLastColumn()
		{
			NGrid grid = Grid(1, 2);
			UseBoxes(grid);
			grid.SetDefaultAutoSizeColumns(true);
			grid.m_Data.SetValueAt(0, 1, new SizeF(50, 4));
			// The merged range claims columns 1 and 2, but the grid has only two columns. The
			// whole width of 50 therefore goes to column 1.
			grid.MergeCells(new NRange(new Rectangle(1, 0, 2, 1)));

			Measure(grid);

			Assert.Equal(50, grid.Columns.GetScaledValueAt(1));
		}

		[Fact]
		public void RenderDrawsFillsGridLinesAndBorders()
		{
			NGrid grid = Grid(2, 3);
			// Red goes to row 1, columns 1 and 2. The merge covers row 0, columns 0 and 1, so no
			// inner line is drawn at x = 30 in row 0.
			grid.SetRangeStyle(new NRange(new Rectangle(1, 1, 2, 1)), Style(GridStyleAttribute.BackgroundFillStyle, new NColorFillStyle(Color.Red)));
			grid.MergeCells(new NRange(new Rectangle(0, 0, 2, 1)));

			using (Bitmap bitmap = Render(grid))
			{
				// Cells are 20 x 20 from (10, 10): inner lines at x = 30 and 50 and y = 30.
				Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(40, 40).ToArgb());
				Assert.Equal(Color.Gray.ToArgb(), bitmap.GetPixel(50, 20).ToArgb());
				Assert.Equal(Color.White.ToArgb(), bitmap.GetPixel(30, 20).ToArgb());
				Assert.Equal(Color.Gray.ToArgb(), bitmap.GetPixel(30, 40).ToArgb());
				Assert.Equal(Color.Black.ToArgb(), bitmap.GetPixel(10, 20).ToArgb());
				// The outer border is black: the left edge at x = 10 and the bottom edge at y = 10
				// + 2 × 20 = 50.
				Assert.Equal(Color.Black.ToArgb(), bitmap.GetPixel(40, 50).ToArgb());
			}
		}

		[Fact]
		public void ClearedStylesRenderNothingAroundMergedCells()
		{
			NGrid grid = Grid(2, 2);
			grid.MergeCells(new NRange(new Rectangle(0, 0, 2, 1)));
			// ClearStyles also removes the default borders, so the left edge at x = 10 stays white
			// even with a merged cell present.
			grid.ClearStyles();

			using (Bitmap bitmap = Render(grid))
			{
				Assert.Equal(Color.White.ToArgb(), bitmap.GetPixel(10, 20).ToArgb());
			}
		}

		[Fact]
		public void HitTestFindsTheCellUnderAPoint()
		{
			NGrid grid = Grid(3, 3);
			grid.Columns.SetValueAt(0, 40);
			// Column 0 is 40 wide, and the other columns and rows are 20. Bounds start at (10, 10)
			// with scale 1.
			grid.SetBounds(new Rectangle(10, 10, 80, 60), 1, 1);
			Point cell = new Point(-1, -1);

			// A miss returns false and leaves the cell untouched at (-1, -1).
			Assert.False(grid.GetCellFromPoint(new PointF(9.4f, 30), ref cell));
			Assert.Equal(new Point(-1, -1), cell);
			// Coordinates round to the nearest pixel first. 49.6 becomes 50, the start of column
			// 1. 49.4 becomes 49, which falls in row 1 (30 to 50). The result is Point(column,
			// row).
			Assert.True(grid.GetCellFromPoint(new PointF(49.6f, 49.4f), ref cell));
			Assert.Equal(new Point(1, 1), cell);
			// The columns end at 10 + 40 + 20 + 20 = 90, so x = 90 is already outside the grid.
			Assert.False(grid.GetCellFromPoint(new PointF(90, 30), ref cell));
		}

		[Fact]
		public void ImageMapListsDrawnCellsAndPushesTheScaleTransform()
		{
			NGrid grid = Grid(2, 2);
			BoxControl control = UseBoxes(grid);
			grid.m_Data.SetValueAt(0, 0, new SizeF(1, 1));
			grid.m_Data.SetValueAt(1, 1, new SizeF(2, 2));
			// Scale 2 doubles the scaled column width from 20 to 40, while the map bounds stay in
			// unscaled 20 x 20 cells from (10, 10).
			grid.SetBounds(new Rectangle(10, 10, 80, 80), 2, 2);
			MapWriter writer = new MapWriter();

			grid.WriteToHtmlMap(writer);

			Assert.Equal(new[] { "{Width=1, Height=1} {X=10,Y=10,Width=20,Height=20}", "{Width=2, Height=2} {X=30,Y=30,Width=20,Height=20}" }, control.Mapped);
			// The matrix x' = 2x − 10 scales about the grid origin: 10 stays 10, and 30 maps to
			// 50. The transform is pushed, set once and popped.
			Assert.Equal(new[] { "push", "set 2,0,0,2,-10,-10", "pop" }, writer.Calls);
			Assert.Equal(40, grid.Columns.GetScaledValueAt(0));
		}

		[Fact]
		public void CloneIsIndependentAndKeepsItsStyles()
		{
			NGrid grid = Grid(2, 2);
			grid.SetRangeStyle(new NRange(new Rectangle(0, 0, 1, 1)), Style(GridStyleAttribute.BackgroundFillStyle, new NColorFillStyle(Color.Red)));
			grid.MergeCells(new NRange(new Rectangle(0, 1, 2, 1)));
			// After cloning, the original's merges are cleared and its column 0 is set to 50. The
			// clone must keep its merge and its width of 20 while sharing the same Data object.
			NGrid clone = (NGrid)grid.Clone();
			grid.ClearMergeCells();
			grid.Columns.SetValueAt(0, 50);

			Assert.Same(grid.Data, clone.Data);
			Assert.True(clone.IsMasterCell(1, 0));
			Assert.Equal(20, clone.Columns.GetScaledValueAt(0));
			using (Bitmap bitmap = Render(clone))
			{
				Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(20, 20).ToArgb());
			}
		}

		[Fact]
		public void MergedRangesGiveMasterCoveredAndSingleCells()
		{
			NGrid grid = Grid(4, 4);
			grid.MergeCells(new NRange(new Rectangle(1, 1, 2, 2)));
			// The second range covers rows and columns 2 and 3, and it overlaps the first at (2,
			// 2).
			grid.MergeCells(new NRange(new Rectangle(2, 2, 2, 2)));

			// The older range decides where they overlap, so the newer one's top-left is covered.
			Assert.Equal(CellType.Master, grid.m_MergedCellsCollection.GetCellType(1, 1));
			Assert.Equal(CellType.Covered, grid.m_MergedCellsCollection.GetCellType(2, 2));
			Assert.Equal(CellType.Covered, grid.m_MergedCellsCollection.GetCellType(3, 3));
			Assert.Equal(CellType.Single, grid.m_MergedCellsCollection.GetCellType(0, 1));
		}

		[Fact]
		public void SizeTableOffsetsSumScaledSizes()
		{
			// Default size 20, with index 1 set to 30. At scale 1.5 the scaled sizes are 30, 45,
			// 30, 30 and so on.
			NRowColumnSizes sizes = new NRowColumnSizes(20, false);
			sizes.SetValueAt(1, 30);
			sizes.m_fScale = 1.5f;

			Assert.Equal(0, sizes.GetScaledOffsetFromIndex(0));
			Assert.Equal(30 + 45, sizes.GetScaledOffsetFromIndex(2));
			// Offset 74 is still inside index 1 (30 to 75). 75 starts index 2. 135 = 75 + 30 + 30
			// starts index 4.
			Assert.Equal(1, sizes.GetIndexFromOffset(74));
			Assert.Equal(2, sizes.GetIndexFromOffset(75));
			Assert.Equal(4, sizes.GetIndexFromOffset(75 + 30 * 2));
			// Clear puts index 1 back to the default of 20 but keeps the scale, so index 1 reads
			// 20 × 1.5 = 30.
			sizes.Clear();
			Assert.Equal(30, sizes.GetScaledValueAt(1));
		}
	}
}
