using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;


namespace Nevron.UI.WinForm.Controls
{
	#region NDataGridTextControlColumnStyleBase	
	/// <summary>
	/// The class is the base class for the control based "in-cell" edityable data grid columns' style
	/// </summary>
	[ToolboxItem(false)]
	public class NDataGridTextControlColumnStyleBase : DataGridTextBoxColumn
	{		
		#region Fields
		protected object m_OldObject;
		protected bool m_bIsEditing;
		protected int m_nEditingRow;
		protected bool m_bObjectChanged;
		protected bool m_bInternalObjectChange;
		protected Control m_Control;
		protected int m_nXMargin = 1;
		protected int m_nYMargin = 1;
		private bool m_bEditReadOnly;
		#endregion
		
		#region Construction
		/// <summary>
		/// Another class constructor
		/// </summary>
		public NDataGridTextControlColumnStyleBase()
		{				
		}   
		#endregion

		#region Events				
		public void OnEditedObjectChanged(object sender, System.EventArgs args)
		{			
			// Changes made by SetControlObject during Edit are flagged as internal. Only other
			// changes mark the value changed and tell the grid that editing started.
			if (!m_bInternalObjectChange)
			{				
				m_bObjectChanged = true;
				ColumnStartedEditing(m_Control);
			}
		}
		#endregion
			
		#region Methods

		#region OverridableMethods
		/// <summary>
		/// Gets the edited control value
		/// </summary>
		/// <returns>Value edited by the underlying control</returns>
		public virtual object GetControlObject()
		{
			return null;
		}
		/// <summary>
		/// Sets the edited control value
		/// </summary>
		/// <returns>New value for the underlying control</returns>
		public virtual void SetControlObject(object obj)
		{}		
		#endregion OverridableMethods
		protected override void Abort(int RowNum)
		{						
			RollBack();
			EndEditSession();
		}

		protected override bool Commit(CurrencyManager DataSource, int RowNum)
		{	
			// Committing a row that is not being edited succeeds without touching the data.
			if (!m_bIsEditing || m_nEditingRow != RowNum)				
				return true;

			try
			{
				// Get the value from the control object
				object newVal = GetControlObject();				
				if (!m_bEditReadOnly)
					SetColumnValueAtRow(DataSource, RowNum, newVal);
			} 
			catch 
			{
				// If reading or storing the value throws, the control reverts to the saved value,
				// the session stays open, and the grid is told the commit failed.
				RollBack();
				return false;
			}
			EndEditSession();
			return true;
		}

		protected override void ConcedeFocus()
		{			
			m_Control.Visible = false;
		}

		protected override void Edit(	System.Windows.Forms.CurrencyManager Source, 
										int Rownum,
										System.Drawing.Rectangle Bounds, 
										bool ReadOnly, 
										string InstantText, 
										bool CellIsVisible)
		{			
			// Starting an edit while another is open commits the previous row first.
			if (m_bIsEditing)
				Commit(Source, m_nEditingRow);

			// A read-only cell is shown but cannot be changed or written back.
			m_bEditReadOnly = ReadOnly;
			m_Control.Enabled = !ReadOnly;

			// Get the edit value
			object val = GetColumnValueAtRow(Source, Rownum);			
			// Save it so that we can roll back if the end user chooses to abort
			// the edit after that.
			m_OldObject = val;

			// Save the bounds
			Rectangle bCell = Bounds;
			// For an invisible cell the control stays hidden at the raw cell bounds.
			if (CellIsVisible)
			{
				// Position the control in the cell
				Bounds.Offset(m_nXMargin,m_nYMargin);     
				// The control is inset by the margins on each side. Example: a 100 by 20 cell at
				// (10, 5) with margins of 1 gives a 98 by 18 control at (11, 6).
				Bounds.Width -= m_nXMargin * 2;
				Bounds.Height -= m_nYMargin * 2;
				m_Control.Bounds = Bounds;
				// Show the control
				m_Control.Visible = true;						
			}
			else
			{				
				m_Control.Bounds = bCell;
				m_Control.Visible = false;
			}
					
			// Update the control with the object's value.
			m_bInternalObjectChange = true;						
			SetControlObject(val);			
			
			// Focus is taken while the internal-change flag is still set, so changes raised here
			// are not reported to the grid.
			m_Control.Focus();						
			m_bInternalObjectChange = false;
			if (m_Control.Visible)
			{
				// Invalidate original cell bounds to make sure control borders are painted correctly
				this.DataGridTableStyle.DataGrid.Invalidate(bCell);			
				m_Control.Refresh();
			}
			m_bIsEditing = true;
			m_nEditingRow = Rownum;
		}

		protected override int GetMinimumHeight()
		{			
			return 10;
		}
		
		protected override int GetPreferredHeight(System.Drawing.Graphics g, object Value)
		{			
			return 10;
		}

		protected override System.Drawing.Size GetPreferredSize(System.Drawing.Graphics g, object Value)
		{			
			Size sz = new System.Drawing.Size(10, 10);
			return sz;
		}

		/// <summary>
		/// Adds or removes the edit control from the DataGrid
		/// </summary>
		/// <param name="Value"></param>
		protected override void SetDataGridInColumn(DataGrid Value)
		{			
			base.SetDataGridInColumn(Value);			
			// The one edit control moves to the new grid after leaving the old one; a null grid
			// only detaches it.
			if (m_Control.Parent != Value && m_Control.Parent != null)
				m_Control.Parent.Controls.Remove(m_Control);

			if (Value != null)
				Value.Controls.Add(m_Control);
		}

		/// <summary>
		/// Gets the width of the line that separates columns in pixels.
		/// This value contains the width of the line in the String picture.
		/// </summary>
		private int GridLine	
		{
			get
			{			
				if (this.DataGridTableStyle.GridLineStyle==DataGridLineStyle.Solid)
					return 1;
				else
					return 0;
			}
		}	
		
		/// <summary>
		/// Ends the edit session for the edit control.
		/// </summary>                                    
		public void EndEditSession()
		{						
			if (m_Control.Focused)	
				this.DataGridTableStyle.DataGrid.Focus();

			m_Control.Visible = false;
			m_bIsEditing = false;
			m_bObjectChanged = false;
			this.Invalidate();
		}

		/// <summary>
		/// Rolls back the edited value to the one before the current edit session
		/// </summary>     
		private void RollBack()
		{				
			SetControlObject(m_OldObject);	
			m_bObjectChanged = false;
		}
		#endregion	
	}
	#endregion
}
