/*
 * Lays out a grid of cells over an INGridData source: it holds per-column widths, per-row heights,
 * merged-cell ranges and a set of style renderers that each draw one kind of cell attribute.
 * Measure sets the auto-size columns and rows by asking the cell control registered for each cell
 * to measure its value. It then sums the stored sizes into a pixel size. SetBounds fixes the pixel
 * rectangle and the scale factors that the size collections apply. Render and WriteToHtmlMap then
 * rebuild the renderers for a cell region and draw or write them, switching the scale to 1 under a
 * device transform when the grid is scaled and putting the real scale back afterwards. The row and
 * column counts come from the Data setter, and the renderers are not serialized, so
 * CreateRangeToStyleCollections recreates them both from Reset and after deserialization.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;

using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.Graphics2D;

namespace Nevron.Grid
{
	[Serializable]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NGrid : INReferenceHolder, ICloneable, INHtmlMapElement
	{
		#region Configuration Properties

		/// <summary>
		/// Static defaults that Reset reads when it creates the size collections, so changing them
		/// affects only grids built or reset afterwards.
		/// </summary>
		public static int DefaultRowHeight = 20;
		public static int DefaultColWidth = 20;
		public static bool DefaultAutoSizeRows = false;
		public static bool DefaultAutoSizeColumns = false;

		#endregion		

		#region Constructors

		/// <summary>
		/// Reset builds the size collections, the merged cells and the renderers; data and bounds
		/// stay unset, so both counts are zero until Data is assigned.
		/// </summary>
		public NGrid()
		{
			Reset();
		}

		#endregion

		#region Properties

		public INGridData Data
		{
			get
			{
				return m_Data;
			}
			// Rows and Cols are copied once here, so later changes to the source's dimensions go
			// unseen until Data is assigned again; a null value makes the reads below throw
			// NullReferenceException.
			set
			{
				m_Data = value;
                m_nRows = m_Data.Rows;
                m_nCols = m_Data.Cols;
			}
		}
        public BoundsMode BoundsMode
        {
            get
            {
                return m_BoundsMode;
            }
            set
            {
                m_BoundsMode = value;
            }
        }
		public Rectangle  Bounds
		{
			get
			{
				return m_Bounds;
			}
		}	
		/// <summary>
		/// Picks the Render path when the scale is not 1: when true, every renderer draws at
		/// unscaled sizes under a scaling transform; when false, style ranges draw with scaled
		/// sizes and only the registry is drawn under the transform.
		/// </summary>
		public bool ScaleGridLines
		{
			get
			{
				return m_bScaleGridLines;
			}
			set
			{
				m_bScaleGridLines = value;
			}
		}

		public NRowColumnSizes Columns
		{
			get
			{
				return m_ColWidths;
			}
		}
		public NRowColumnSizes Rows
		{
			get
			{
				return m_RowHeights;
			}
		}

		#endregion	

		#region Public Methods

		/// <summary>
		/// For each attribute key in the style, passes that attribute's value to every renderer in
		/// the list whose GridStyleAttribute equals it; an attribute that no renderer matches is
		/// dropped.
		/// </summary>
		public void SetRangeStyle(NRange range, NStyle style)
		{
            GridStyleAttribute attribute;
            NStyleRenderer styleRangeCollectionWithType;
            int i;
            foreach (object tmpLoopVar0 in style.Keys)
            {
                attribute = (GridStyleAttribute)tmpLoopVar0;
                for (i = 0; i < m_arrRangeToStyleCollections.Count; i++)
                {
                    styleRangeCollectionWithType = (NStyleRenderer)m_arrRangeToStyleCollections[i];
                    if (styleRangeCollectionWithType.GridStyleAttribute == attribute)
                    {
                        styleRangeCollectionWithType.AddRangeStyle(range, style[attribute]);
                    }
                }
            }
		}
        /// <summary>
        /// Empties every renderer in the list; merged ranges and stored row and column sizes are
        /// left as they are.
        /// </summary>
        public void ClearStyles()
        {
            int i;
            NStyleRenderer styleRangeCollectionWithType;
            for (i = 0; i < m_arrRangeToStyleCollections.Count; i++)
            {
                styleRangeCollectionWithType = (NStyleRenderer)m_arrRangeToStyleCollections[i];
                styleRangeCollectionWithType.Clear();
            }
        }
		public void MergeCells(NRange range)
		{
			m_MergedCellsCollection.AddMergeCell(range);
		}
		public void ClearMergeCells()
		{
			m_MergedCellsCollection.Clear();
		}
		/// <summary>
		/// Cells outside any merged range, and non-master cells inside one, both give false.
		/// </summary>
		public bool IsMasterCell(int row, int col)
		{
			return m_MergedCellsCollection.GetCellType(row, col) == CellType.Master;
		}

		/// <summary>
		/// Sums the scaled widths of columns in the half-open range [startColumn, endColumn); it
		/// returns 0 when start is not below end. Widths 20 and 30 at scale 1 over columns 0 to 2
		/// give 50.
		/// </summary>
		public int MeasureColumnsCached(int startColumn, int endColumn)
		{
			int totalWidth = 0;

			for(int col = startColumn; col < endColumn; col++)
			{
				totalWidth += m_ColWidths.GetScaledValueAt(col);
			}

			return totalWidth;
		}
		public int MeasureRowsCached(int startRow, int endRow)
		{
			int totalHeight = 0;

			for(int row = startRow; row < endRow; row++)
			{
				totalHeight += m_RowHeights.GetScaledValueAt(row);
			}

			return totalHeight;
		}
		/// <summary>
		/// Rebuilds the registry for this column strip and fires its before-measure event. Each
		/// auto-size column then takes the largest measured width among its single cells that have
		/// a control and a non-null value, so a column with nothing to measure becomes 0. Measure
		/// clears the registry's rebuild and measure-event flags before calling this.
		/// </summary>
		public void MeasureColumns(NGraphicsDevice device, int startColumn, int endColumn)
		{
			int row;

			int rowCount = m_nRows;
            // The rectangle is in cell units: x is the first column, width the column count, and
            // it covers every row.
            Rectangle region = new Rectangle(startColumn, 0, endColumn - startColumn, rowCount);
            
			m_RangeToStyleRegistry.Rebuild(ref region);
			m_RangeToStyleRegistry.FireBeforeMeasureGrid(device);

			for(int col = startColumn; col < endColumn; col++)
			{
				if(m_ColWidths.GetAutoSizeAt(col))
				{
					float maxWidth = 0;

					for(row = 0; row < rowCount; row++)
					{
						// Cells inside merged ranges are skipped here; when the merge mode is not
						// None, MeasureMergeCells sizes them instead.
						if(m_MergedCellsCollection.GetCellType(row, col) == CellType.Single)
						{
                            INCellControl cellControl = (INCellControl)m_RangeToStyleRegistry.GetStyleRowCol(row, col);
							if(cellControl != null)
							{
                                object cellValue = m_Data.GetValueAt(row, col);
								if(cellValue != null)
								{
									SizeF size = cellControl.Measure(device, cellValue);
									if(maxWidth < size.Width)
									{
										maxWidth = size.Width;
									}
								}
							}
						}
					}
					// Rounds half up, so 37.4 stores 37 and 37.5 stores 38.
					m_ColWidths.SetValueAt(col, (int)(maxWidth + 0.5f));
				}
			}
			m_RangeToStyleRegistry.FireAfterMeasureGrid(device);
		}
		/// <summary>
		/// Rows are sized the same way as columns, but this method neither rebuilds the registry
		/// nor fires the before event, so the registry must already be built for these rows, as
		/// Measure does.
		/// </summary>
		public void MeasureRows(NGraphicsDevice device, int startRow, int endRow)
		{
			int col;

			int colCount = m_nCols;
			for(int row = startRow; row < endRow; row++)
			{
				if(m_RowHeights.GetAutoSizeAt(row))
				{
					float maxHeight = 0;

					for(col = 0; col < colCount; col++)
					{
						if(m_MergedCellsCollection.GetCellType(row, col) == CellType.Single)
						{
                            INCellControl cellControl = (INCellControl)m_RangeToStyleRegistry.GetStyleRowCol(row, col);
							if(cellControl != null)
							{
                                object cellValue = m_Data.GetValueAt(row, col);
								if(cellValue != null)
								{
									SizeF size = cellControl.Measure(device, cellValue);
									if(maxHeight < size.Height)
									{
										maxHeight = size.Height;
									}
								}
							}
						}
					}
					m_RowHeights.SetValueAt(row, (int)(maxHeight + 0.5f));
				}
			}
			m_RangeToStyleRegistry.FireAfterMeasureGrid(device);
		}
		/// <summary>
		/// For each merged range, measures the master cell's value against the pixel size of the
		/// range clipped to the grid. It adds any shortfall to the range's last column or row only.
		/// Two columns of 20 give 40, so content 55 wide turns the last column into 20 + 15 = 35.
		/// </summary>
		public void MeasureMergeCells(NGraphicsDevice device, ArrayList arrMergeCellRanges)
		{
			object converter = ((NDevice)device).m_LengthConverter;

            INCellControl cellControl;
            object cellValue;
            NRange mergeRange;
            Rectangle clippedRegion, rectFromRegion;
            Point masterCell;
            SizeF size;
            for (int i = 0; i < arrMergeCellRanges.Count; i++)
			{
				mergeRange = (NRange)arrMergeCellRanges[i];
				// The master cell point holds the column in X and the row in Y.
				masterCell = mergeRange.GetMasterCell();
                cellControl = (INCellControl)m_RangeToStyleRegistry.GetStyleRowCol(masterCell.Y, masterCell.X);
				if(cellControl != null)
				{
					cellValue = m_Data.GetValueAt(masterCell.Y, masterCell.X);
					if(cellValue != null)
					{
						size = cellControl.Measure(device, cellValue);
						clippedRegion = GetClippedRegion(mergeRange.m_Rect);
						rectFromRegion = GetRectFromRegion(clippedRegion);

						float add;
						if(size.Width > rectFromRegion.Width)
						{
							add = size.Width - rectFromRegion.Width;
							add += m_ColWidths.GetScaledValueAt(clippedRegion.Right - 1);
							m_ColWidths.SetValueAt(clippedRegion.Right - 1, (int)(add + 0.5f));
						}

						if(size.Height > rectFromRegion.Height)
						{
							add = size.Height - rectFromRegion.Height;
							add += m_RowHeights.GetScaledValueAt(clippedRegion.Bottom - 1);
							m_RowHeights.SetValueAt(clippedRegion.Bottom - 1, (int)(add + 0.5f));
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Resets both scales to 1 so that stored sizes are unscaled, then builds the registry once
		/// for the region. When merge measuring is on, the region is widened to the bounds of the
		/// merged ranges it touches, clipped to the grid, so those rows and columns get measured
		/// too. The scales stay at 1 afterwards until SetBounds sets them again.
		/// </summary>
		public Size Measure(NGraphicsDevice device, Rectangle region)
		{
			Rectangle originalRegion = region;

			ArrayList arrMergedCellRanges = new ArrayList();

            m_RowHeights.m_fScale = 1.0f;
            m_ColWidths.m_fScale = 1.0f;

			m_RangeToStyleRegistry.Rebuild(ref region);
			m_RangeToStyleRegistry.FireBeforeMeasureGrid(device);

			m_RangeToStyleRegistry.m_bEnableRebuild = false;

			m_RangeToStyleRegistry.m_bFireMeasureEvents = false;

			if(m_MergeCellsMeasureMode != MergeCellsAutoSize.None)
			{
				Rectangle bounds = m_MergedCellsCollection.GetMergedCellsBoundsInRegion
					(
						region, 
						arrMergedCellRanges
					);
				region = GetClippedRegion(bounds);
			}

			// Both measures use the region as widened for merged ranges, not the region the caller
			// passed in.
			MeasureRows(device, region.Top, region.Bottom);
			MeasureColumns(device, region.Left, region.Right);

			if(m_MergeCellsMeasureMode != MergeCellsAutoSize.None)
			{
				// Merged ranges are measured after auto-sizing because MeasureRows and
				// MeasureColumns overwrite auto-size values, which would discard any growth added
				// before them.
				MeasureMergeCells(device, arrMergedCellRanges);
			}

			m_RangeToStyleRegistry.m_bFireMeasureEvents = true;

			m_RangeToStyleRegistry.m_bEnableRebuild = true;
			m_RangeToStyleRegistry.FireAfterMeasureGrid(device);

			// The returned size covers the caller's region, not the one widened for merged cells.
			return MeasureCached(originalRegion);
		}

		/// <summary>
		/// Does no measuring: it sums the current scaled sizes over a region given in cell units.
		/// </summary>
		public Size MeasureCached(Rectangle region)
		{
			int height = MeasureRowsCached(region.Top, region.Bottom);
			int width = MeasureColumnsCached(region.Left, region.Right);

			return new Size(width, height); 
		}
		public Size Measure(NGraphicsDevice device)
		{
			return Measure(device, new Rectangle(0, 0, m_nCols, m_nRows));
		}

		/// <summary>
		/// Changes the default on the existing width collection, unlike the static defaults, which
		/// Reset reads only when it builds a collection.
		/// </summary>
		public void SetDefaultAutoSizeColumns(bool bValue)
		{
			m_ColWidths.m_bDefaultAutoSize = bValue;
		}
		public void SetDefaultAutoSizeRows(bool bValue)
		{
			m_RowHeights.m_bDefaultAutoSize = bValue;
		}

		/// <summary>
		/// An index past the column count is clamped to the count, so anything beyond the grid maps
		/// to its right edge; negative indexes are not clamped.
		/// </summary>
		public int GetXOriginForColumn(int nColNumber)
		{
			if(nColNumber > m_nCols)
			{
				nColNumber = m_nCols; 
			}
			return m_Bounds.Left + m_ColWidths.GetScaledOffsetFromIndex(nColNumber);
		}
		public int GetYOriginForRow(int nRowNumber)
		{
			if(nRowNumber > m_nRows)
			{
				nRowNumber = m_nRows;
			}
			return m_Bounds.Top + m_RowHeights.GetScaledOffsetFromIndex(nRowNumber);
		}
		public Point GetOriginPointForCell(Point ptCell)
		{
			return new Point(GetXOriginForColumn(ptCell.X), GetYOriginForRow(ptCell.Y));
		}

		/// <summary>
		/// With widths 20, 20, 30 and a bounds left of 10, column 2 starts at x 50 and is 30 wide.
		/// </summary>
		public Rectangle GetRectForCell(Point ptCell)
		{
			int x1 = GetXOriginForColumn(ptCell.X);
			int x2 = x1 + m_ColWidths.GetScaledValueAt(ptCell.X);

			int y1 = GetYOriginForRow(ptCell.Y);
			int y2 = y1 + m_RowHeights.GetScaledValueAt(ptCell.Y);

			return new Rectangle(x1, y1, x2 - x1, y2 - y1);
		}

		/// <summary>
		/// Converts a cell-unit region to pixels; because the origins are clamped, a region running
		/// past the grid ends at the grid's edge.
		/// </summary>
		public Rectangle GetRectFromRegion(Rectangle region)
		{
			int x1 = GetXOriginForColumn(region.Left);
			int x2 = GetXOriginForColumn(region.Right);

			int y1 = GetYOriginForRow(region.Top);
			int y2 = GetYOriginForRow(region.Bottom);

			return new Rectangle(x1, y1, x2 - x1, y2 - y1);
		}

		public Rectangle GetRectFromRegion(int left, int top, int width, int height)
		{
			int x1 = GetXOriginForColumn(left);
			int x2 = GetXOriginForColumn(left + width);

			int y1 = GetYOriginForRow(top);
			int y2 = GetYOriginForRow(top + height);

			return new Rectangle(x1, y1, x2 - x1, y2 - y1);
		}

		/// <summary>
		/// Clips only the right and bottom edges to the counts, so region (2,0,5,3) in a 4-column,
		/// 2-row grid becomes (2,0,2,2); left and top are kept as given.
		/// </summary>
		public Rectangle GetClippedRegion(Rectangle region)
		{
			int right = region.Right;
			int bottom = region.Bottom;

			if(right > m_nCols)
			{
				right = m_nCols;
			}
			if(bottom > m_nRows)
			{
				bottom = m_nRows;
			}

			return new Rectangle(region.Left, region.Top, right - region.Left, bottom - region.Top);
		}
		
		/// <summary>
		/// Stores the pixel rectangle and the scales that GetScaledValueAt and
		/// GetScaledOffsetFromIndex apply, and passes the scales on to the registry.
		/// </summary>
		public void SetBounds(Rectangle renderBounds, float fScaleX, float fScaleY) 
		{
			m_Bounds = renderBounds;

			m_RangeToStyleRegistry.FireScale(fScaleX, fScaleY);
            m_RowHeights.m_fScale = fScaleY;
            m_ColWidths.m_fScale = fScaleX;
		}
		public void Render(NGraphicsDevice device, Rectangle region)
		{
			// Validate the bounds
			if(m_Bounds.Width == 0 || m_Bounds.Height == 0)
			{
				return;
			}
			// The real scales are saved here and put back at the end, so callers see them
			// unchanged after drawing.
			float fRealScaleY = m_RowHeights.m_fScale;
			float fRealScaleX = m_ColWidths.m_fScale;

			System.Drawing.Drawing2D.GraphicsState tmp1 = null;
			System.Drawing.Drawing2D.Matrix tmp2 = null;
			// The sizes switch to scale 1 and the device transform scales about the bounds'
			// top-left corner, so style ranges and grid lines alike are scaled by the transform.
			if(ShouldReduceGridLines(fRealScaleX,fRealScaleY))
			{
				m_RowHeights.m_fScale = 1.0f;
				m_ColWidths.m_fScale = 1.0f;

				tmp2 = GetGridScaleReserseMatrix(fRealScaleX, fRealScaleY);
				tmp1 = device.BeginTransform();
				device.Transform = tmp2;
			}
			
			//Render all style ranges;
			RenderStyleRanges(device, ref region);

			// Style ranges have already drawn with scaled sizes; only the registry below is drawn
			// at scale 1 under the transform. This branch and the one above never both apply.
			if(ShouldScaleGridLines(fRealScaleX, fRealScaleY))
			{
				if(tmp1 != null)
				{
					device.EndTransform(tmp1);
				}
				if(tmp2 == null)
				{
					tmp2 = GetGridScaleReserseMatrix(fRealScaleX, fRealScaleY);
				}

				m_RowHeights.m_fScale = 1.0f;
				m_ColWidths.m_fScale = 1.0f;

				tmp1 = device.BeginTransform();
				device.Transform = tmp2;
			}

			// The registry draws last, so it lands on top of every style range.
			m_RangeToStyleRegistry.Rebuild(ref region);
			m_RangeToStyleRegistry.Draw(device);
			
			if(tmp1 != null)
			{
				device.EndTransform(tmp1);
			}

			m_RowHeights.m_fScale = fRealScaleY;
			m_ColWidths.m_fScale = fRealScaleX;
		}
		public void Render(NGraphicsDevice device)
		{
			Render(device, new Rectangle(0, 0, m_nCols, m_nRows));
		}

		/// <summary>
		/// Rounds the point to the nearest pixel. A point outside the bounds, including on the
		/// right or bottom edge, returns false and leaves the cell unchanged.
		/// </summary>
		public bool GetCellFromPoint(PointF point, ref Point cell)
		{
			Point intPoint = new Point((int)(point.X + 0.5f), (int)(point.Y + 0.5f));

			if(!m_Bounds.Contains(intPoint))
			{
				return false;
			}

			cell.X = m_ColWidths.GetIndexFromOffset(intPoint.X - m_Bounds.Left);
			cell.Y = m_RowHeights.GetIndexFromOffset(intPoint.Y - m_Bounds.Top);

			return true;
		}

		/// <summary>
		/// Sets the merge mode to expand the last cell of a range and builds fresh size collections
		/// from the static defaults. Data, counts and bounds are left untouched.
		/// </summary>
		public void Reset()
		{
			m_MergeCellsMeasureMode = MergeCellsAutoSize.ExpandLastCellInRange;
			m_MergedCellsCollection = new NMergedCellsCollection();
			m_ColWidths = new NRowColumnSizes(DefaultColWidth, DefaultAutoSizeColumns);
			m_RowHeights = new NRowColumnSizes(DefaultRowHeight, DefaultAutoSizeRows);

			m_bScaleGridLines = false;

			CreateRangeToStyleCollections();
		}

		public void ClearStoredRowColDimensions()
		{
			m_ColWidths.Clear();
			m_RowHeights.Clear();
		}

		#endregion
		
		#region ICloneable Members
		/// <summary>
		/// Deep copy made through NCloneHelper with the field selections shown.
		/// </summary>
		public object Clone()
		{
			NGrid result = (NGrid)NCloneHelper.DeepClone(this, NCloneFields.All, NCloneFields.AllButNonSerialized);
			return result;
		}
		#endregion

		#region INReferenceHolder Members

		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;
			NCloneHelper.UpdateReferences(this, provider);
		}
		
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void CreateNonSerializedObjects()
		{
			// The renderers are not serialized, so they are recreated here before the helper runs.
			CreateRangeToStyleCollections();

			NCloneHelper.CreateNonSerializedObjects(this);
		}
		
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		#endregion		

		#region INHtmlMapElement Members
        /// <summary>
        /// Follows the Render flow but writes only the registry, and pushes a transform only in the
        /// path where grid lines are scaled; the writer must also implement INTransoformableDevice,
        /// or the casts throw.
        /// </summary>
        public void WriteToHtmlMap(INHtmlMapWriter htmlMapWriter)
        {
            // Validate the bounds
            if (m_Bounds.Width == 0 || m_Bounds.Height == 0)
            {
                return;
            }

            Rectangle region = new Rectangle(0, 0, m_nCols, m_nRows);

            float fRealScaleY = m_RowHeights.m_fScale;
            float fRealScaleX = m_ColWidths.m_fScale;

            bool transformPushed = false;
            if (ShouldScaleGridLines(fRealScaleX, fRealScaleY))
            {
                // The matrix is disposed when the using block ends; the transform pushed on the
                // writer is popped after the registry has been written.
                using (Matrix tm = GetGridScaleReserseMatrix(fRealScaleX, fRealScaleY))
                {
                    m_RowHeights.m_fScale = 1.0f;
                    m_ColWidths.m_fScale = 1.0f;
                    ((INTransoformableDevice)htmlMapWriter).PushTransform();
                    ((INTransoformableDevice)htmlMapWriter).SetTransform(tm);
                    transformPushed = true;
                }
            }

            m_RangeToStyleRegistry.Rebuild(ref region);
            m_RangeToStyleRegistry.WriteToHtmlMap(htmlMapWriter);

            if (transformPushed)
            {
                ((INTransoformableDevice)htmlMapWriter).PopTransform();
            }

            m_RowHeights.m_fScale = fRealScaleY;
            m_ColWidths.m_fScale = fRealScaleX;
        }

		#endregion

		#region Implementation	
		/// <summary>
		/// Scans the merged ranges in order and reports the first one containing the cell. The
		/// master region is set only for a master cell, and a false result leaves both ref values
		/// as they were.
		/// </summary>
		protected bool GetMergedCellInfo(int row, int col, ref bool bMaster, ref Rectangle rcMasterRegion)
		{
			NRange range;
			for(int i = 0; i < m_MergedCellsCollection.Count; i++)
			{
				range = (NRange)m_MergedCellsCollection[i];
				if(range.Contains(row, col))
				{
					bMaster = range.IsMasterCell(row, col);
					if(bMaster)
					{
						rcMasterRegion = range.m_Rect;
					}

					return true;
				}
			}

			return false; // no cell merged to
		}

		/// <summary>
		/// Each renderer is created once and only cleared on later calls, so Reset keeps the same
		/// instances but empties their styles. The list is then refilled in a fixed order, ending
		/// with the registry, for SetRangeStyle and ClearStyles to walk.
		/// </summary>
		protected void CreateRangeToStyleCollections()
		{
            if (m_CellColors == null)
            {
                m_CellColors = new NBackgroundStyleRenderer(this);
            }
            else
            {
                m_CellColors.Clear();
            }

            if (m_FontStyles == null)
            {
                m_FontStyles = new NFontStyleRenderer(this);
            }
            else
            {
                m_FontStyles.Clear();
            }

            if (m_FontSizes == null)
            {
                m_FontSizes = new NFontSizeStyleRenderer(this);
            }
            else
            {
                m_FontSizes.Clear();
            }

            if (m_FontNames == null)
            {
                m_FontNames = new Nevron.Grid.NFontNameStyleRenderer(this);
            }
            else
            {
                m_FontNames.Clear();
            }

            if (m_CellAlignment == null)
            {
                m_CellAlignment = new NCellAlignmentStyleRenderer(this);
            }
            else
            {
                m_CellAlignment.Clear();
            }

            if (m_BorderStyles == null)
            {
                m_BorderStyles = new NBorderStyleRenderers(this);
            }
            else
            {
                m_BorderStyles.Clear();
            }

            if (m_CellControls == null)
            {
                m_CellControls = new NCellControlStyleRenderer(this);
            }
            else
            {
                m_CellControls.Clear();
            }

            if (m_RangeToStyleRegistry == null)
            {
                m_RangeToStyleRegistry = new NControlStyleRenderer(this);
            }
            else
            {
                m_RangeToStyleRegistry.Clear();
            }

            if (m_arrRangeToStyleCollections == null)
            {
                m_arrRangeToStyleCollections = new ArrayList();
            }
            else
            {

                m_arrRangeToStyleCollections.Clear();
            }
            m_arrRangeToStyleCollections.Add(m_CellColors);
            m_arrRangeToStyleCollections.Add(m_FontStyles);
            m_arrRangeToStyleCollections.Add(m_FontSizes);
            m_arrRangeToStyleCollections.Add(m_FontNames);
            m_arrRangeToStyleCollections.Add(m_CellAlignment);
            // The border renderers go into the list one by one, so SetRangeStyle matches each
            // one's attribute separately.
            m_arrRangeToStyleCollections.AddRange(m_BorderStyles.m_Renderers);
            m_arrRangeToStyleCollections.Add(m_CellControls);
            m_arrRangeToStyleCollections.Add(m_RangeToStyleRegistry);
        }  
		#endregion
		
		#region Rendering Implementation
		/// <summary>
		/// These two tests exclude each other, and at scale 1 both are false.
		/// </summary>
		internal bool ShouldReduceGridLines(float fScaleX, float fScaleY)
		{
			return m_bScaleGridLines &&
                ((fScaleX != 1.0f) || (fScaleY != 1.0f));
		}
		internal bool ShouldScaleGridLines(float fScaleX, float fScaleY)
		{
			return !m_bScaleGridLines &&
                ((fScaleX != 1.0f) || (fScaleY != 1.0f));
		}

		/// <summary>
		/// Scales about the bounds' top-left corner: at scale 2, a point 10 pixels right of the
		/// left edge moves to 20 pixels right of it, while the corner stays fixed.
		/// </summary>
		internal Matrix GetGridScaleReserseMatrix(float fScaleX, float fScaleY)
		{
			Matrix tempMatrix = new Matrix();
			tempMatrix.Translate(m_Bounds.Left, m_Bounds.Top);
			tempMatrix.Scale(fScaleX, fScaleY);
			tempMatrix.Translate(-m_Bounds.Left, -m_Bounds.Top);

			return tempMatrix;
		}
		internal Matrix GetGridScaleReserseMatrixAdvanced(float fScaleX, float fScaleY)
		{
			return null;
		}

		/// <summary>
		/// Backgrounds draw first, so fonts, alignment, borders and controls land on top of them;
		/// each renderer is rebuilt for the region just before it draws.
		/// </summary>
		internal void RenderStyleRanges(NGraphicsDevice device, ref Rectangle region)
		{
			m_CellColors.Rebuild(ref region);
			m_CellColors.Draw(device);

			m_FontStyles.Rebuild(ref region);
			m_FontStyles.Draw(device);

			m_FontSizes.Rebuild(ref region);
			m_FontSizes.Draw(device);

			m_FontNames.Rebuild(ref region);
			m_FontNames.Draw(device);

			m_CellAlignment.Rebuild(ref region);
			m_CellAlignment.Draw(device);

			m_BorderStyles.Rebuild(ref region);
			m_BorderStyles.Draw(device);

			m_CellControls.Rebuild(ref region);
			m_CellControls.Draw(device);
		}
		#endregion

		#region Fields

		/// <summary>
		/// Counts copied by the Data setter; every clamp and whole-grid region in this class uses
		/// them.
		/// </summary>
		internal int m_nRows;
		internal int m_nCols;
		internal BoundsMode m_BoundsMode;
		internal NMergedCellsCollection m_MergedCellsCollection;
		/// <summary>
		/// Any value other than None makes Measure widen its region and call MeasureMergeCells.
		/// </summary>
		internal MergeCellsAutoSize m_MergeCellsMeasureMode;
		internal NRowColumnSizes m_ColWidths;
		internal NRowColumnSizes m_RowHeights;
		internal bool m_bScaleGridLines;

		/// <summary>
		/// The renderers are not serialized; CreateNonSerializedObjects rebuilds them through
		/// CreateRangeToStyleCollections.
		/// </summary>
		[NonSerialized]
		internal NBackgroundStyleRenderer m_CellColors;
		[NonSerialized]
		internal NFontStyleRenderer m_FontStyles;
		[NonSerialized]
		internal NFontSizeStyleRenderer m_FontSizes;
		[NonSerialized]
		internal NFontNameStyleRenderer m_FontNames;
		[NonSerialized]
		internal NCellAlignmentStyleRenderer m_CellAlignment;
		[NonSerialized]
		internal NBorderStyleRenderers m_BorderStyles;
		[NonSerialized]
		internal NCellControlStyleRenderer m_CellControls;
		[NonSerialized]
		internal NControlStyleRenderer m_RangeToStyleRegistry;
		[NonSerialized]
		internal ArrayList m_arrRangeToStyleCollections;

		/// <summary>
		/// Set only by SetBounds; while its width or height is zero, Render and WriteToHtmlMap
		/// return without output.
		/// </summary>
		[NonSerialized]
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected Rectangle m_Bounds;

		[NonSerialized]
		[NReferenceField]
		protected INReferenceProvider m_Provider;

		[NonSerialized]
		[NReferenceField]
		internal INGridData m_Data;

		#endregion
    }
}
