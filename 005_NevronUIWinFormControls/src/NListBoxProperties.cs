namespace Nevron.UI.WinForm.Controls
{
	#region Imports

	using System;
	using System.ComponentModel;
	using System.ComponentModel.Design.Serialization;
	using System.Drawing.Design;
	using System.Windows.Forms;
	using System.Runtime.Serialization;

	#endregion

	#region NListBoxProperties

	/// <summary>
	/// The NListBoxProperties class defines the properties of the given NListBoxControl
	/// </summary>
	[ 
	Serializable(),
	TypeConverter(typeof(ExpandableObjectConverter))
	]
	public class NListBoxProperties : ISerializable, INImageListProvider
	{
		/// <summary> default constructor </summary>
		public NListBoxProperties()
		{
			this.InitDefaultValues();
		}
		/// <summary> This constructor takes a reference to the NlistBox from which you can copy its properties </summary>
		public NListBoxProperties(NListBox list)
			: this()
		{
			this.m_List = list;
			this.CopyValuesFromList(list);
		}

		#region Members' Finalize

		/// <summary> copy this class members from the given NListBoxProperties </summary>
		public void Copy(NListBoxProperties props)
		{
			NUISystem.CopyFields(props, this);
			// Pushes the copied values to the attached list. UpdateList does nothing when no list
			// is attached.
			NListBoxProperties.UpdateList(this.m_List, this);
		}
		/// <summary> applies the values of the given NListBoxProperties to the given NListBox </summary>
		public static void UpdateList(NListBox list, NListBoxProperties props)
		{
			if(list == null)
				return;

			// BeginUpdate and EndUpdate bracket the assignments so the list can defer redrawing
			// until all of them are applied. DefaultImageIndex is not pushed here.
			list.BeginUpdate();
			list.CheckBoxes = props.m_bCheckBoxes;
			list.CheckOnClick = props.m_bCheckOnClick;
			list.ColumnOnLeft = props.m_bColumnOnLeft;
			list.HorizontalScrollbar = props.m_bHScrollbar;
			list.MultiColumn = props.m_bMultiColumn;
			list.ScrollAlwaysVisible = props.m_bScrollAlwaysVisible;
			list.Sorted = props.m_bSorted;
			list.ColumnWidth = props.m_nColumnWidth;
			list.HorizontalExtent = props.m_nHorizontalExtent;
			list.ItemHeight = props.m_nItemHeight;
			list.CheckStyle = props.m_CheckStyle;
			list.EndUpdate();
		}

		#endregion

		#region Init Default Values

		/// <summary>
		/// These values match the DefaultValue attributes on the properties. Keeping them in step
		/// lets the designer recognise defaults and skip serializing them.
		/// </summary>
		internal void InitDefaultValues()
		{
			// -1 means no default image is applied to items.
			this.m_nDefaultImageIndex = -1;
			this.m_CheckStyle = CheckStyle.Standard;
			this.m_bCheckBoxes = false;
			this.m_bCheckOnClick = false;
			this.m_bColumnOnLeft = true;
			this.m_bHScrollbar = false;
			this.m_bMultiColumn = false;
			this.m_bScrollAlwaysVisible = false;
			this.m_bSorted = false;
			this.m_nColumnWidth = 0;
			this.m_nHorizontalExtent = 0;
			// Matches DefaultValue(20) on ItemHeight.
			this.m_nItemHeight = 20;
		}

		/// <summary> copies the values from the NListBox so display ones in the grid</summary>
		protected internal virtual void CopyValuesFromList(NListBox list)
		{
			if(list == null)
				return;

			this.m_bCheckBoxes = list.CheckBoxes;
			this.m_bCheckOnClick = list.CheckOnClick;
			this.m_bColumnOnLeft = list.ColumnOnLeft;
			this.m_bHScrollbar = list.HorizontalScrollbar;
			this.m_bMultiColumn = list.MultiColumn;
			this.m_bScrollAlwaysVisible = list.ScrollAlwaysVisible;
			this.m_bSorted = list.Sorted;
			this.m_nColumnWidth = list.ColumnWidth;
			this.m_nHorizontalExtent = list.HorizontalExtent;
			this.m_nItemHeight = list.ItemHeight;
		}

		#endregion
		#region ToString
		/// <summary>
		/// Converts the object to its string representation
		/// </summary>
		/// <returns>The string representatino of the object</returns>
		public override string ToString()
		{
			// The ExpandableObjectConverter shows this text as the collapsed value in the property
			// grid.
			return "NListBox Properties";
		}
		#endregion
		#region Properties

		/// <summary> gets or sets the display style of the checkboxes (alike to other Nevron controls, if checkboxes are on) </summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets the style of checkboxes (if such are specified)."),
		DefaultValue(CheckStyle.Standard)
		]
		public CheckStyle CheckStyle
		{
			get
			{
				return this.m_CheckStyle;
			}
			set
			{
				// Returning early on an unchanged value avoids a needless repaint. With no list
				// attached, the value is only cached.
				if(this.m_CheckStyle == value)
					return;

				this.m_CheckStyle = value;

				if(this.m_List == null)
					return;

				this.m_List.m_CheckStyle = value;

				// Repaints only when checkboxes are shown, since the style is otherwise not
				// visible.
				if(this.m_List.m_bCheckBoxes)
					this.m_List.Invalidate(true);
			}
		}
		/// <summary> gets or sets if checkboxes will be displayed on the left side of the items, on nativeList control</summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets a value indicating whether the NListBox will act as a CheckListBox."),
		DefaultValue(false)
		]
		public bool CheckBoxes
		{
			get
			{
				return this.m_List.m_bCheckBoxes;
			}
			set
			{				
				// Goes through the list's CheckBoxes property, while CheckOnClick below writes the
				// list field directly.
				this.m_List.CheckBoxes = value;
				this.m_bCheckBoxes = value;
			}
		}
		/// <summary> gets or sets if checkboxes will change status on left mouse button click, on nativeList control</summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets a value indicating whether an item checked state will change on a left mouse button click."),
		DefaultValue(false)
		]
		public bool CheckOnClick
		{
			get
			{
				return this.m_List.m_bCheckOnClick;
			}
			set
			{
				this.m_List.m_bCheckOnClick = value;
				this.m_bCheckOnClick = value;
			}
		}
		/// <summary> gets or sets the height of items, on nativeList control</summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets the height of an item in the NListBox."),
		DefaultValue(20)
		]
		public int ItemHeight
		{
			get
			{
				return this.m_List.ItemHeight;
			}
			set
			{
				this.m_List.ItemHeight = value;
				// Stores the height the list reports back rather than the requested value, so the
				// cached field matches whatever the list actually keeps.
				this.m_nItemHeight = this.m_List.ItemHeight;
			}
		}
		/// <summary> gets or sets if nativeList control will be multicolumn</summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets a value indicating whether the NListBox supports multiple columns."),
		DefaultValue(false)
		]
		public bool MultiColumn
		{
			get
			{
				return this.m_List.MultiColumn;
			}
			set
			{
				this.m_List.MultiColumn = value;
				this.m_bMultiColumn = value;
			}
		}
		/// <summary> gets or sets if nativeList control will present a horizontal scrollbar</summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets a value indicating whether a horizontal scrollbar is displayed in the NListBox control."),
		DefaultValue(false)
		]
		public bool HorizontalScrollbar
		{
			get
			{
				return this.m_List.HorizontalScrollbar;
			}
			set
			{
				this.m_List.HorizontalScrollbar = value;
				this.m_bHScrollbar = value;
			}
		}
		/// <summary> gets or sets the maximum scrolling width of the horizontal scrollbar on nativeList control</summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets the width by which the horizontal scrollbar of a NListBox can scroll."),
		DefaultValue(0)
		]
		public int HorizontalExtent
		{
			get
			{
				return this.m_List.HorizontalExtent;
			}
			set
			{
				this.m_List.HorizontalExtent = value;
				this.m_nHorizontalExtent = value;
			}
		}
		/// <summary> gets or sets if nativeList control's scrollbar will be always visible</summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets a value indicating whether the vertical scrollbar of a NListBox is shown at all times."),
		DefaultValue(false)
		]
		public bool ScrollAlwaysVisible
		{
			get
			{
				return this.m_List.ScrollAlwaysVisible;
			}
			set
			{
				this.m_List.ScrollAlwaysVisible = value;
				this.m_bScrollAlwaysVisible = value;
			}
		}
		/// <summary> gets or sets the width of the columns, if multicolumn list </summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets the width of the column in a multicolumn NListBox."),
		DefaultValue(0)
		]
		public int ColumnWidth
		{
			get
			{
				return this.m_List.ColumnWidth;
			}
			set
			{
				this.m_List.ColumnWidth = value;
				this.m_nColumnWidth = value;
			}
		}
		/// <summary> gets or sets if column on the left side be displayed </summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets a value whether the NListBox will have column on its left side for displaying images."),
		DefaultValue(true)
		]
		public bool ColumnOnLeft
		{
			get
			{
				return this.m_List.m_bColumnOnLeft;
			}
			set
			{
				this.m_List.m_bColumnOnLeft = value;			
				this.m_bColumnOnLeft = value;
				// The left column changes how every item is drawn, so the list and its children
				// are repainted.
				this.m_List.Invalidate(true);
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether the items in the listbox will be sorted alphabetically.
		/// </summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets a value indicating whether the items in the listbox will be sorted alphabetically."),
		DefaultValue(false)
		]
		public bool Sorted
		{
			get
			{
				return this.m_List.Sorted;
			}
			set
			{
				// Compares against the list's state, not the cached field, so an unchanged value
				// causes no re-sort.
				if(this.m_List.Sorted == value)
					return;

				this.m_List.Sorted = value;

				this.m_bSorted = value;
			}
		}

		/// <summary> gets the checked items</summary>
		[ 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false)
		]
		public object[] CheckedItems
		{
			get
			{
				// Returned straight from the list. It is hidden from designer serialization
				// because it reflects runtime state.
				return this.m_List.CheckedItems;
			}
		}
		/// <summary> gets or sets the default image index to be applied on the items </summary>
		[
		Category("Nevron.ListProperties"),
		Description("Gets or sets the default image index to be applied on the items(if their own is not specified)"),
		DefaultValue(-1),
		Editor(typeof(NImageIndexEditor), typeof(UITypeEditor))
		]
		public int DefaultImageIndex
		{
			get
			{
				return this.m_nDefaultImageIndex;
			}
			set
			{
				if(this.m_nDefaultImageIndex == value)
					return;

				this.m_nDefaultImageIndex = value;

				if(this.m_List == null)
					return;

				// Writes the list field directly and repaints, because items without their own
				// image use this index.
				this.m_List.m_nDefaultImageIndex = value;
				this.m_List.Invalidate(true);
			}
		}
		#endregion

		#region	Serialization

		/// <summary>
		/// method for serializing the object attributes
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("columnOnLeft", this.m_bColumnOnLeft);
			info.AddValue("checkBoxes", this.m_bCheckBoxes);
			info.AddValue("checkStyle", (int)this.m_CheckStyle);
			info.AddValue("defaultImageIndex", this.m_nDefaultImageIndex);
			info.AddValue("checkOnClick", this.m_bCheckOnClick);
			info.AddValue("multiColumn", this.m_bMultiColumn);
			info.AddValue("hScrollBar", this.m_bHScrollbar);
			info.AddValue("scrollAlwaysVisible", this.m_bScrollAlwaysVisible);
			info.AddValue("sorted", this.m_bSorted);
			info.AddValue("horzExtent", this.m_nHorizontalExtent);
			info.AddValue("itemHeight", this.m_nItemHeight);
			info.AddValue("columnWidth", this.m_nColumnWidth);
		}
		/// <summary> constructor that deserializes object</summary>
		protected NListBoxProperties(SerializationInfo info, StreamingContext context)
		{
			// This constructor does not chain to this(), so each field comes only from its
			// initializer or from the stream. m_List is not serialized and stays null, so setters
			// that need the list only work once a list is attached. Every key read here must match
			// a key written in GetObjectData, or deserialization throws.
			this.m_CheckStyle = (CheckStyle)info.GetInt32("checkStyle");
			this.m_bCheckBoxes = info.GetBoolean("checkBoxes");
			this.m_bCheckOnClick = info.GetBoolean("checkOnClick");
			this.m_bColumnOnLeft = info.GetBoolean("columnOnLeft");
			this.m_bMultiColumn = info.GetBoolean("multiColumn");
			this.m_bHScrollbar = info.GetBoolean("hScrollBar");
			this.m_bScrollAlwaysVisible	= info.GetBoolean("scrollAlwaysVisible");
			this.m_bSorted = info.GetBoolean("sorted");
			this.m_nDefaultImageIndex = info.GetInt32("defaultImageIndex");
			this.m_nHorizontalExtent = info.GetInt32("horzExtent");
			this.m_nItemHeight = info.GetInt32("itemHeight");
			this.m_nColumnWidth = info.GetInt32("columnWidth");
		}
		#endregion
		#region Data
		/// <summary> reference to the delegated NativeList control </summary>
		[NonSerialized]
		internal NListBox m_List = null;
		/// <summary>
		/// These initializers repeat InitDefaultValues, so a new instance holds the defaults before
		/// either constructor body runs.
		/// </summary>
		internal CheckStyle m_CheckStyle = CheckStyle.Standard;
		internal bool m_bCheckBoxes = false;
		internal bool m_bCheckOnClick = false;
		internal int m_nColumnWidth = 0;
		internal int m_nDefaultImageIndex = -1;
		internal int m_nHorizontalExtent = 0;
		internal int m_nItemHeight = 20;
		internal bool m_bHScrollbar = false;
		internal bool m_bMultiColumn = false;
		internal bool m_bScrollAlwaysVisible = false;
		internal bool m_bColumnOnLeft = true;
		internal bool m_bSorted = false;
		#endregion

		#region INImageListProvider Members

		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never)
		]
		public System.Windows.Forms.ImageList ImageList
		{
			get
			{
				if(this.m_List == null)
					return null;
					
				return this.m_List.m_ImageList;
			}
			set
			{
				// Assignments have no effect, and the image list always comes from the attached
				// list.
				;
			}
		}

		#endregion
	}

	#endregion
}
