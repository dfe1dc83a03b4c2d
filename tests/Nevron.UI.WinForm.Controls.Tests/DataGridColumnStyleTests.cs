/*
 * Checks that a date column of a DataGrid reads a stored OLE Automation date number back as a
 * DateTime and an empty cell as DBNull. It also checks that opening the empty cell for editing and
 * then leaving it, first abandoned and then committed, keeps it DBNull. A nested subclass exposes
 * the column style's protected read, edit, commit and abort members, and the test drives them
 * against the CurrencyManager of the bound grid.
 */
using System;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	[Collection("UI")]
	public class DataGridColumnStyleTests
	{
		/// <summary>
		/// Takes the shared fixture of the "UI" collection; the body does nothing with it.
		/// </summary>
		public DataGridColumnStyleTests(EvaluationScreen screen)
		{
		}

		/// <summary>
		/// A date column whose reading and editing the test drives.
		/// </summary>
		class DateColumn : NDataGridDateTimeColumnStyle
		{
			public DateColumn() : base(DataGridDateTimeFormat.Date, null, CultureInfo.InvariantCulture)
			{
			}

			public object ValueAt(CurrencyManager source, int row)
			{
				return GetColumnValueAtRow(source, row);
			}

			public void EditAndLeave(CurrencyManager source, int row, bool commit)
			{
				// The arguments are the row's bounds, readOnly false, no display text and
				// cellIsVisible false.
				Edit(source, row, new Rectangle(0, 0, 100, 20), false, null, false);
				// A true commit writes the edit back through Commit; otherwise Abort drops it for
				// that row.
				if (commit)
					Commit(source, row);
				else
					Abort(row);
			}
		}

		[Fact]
		public void DateColumnReadsAndEditsAnEmptyDateAsNull()
		{
			DataTable table = new DataTable("Visits");
			// The column is typed object so that it can hold both DBNull and a plain double.
			table.Columns.Add("When", typeof(object));
			table.Rows.Add(DBNull.Value);
			// ToOADate stores a double, which the column must turn back into the DateTime asserted
			// below.
			table.Rows.Add(new DateTime(2020, 5, 17).ToOADate());

			DateColumn column = new DateColumn();
			column.MappingName = "When";
			DataGridTableStyle style = new DataGridTableStyle();
			style.MappingName = "Visits";
			style.GridColumnStyles.Add(column);
			using (Form form = new Form())
			{
				DataGrid grid = new DataGrid();
				grid.TableStyles.Add(style);
				form.Controls.Add(grid);
				grid.DataSource = table;
				// The manager comes from the form's binding context, so the grid must already be
				// on the form and bound.
				CurrencyManager source = (CurrencyManager)form.BindingContext[table];

				Assert.Equal(new DateTime(2020, 5, 17), column.ValueAt(source, 1));
				Assert.Equal(DBNull.Value, column.ValueAt(source, 0));

				// opening the empty cell and leaving it unchanged, abandoned or committed, leaves it empty
				column.EditAndLeave(source, 0, false);
				// The same cell is opened a second time, and this time the edit is committed.
				column.EditAndLeave(source, 0, true);
				Assert.Equal(DBNull.Value, table.Rows[0][0]);
			}
		}
	}
}
