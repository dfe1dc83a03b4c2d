using System;
using System.Globalization;
using System.Windows.Forms;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	[ToolboxItem(false)]
	public class NDataGridDateTimeColumnStyle : NDataGridTextControlColumnStyleBase
	{
		/// <summary>
		/// Builds the column with a hidden DateTimePicker as its editor. The display format string
		/// and the picker's format, custom pattern and up/down mode are chosen together from the
		/// requested format.
		/// </summary>
		public NDataGridDateTimeColumnStyle(DataGridDateTimeFormat format, string customFormat, CultureInfo ci)
		{
			FormatInfo = ci;
			
			// These defaults stay in effect for any format value that the switch does not list. In
			// that case the column's Format is also left unchanged.
			DateTimePickerFormat pickerFormat = DateTimePickerFormat.Long;
			string customPickerFormat = "";
			bool showUpDown = false;

			switch(format)
			{
				// With CustomDateTime, only the grid's display string comes from the caller. The
				// picker keeps the Long defaults.
				case DataGridDateTimeFormat.CustomDateTime:
					Format = customFormat;
					break;
				case DataGridDateTimeFormat.Date:
					Format = "d";
					pickerFormat = DateTimePickerFormat.Short;
					break;
				case DataGridDateTimeFormat.LongDate:
					Format = "D";
					pickerFormat = DateTimePickerFormat.Long;
					break;
				case DataGridDateTimeFormat.Time:
					Format = "T";
					customPickerFormat = "HH-mm-ss";
					pickerFormat = DateTimePickerFormat.Time;
					// Time and DateTime values are edited with a spin control rather than a
					// drop-down calendar.
					showUpDown = true;
					break;
				case DataGridDateTimeFormat.DateTime:
					Format = "F";
					pickerFormat = DateTimePickerFormat.Custom;
					customPickerFormat = "yyyy-MM-dd HH-mm-ss";
					showUpDown = true;
					break;
			}
			// The picker starts hidden and is shown only while a cell is being edited. Each value
			// change is reported through OnEditedObjectChanged.
			m_Control = new DateTimePicker();
			m_Control.Visible = false;
			((DateTimePicker)m_Control).Format = pickerFormat;
			((DateTimePicker)m_Control).CustomFormat = customPickerFormat;
			((DateTimePicker)m_Control).ShowUpDown = showUpDown;
			((DateTimePicker)m_Control).ValueChanged += new EventHandler(OnEditedObjectChanged);
		}
		public override object GetControlObject()
		{
			// The picker cannot show an empty date, so an empty cell left unchanged stays empty.
			if(m_OldObject == DBNull.Value && !m_bObjectChanged)
				return DBNull.Value;
			return ((DateTimePicker)m_Control).Value;
		}
		/// <summary>
		/// A boxed DateTime is shown; DBNull or any other value leaves the picker as it is.
		/// </summary>
		public override void SetControlObject(object obj)
		{
			if(obj is DateTime)
				((DateTimePicker)m_Control).Value = ((DateTime)obj);
		}

		#region Value Handling
		/// <summary>
		/// Writes to the data source as an OLE Automation date (double), not as a DateTime. A null
		/// or DBNull value is stored as DBNull. Any other value must be a DateTime, or the cast
		/// throws.
		/// </summary>
		protected override void SetColumnValueAtRow(CurrencyManager source, int rowNum, object value)
		{
			if(value == null || value == DBNull.Value)
			{
				base.SetColumnValueAtRow(source, rowNum, DBNull.Value);
				return;
			}
			DateTime dt = (DateTime)value;
			base.SetColumnValueAtRow(source, rowNum, dt.ToOADate());
		}
		/// <summary>
		/// Reads back the stored value. A null or DBNull becomes DBNull, and a DateTime is returned
		/// unchanged. A number is treated as an OLE date, e.g. 1.5 becomes 31 Dec 1899 12:00.
		/// </summary>
		protected override object GetColumnValueAtRow(CurrencyManager source, int rowNum)
		{
			object obj = base.GetColumnValueAtRow(source, rowNum);
			if(obj == null || obj == DBNull.Value)
				return DBNull.Value;

			if(obj is DateTime)
				return obj;

		
			// the object from the backEnd is an ole date - convert it to a DateTime
			DateTime time;
			try
			{
				double val;
				if(obj is Double)
					val = (double)obj;
				else
					val = ((IConvertible)obj).ToDouble((IFormatProvider)NumberFormatInfo.CurrentInfo);
				time = DateTime.FromOADate(val);

			}
			catch
			{
				// A value that cannot be converted, or that is outside the OLE date range, becomes
				// OLE date 0 (30 Dec 1899 00:00) instead of throwing.
				time = DateTime.FromOADate(0);
			}
			return time;
		}
		#endregion

		#region MinimumSize
        /// <summary>
        /// The row must fit the picker's preferred height plus the vertical margin above and below.
        /// </summary>
        protected override int GetMinimumHeight()
		{
			return ((DateTimePicker)m_Control).PreferredHeight + m_nYMargin * 2;
		}
		#endregion
	}
}
