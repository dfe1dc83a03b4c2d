/*
 * Captures a docking toolbar's layout so it can be saved and rebuilt. NDockingToolbarData copies
 * position, dock, row, text, image list index and serializable commands out of the toolbar in
 * SaveData, and writes them back in LoadData. CreateObject first creates a toolbar of the saved
 * type. Tb_Dock remembers where a toolbar was docked so Restore can return it to that row, and
 * Tb_TbBounds remembers a floating toolbar's window bounds. Tb_NDockingToolbarHolder is command
 * data whose nested command save and load do nothing.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.ComponentModel.Design;

namespace Nevron.UI.WinForm.Controls
{
	#region NDockingToolbarData
	[Serializable]
	public class NDockingToolbarData : NCommandBarsData
	{
		#region Fields
		/// <summary>
		/// The toolbar being saved or restored. It is not serialized, so CreateObject or the
		/// Toolbar property must supply it before LoadData does anything.
		/// </summary>
		[NonSerialized] internal NDockingToolbar		m_Tb;

		internal Point		m_FloatingPosition;
		internal string	m_sText;
		internal int			m_RowIndex;
		internal int			m_ColIndex;
		internal int			m_Index;
		internal int			m_ImageList;
		internal bool			m_bThreeDBorder;
		internal bool			m_bVisible;
		internal DockStyle	m_DockStyle;
		internal Rectangle	m_FloatingTbBounds;
		internal ArrayList	m_CommandData;
		internal Tb_Dock		m_DockData;
		#endregion

		#region Construction
		public NDockingToolbarData() 
		{
			m_CommandData = new ArrayList();
		}
		#endregion

		#region Public Methods
		public override void SaveData()
		{
			// Nothing is saved unless there is both a toolbar and an owner.
			if(m_Tb == null || this.m_Owner == null) 
				return;

			// The runtime type is kept so CreateObject can recreate the same toolbar class.
			m_Type = m_Tb.GetType();

			this.m_FloatingPosition = m_Tb.DefaultLocation;
			this.m_RowIndex = m_Tb.RowIndex;
			this.m_ColIndex = m_Tb.m_nPrefferedRowIndex;
			this.m_DockStyle = m_Tb.m_DockStyle;
			this.m_bThreeDBorder = m_Tb.m_bThreeDBorder;
			this.m_bVisible = !m_Tb.m_bHidden;
			this.m_sText = m_Tb.Text;
			// A floating toolbar keeps its Tb_Dock store for a later redock; a docked one records
			// its position within its row's bars.
			if(this.m_DockStyle == DockStyle.None) 
				m_DockData = m_Tb.m_DockStore;
			else 
				this.m_Index = m_Tb.m_Row.m_Bars.IndexOf(m_Tb);

			// The image list is stored as an index resolved against the owner, and LoadData turns
			// it back into an object.
			this.m_ImageList = NCommandBarsState.ImageListIndex(m_Owner, m_Tb.m_ImageList);
			SaveCommandsData();
			if(m_Tb.m_DockStyle != DockStyle.None)
				return;
			
			// If the toolbar is floating save its bounds
			if(m_Tb.Parent != null)
				this.m_FloatingTbBounds = ((FloatingForm)m_Tb.Parent).DesktopBounds;
		}

		/// <summary>
		/// The toolbar goes back to its saved dock (a floating one to its saved bounds), row and
		/// place in the row, with its saved text, commands and visibility.
		/// </summary>
		public override void LoadData()
		{
			if(m_Tb == null || m_Owner == null) 
				return;

			m_Tb.DefaultLocation = m_FloatingPosition;
			m_Tb.m_nPrefferedRowIndex = m_RowIndex;
			m_Tb.m_ImageList = NCommandBarsState.ImageListObject(m_Owner, m_ImageList);
			m_Tb.m_bThreeDBorder = m_bThreeDBorder;
			// The saved commands replace the toolbar's serializable ones.
			LoadCommandsData();
			m_Tb.Text = m_sText;

			// If the toolbar is floating load its bounds
			if(m_DockStyle != DockStyle.None)
			{
				PlaceToolbar();
				return;
			}

			// A floating toolbar's row store is marked floating and given the saved window bounds
			// before the toolbar is placed.
			m_Tb.m_RowStore.m_bFloating = true;
			m_Tb.m_RowStore.m_ToolbarBounds = m_FloatingTbBounds;
			PlaceToolbar();
		}

		/// <summary>
		/// Puts the toolbar in its saved dock (a floating one at its floating bounds), row and
		/// place in the row, and gives it its saved visibility.
		/// </summary>
		private void PlaceToolbar()
		{
			m_Tb.Dock = m_DockStyle;
			m_Tb.RowIndex = m_RowIndex;
			// m_Row is checked only after Dock and RowIndex are assigned; when it is null, no row
			// insert or row update takes place.
			if(m_Tb.m_Row != null)
			{
				m_Tb.m_Row.InsertToolbar(m_Tb, m_Index);
				m_Tb.m_Row.Parent.UpdateRows(true);
			}
			m_Tb.Visible = m_bVisible;
		}

		public override object CreateObject()
		{
			if(m_Type == null) 
				return null; 

			// The true argument lets Activator use a non-public parameterless constructor;
			// LoadData then fills the new toolbar.
			m_Tb = (NDockingToolbar)Activator.CreateInstance(m_Type, true);
			LoadData();
			return m_Tb;
		}
		#endregion

		#region Protected Methods
		/// <summary>
		/// Commands with m_bAllowSerialize false and the toolbar's own system commands (pendant,
		/// close) are dropped, so a restored toolbar may hold fewer commands than the saved one.
		/// </summary>
		protected virtual void SaveCommandsData()
		{
			m_CommandData.Clear();
			int iCount = m_Tb.m_Commands.Count;
			for(int i = 0; i < iCount; i++)
			{
				NCommand com = m_Tb.m_Commands[i];
				if(com.m_bAllowSerialize && !com.m_bSystemCommand)
				{
					NCommandData comData = (NCommandData)com.GetSerializationData();
					comData.Manager = this.m_Owner;
					comData.SaveData();
					m_CommandData.Add(comData);
				}
			}
		}

		protected virtual void LoadCommandsData()
		{
			// Walks backward so that removing an item does not skip the next one. System and
			// non-serializable commands stay, and the restored commands are appended after them in
			// saved order.
			for(int i = m_Tb.m_Commands.Count - 1; i >= 0; i--)
			{
				NCommand com = m_Tb.m_Commands[i];
				if(com.m_bAllowSerialize && !com.m_bSystemCommand)
					m_Tb.m_Commands.Remove(com);
			}

			int iCount = m_CommandData.Count;
			for(int i = 0; i < iCount; i++)
			{
				NCommandData comData = (NCommandData)m_CommandData[i];
				// Each data item gets the owner before creating its command, as in
				// SaveCommandsData.
				comData.Manager = this.m_Owner;
				m_Tb.m_Commands.Add((NCommand)comData.CreateObject());
			}
		}
		#endregion

		#region Properties
		public NDockingToolbar Toolbar {get {return m_Tb;} set {m_Tb = value;}}
		#endregion
	}

	#endregion
	
	#region Tb_NDockingToolbarHolder
	[Serializable]
	internal class Tb_NDockingToolbarHolder : NCommandData 
	{
		internal Tb_NDockingToolbarHolder()
		{
		}

		#region Overrides
		/// <summary>
		/// Nested commands are neither saved nor loaded for this holder.
		/// </summary>
		protected override void SaveNestedCommandsData()
		{}

		protected override void LoadNestedCommandsData()
		{}
		#endregion
	}
	#endregion

	#region Tb_Dock
	[Serializable]
	internal class Tb_Dock 
	{
		#region Fields
		[NonSerialized] internal NDockingToolbar m_Tb;
		[NonSerialized] internal NToolbarDockRow			m_Row;
		/// <summary>
		/// Set to true only by Save. Because it is not serialized, a deserialized store reads
		/// false.
		/// </summary>
		[NonSerialized] internal bool		m_bValid;

		internal bool		m_bFixedLayout;
		internal bool		m_bShowBorder;
		internal bool		m_bThreeDBorder;
		internal int		m_Index;
		internal int		m_RowIndex;
		internal DockStyle  m_DockStyle;
		internal Rectangle	m_Bounds;
		#endregion

		#region Constructors
		internal Tb_Dock(NDockingToolbar tb)
		{
			m_Tb = tb;
		}
		#endregion

		#region Methods
		internal void Save()
		{
			m_Row = m_Tb.m_Row;
			
			if(m_Row != null)
			{
				m_Index = m_Row.m_Bars.IndexOf(m_Tb);
				m_RowIndex = m_Row.Parent.m_Rows.IndexOf(m_Row);
			}
			else
			{
				// -1 marks a toolbar that had no row; Restore clamps it to 0.
				m_Index = -1;
				m_RowIndex = -1;
			}

			m_Bounds = m_Tb.Bounds;
			m_DockStyle = m_Tb.m_DockStyle;
			// A floating toolbar is recorded as docked at the top, so restoring always docks it.
			if(m_DockStyle ==DockStyle.None)
				m_DockStyle = DockStyle.Top;

			m_bFixedLayout = m_Tb.m_bFixedLayout;
			m_bShowBorder = m_Tb.m_bHasBorder;
			m_bThreeDBorder = m_Tb.m_bThreeDBorder;
			m_bValid = true;
		}
		
		internal void Restore(bool restoreRow)
		{
			m_Tb.m_bFixedLayout = m_bFixedLayout;
			m_Tb.m_bThreeDBorder = m_bThreeDBorder;

			// With restoreRow false, only the fixed-layout and 3D-border flags come back.
			if(restoreRow == false)
				return;
			
			if(m_Row == null)
			{
				// A missing row is replaced by a new row in the top dock.
				m_Row = new NToolbarDockRow(m_Tb.m_Manager.GetDock(DockStyle.Top));
				m_Row.Parent.AddRow(m_Row);
			}

			NToolbarDock td = m_Row.Parent;
			m_Tb.m_DockStyle = td.Dock;
			// A row no longer in its dock is reinserted at the saved index, clamped to the row
			// count; e.g. a saved 5 with 2 rows gives 2, and -1 gives 0.
			if(td.m_Rows.Contains(m_Row) == false)
			{
				m_RowIndex = Math.Min(td.m_Rows.Count, m_RowIndex);
				m_RowIndex = Math.Max(m_RowIndex, 0);
				td.AddRow(m_Row, m_RowIndex);
			}
			// The position within the row is clamped to 0 through the bar count in the same way.
			m_Index = Math.Min(m_Index, m_Row.m_Bars.Count);
			m_Index = Math.Max(m_Index, 0);

			m_Tb.m_Manager.m_arrToolbars.AddToRow(td, m_Tb, m_Row, false);
			m_Row.InsertToolbar(m_Tb, m_Index);
			m_Tb.SetSize();         
			Point pt = m_Bounds.Location;

			// The saved location passes through the row's drop-point logic for the dock's
			// orientation before it becomes the default location.
			if(td.IsHorizontal)
				m_Row.GetDropPoint(m_Tb, ref pt);
			else
				m_Row.vGetDropPoints(m_Tb, ref pt);
			m_Tb.DefaultLocation = pt;
			
			td.UpdateRows(false);
		}
		#endregion
	}
	#endregion

	#region TbBounds
	/// <summary>
	/// Snapshot of a floating toolbar's window bounds, size, and border and layout flags.
	/// </summary>
	internal class Tb_TbBounds 
	{
		#region Fields
		[NonSerialized] internal NToolbar m_Tb;
		internal bool		m_bFloating;
		internal bool		m_bFixedLayout;
		internal bool		m_bThreeDBorder;
		internal bool		m_bShowBorder;
		internal Rectangle	m_ToolbarBounds;
		internal Size		m_Size;
		#endregion
	
		#region Constructors
		internal Tb_TbBounds(NToolbar tb)
		{
			m_Tb = tb;
		}
		#endregion
	
		#region Methods
		/// <summary>
		/// The parent must be an FloatingForm; the cast throws otherwise.
		/// </summary>
		internal void Save()
		{
			m_ToolbarBounds = ((FloatingForm)m_Tb.Parent).DesktopBounds;
			m_Size          = m_Tb.Size;
			m_bFixedLayout  = m_Tb.m_bFixedLayout;
			m_bThreeDBorder = m_Tb.m_bThreeDBorder;
			m_bShowBorder   = m_Tb.m_bHasBorder;
			m_bFloating     = true;
		}
		#endregion
	}
	#endregion
}
