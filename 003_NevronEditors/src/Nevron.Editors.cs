/*
 * Edits a working copy of a list of cloneable objects. On load, the form clones m_CollectionIn
 * into a list from CreateCollection, lists each item in a ListView, and shows the selected item in
 * an editor. That editor is a user control supplied by the item, or else a PropertyGrid. Add,
 * Delete and custom toolbar buttons change only the working copy, and OK clones it again into
 * m_CollectionOut. Subclasses supply the list type, item names, images and new items through the
 * virtual methods. The remaining enums and interfaces are small editor helpers.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Nevron.UI.WinForm.Controls;
using Nevron.Utility;
namespace Nevron.Editors
{
	[ToolboxItem(false)]
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NCollectionForm : Form
	{
		/// <summary>
		/// Read and cloned by UpdateFromInCollection; the form edits the clones, not these items.
		/// </summary>
		public ArrayList m_CollectionIn;
		/// <summary>
		/// Filled with clones of the working copy when OK is clicked; stays null until then.
		/// </summary>
		public ArrayList m_CollectionOut;
		/// <summary>
		/// Working copy that the toolbar and the object editor change.
		/// </summary>
		public ArrayList m_Collection;
		/// <summary>
		/// When set, used in place of m_CollectionIn's reference provider to rebind references in
		/// the working copy.
		/// </summary>
		public INReferenceProvider m_ExplicitParent;
		/// <summary>
		/// Index of the item in the editor, or -1 when none is selected.
		/// </summary>
		public int m_nSelObj;
		public string m_sTitle;
		public bool m_bHasToolbar;
		public bool m_bHasAddButton;
		public bool m_bHasDeleteButton;
		public string m_sAddButtonTooltip;
		public string m_sDeleteButtonTooltip;
		/// <summary>
		/// While true, UpdateSelectedObject does nothing, so selection events raised during a
		/// rebuild don't write an editor's state into an item.
		/// </summary>
		public bool m_bDisableObjectUpdate	=false;
		public ToolBarButton DeleteButton;
		public ToolBarButton AddButton;
		/// <summary>
		/// Set once ShowObject has put an editor into panelObject; later calls reuse that editor.
		/// </summary>
		private bool m_bEditorShown;
		private bool m_bUsingUserControl;
		private NUserControlBase m_UserControl;
		private Label EmptyCollectionLabel;
		private NButton ButtonOK;
		private NButton ButtonCancel;
		private NSplitter Splitter;
		private NGroupBox EditAreaSeparator;
		private ImageList ToolbarImageList;
		private PropertyGrid PropertyGrid;
		protected ToolBar ToolBar;
		private ToolBarButton SeparatorButton;
		protected ListView ObjView;
		private Panel panelEditArea;
		private Panel panelCollection;
		private Panel panelObject;
		private bool m_bTopLevel;
		private NGroupBox groupBox1;
		private Panel panelButtons;
		private IContainer components;
		/// <summary>
		/// With bTopLevel false the form can be embedded, and UpdateFromInCollection then hides the
		/// OK/Cancel panel.
		/// </summary>
		public NCollectionForm(string sTitle, bool bTopLevel)
		{
			m_CollectionIn = null;
			m_CollectionOut = null;
			m_Collection = null;
			m_ExplicitParent = null;
			// for top level 
			this.SetTopLevel(bTopLevel);
			m_bTopLevel = bTopLevel;
			InitializeComponent();
			m_sTitle = sTitle;
			m_bHasToolbar = true;
			m_bHasAddButton = true;
			m_bHasDeleteButton = true;
			m_sAddButtonTooltip = "Add";
			m_sDeleteButtonTooltip = "Delete";
			m_bEditorShown = false;
			m_bUsingUserControl = false;
			m_UserControl = null;
		}
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(NCollectionForm));
			this.ButtonOK = new NButton();
			this.AddButton = new ToolBarButton();
			this.DeleteButton = new ToolBarButton();
			this.SeparatorButton = new ToolBarButton();
			this.ToolbarImageList = new System.Windows.Forms.ImageList(this.components);
			this.ButtonCancel = new NButton();
			this.panelEditArea = new System.Windows.Forms.Panel();
			this.panelObject = new System.Windows.Forms.Panel();
			this.Splitter = new NSplitter();
			this.panelCollection = new System.Windows.Forms.Panel();
			this.ObjView = new System.Windows.Forms.ListView();
			this.ToolBar = new System.Windows.Forms.ToolBar();
			this.PropertyGrid = new System.Windows.Forms.PropertyGrid();
			this.EditAreaSeparator = new NGroupBox();
			this.EmptyCollectionLabel = new System.Windows.Forms.Label();
			this.panelButtons = new System.Windows.Forms.Panel();
			this.groupBox1 = new NGroupBox();
			this.panelEditArea.SuspendLayout();
			this.panelCollection.SuspendLayout();
			this.panelButtons.SuspendLayout();
			this.SuspendLayout();
			// 
			// ButtonOK
			// 
			this.ButtonOK.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.ButtonOK.DialogResult = DialogResult.OK;
			this.ButtonOK.Location = new System.Drawing.Point(418, 17);
			this.ButtonOK.Name = "ButtonOK";
			this.ButtonOK.TabIndex = 23;
			this.ButtonOK.Text = "OK";
			this.ButtonOK.Click += new System.EventHandler(this.ButtonOK_Click);
			// 
			// AddButton
			// 
			this.AddButton.ImageIndex = 0;
			this.AddButton.ToolTipText = "Add";
			// 
			// DeleteButton
			// 
			this.DeleteButton.ImageIndex = 1;
			this.DeleteButton.ToolTipText = "Delete";
			// 
			// SeparatorButton
			// 
			this.SeparatorButton.Style = ToolBarButtonStyle.Separator;
			// 
			// ToolbarImageList
			// 
			this.ToolbarImageList.ImageSize = new System.Drawing.Size(16, 16);
			this.ToolbarImageList.ImageStream = ((ImageListStreamer)(resources.GetObject("ToolbarImageList.ImageStream")));
			this.ToolbarImageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// ButtonCancel
			// 
			this.ButtonCancel.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.ButtonCancel.DialogResult = DialogResult.Cancel;
			this.ButtonCancel.Location = new System.Drawing.Point(499, 17);
			this.ButtonCancel.Name = "ButtonCancel";
			this.ButtonCancel.TabIndex = 24;
			this.ButtonCancel.Text = "Cancel";
			// 
			// panelEditArea
			// 
			this.panelEditArea.Controls.Add(this.panelObject);
			this.panelEditArea.Controls.Add(this.Splitter);
			this.panelEditArea.Controls.Add(this.panelCollection);
			this.panelEditArea.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelEditArea.Location = new System.Drawing.Point(0, 0);
			this.panelEditArea.Name = "panelEditArea";
			this.panelEditArea.Size = new System.Drawing.Size(582, 355);
			this.panelEditArea.TabIndex = 22;
			// 
			// panelObject
			// 
			this.panelObject.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelObject.Location = new System.Drawing.Point(205, 0);
			this.panelObject.Name = "panelObject";
			this.panelObject.Size = new System.Drawing.Size(377, 355);
			this.panelObject.TabIndex = 0;
			// 
			// Splitter
			// 
			this.Splitter.Location = new System.Drawing.Point(200, 0);
			this.Splitter.Name = "Splitter";
			this.Splitter.Size = new System.Drawing.Size(5, 355);
			this.Splitter.TabIndex = 2;
			this.Splitter.TabStop = false;
			// 
			// panelCollection
			// 
			this.panelCollection.Controls.Add(this.ObjView);
			this.panelCollection.Controls.Add(this.ToolBar);
			this.panelCollection.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelCollection.Location = new System.Drawing.Point(0, 0);
			this.panelCollection.Name = "panelCollection";
			this.panelCollection.Size = new System.Drawing.Size(200, 355);
			this.panelCollection.TabIndex = 1;
			// 
			// ObjView
			// 
			this.ObjView.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ObjView.FullRowSelect = true;
			this.ObjView.HeaderStyle = ColumnHeaderStyle.None;
			this.ObjView.HideSelection = false;
			this.ObjView.Location = new System.Drawing.Point(0, 0);
			this.ObjView.MultiSelect = false;
			this.ObjView.Name = "ObjView";
			this.ObjView.Size = new System.Drawing.Size(200, 313);
			this.ObjView.TabIndex = 2;
			this.ObjView.View = System.Windows.Forms.View.Details;
			this.ObjView.SelectedIndexChanged += new System.EventHandler(this.ObjView_SelectedIndexChanged);
			// 
			// ToolBar
			// 
			this.ToolBar.Appearance = ToolBarAppearance.Flat;
			this.ToolBar.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.ToolBar.DropDownArrows = true;
			this.ToolBar.ImageList = this.ToolbarImageList;
			this.ToolBar.Location = new System.Drawing.Point(0, 313);
			this.ToolBar.Name = "ToolBar";
			this.ToolBar.ShowToolTips = true;
			this.ToolBar.Size = new System.Drawing.Size(200, 42);
			this.ToolBar.TabIndex = 1;
			this.ToolBar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.ToolBar_ButtonClick);
			// 
			// PropertyGrid
			// 
			this.PropertyGrid.CommandsVisibleIfAvailable = true;
			this.PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.PropertyGrid.LargeButtons = false;
			this.PropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.PropertyGrid.Location = new System.Drawing.Point(203, 0);
			this.PropertyGrid.Name = "PropertyGrid";
			this.PropertyGrid.Size = new System.Drawing.Size(377, 344);
			this.PropertyGrid.TabIndex = 0;
			this.PropertyGrid.Text = "PropertyGrid";
			// 
			// EditAreaSeparator
			// 
			this.EditAreaSeparator.ImageIndex = 0;
			this.EditAreaSeparator.Location = new System.Drawing.Point(-21, -21);
			this.EditAreaSeparator.Name = "EditAreaSeparator";
			this.EditAreaSeparator.Size = new System.Drawing.Size(574, 13);
			this.EditAreaSeparator.TabIndex = 25;
			this.EditAreaSeparator.TabStop = false;
			this.EditAreaSeparator.Text = "EditAreaSeparator";
			// 
			// EmptyCollectionLabel
			// 
			this.EmptyCollectionLabel.Location = new System.Drawing.Point(0, 0);
			this.EmptyCollectionLabel.Name = "EmptyCollectionLabel";
			this.EmptyCollectionLabel.TabIndex = 0;
			this.EmptyCollectionLabel.Text = "Collection is Empty";
			this.EmptyCollectionLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			// 
			// panelButtons
			// 
			this.panelButtons.Controls.Add(this.ButtonCancel);
			this.panelButtons.Controls.Add(this.ButtonOK);
			this.panelButtons.Controls.Add(this.EditAreaSeparator);
			this.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelButtons.Location = new System.Drawing.Point(0, 355);
			this.panelButtons.Name = "panelButtons";
			this.panelButtons.Size = new System.Drawing.Size(582, 48);
			this.panelButtons.TabIndex = 26;
			// 
			// groupBox1
			// 
			this.groupBox1.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			this.groupBox1.ImageIndex = 0;
			this.groupBox1.Location = new System.Drawing.Point(8, 6);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(567, 3);
			this.groupBox1.TabIndex = 26;
			this.groupBox1.TabStop = false;
			// 
			// NCollectionForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(582, 403);
			this.Controls.Add(this.panelEditArea);
			this.Controls.Add(this.panelButtons);
			this.MinimumSize = new System.Drawing.Size(590, 430);
			this.Name = "NCollectionForm";
			this.Text = "NCollectionForm";
			this.Load += new System.EventHandler(this.NCollectionForm_Load);
			this.panelEditArea.ResumeLayout(false);
			this.panelCollection.ResumeLayout(false);
			this.panelButtons.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#region Virtual functions
		/// <summary>
		/// Return the new item to append, or null to add nothing; exceptions are caught and shown
		/// by ToolBar_ButtonClick.
		/// </summary>
		protected virtual object OnAddButtonClicked()
		{
			MessageBox.Show("Must override");
			return null;
		}
		protected virtual void OnCustomButtonClicked(object sender, ToolBarButtonClickEventArgs e)
		{
		}
		/// <summary>
		/// A nonzero count makes UpdateFromInCollection add a separator and then call
		/// AddCustomButtonsToToolbar.
		/// </summary>
		protected virtual int GetCustomButtonCount()
		{
			return 0;
		}
		protected virtual void AddCustomButtonsToToolbar()
		{
		}
		protected virtual bool CanDeleteAtIndex(int nIndex)
		{
			return true;
		}
		/// <summary>
		/// Callers cast the result to ArrayList and clear it, so overrides must return an ArrayList
		/// or a subclass.
		/// </summary>
		protected virtual object CreateCollection()
		{
			MessageBox.Show("Must override");
			return null;
		}
		protected virtual string GetObjectName(object obj, int index)
		{
			return "object";
		}
		protected virtual int GetImageIndex(object obj, int index)
		{
			return 0;
		}
		protected virtual void OnSelChanged()
		{
		}
		/// <summary>
		/// Runs after every copy in either direction, target first, for state the clones don't
		/// carry.
		/// </summary>
		protected virtual void OnCollectionCopy(ArrayList colTarget, ArrayList colSource)
		{
		}
		#endregion
		#region	Dispose
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion
		#region View and Interface maintenance / Update
		/// <summary>
		/// Items are added in list order, so a ListView index is also the index into m_Collection.
		/// </summary>
		protected void RebuildView()
		{
			ObjView.Items.Clear();
			int i=0;
			foreach(object o in m_Collection)
			{
				ObjView.Items.Add(GetObjectName(o, i), GetImageIndex(o,i));
				++i;
			}
		}
		/// <summary>
		/// Selecting an item raises ObjView_SelectedIndexChanged, which shows it; a negative index
		/// becomes 0, and an empty list shows the empty label instead.
		/// </summary>
		public void SelectObject(int nIndex)
		{
			if (nIndex < 0)
				nIndex = 0;

			if (ObjView.Items.Count > 0)
			{
				ObjView.Items[nIndex].Selected = true;
				DeleteButton.Enabled = CanDeleteAtIndex(nIndex);
			}
			else
			{				
				DeleteButton.Enabled = false;

				m_nSelObj = -1;
				panelObject.Controls.Clear();
				EmptyCollectionLabel.Dock = DockStyle.Fill;
				panelObject.Controls.Add(EmptyCollectionLabel);
				m_bEditorShown = false;
				OnSelChanged();
			}
		}
		public void UpdateFromInCollection()
		{
            
			if (!m_bTopLevel)
			{
				panelButtons.Enabled = false;
				panelButtons.Visible = false;
				panelButtons.Size = new System.Drawing.Size(0, 0);
			}

			// With no input list there is nothing to edit, so the view is emptied before any
			// cloning.
			if (m_CollectionIn == null)
			{
				ToolBar.Visible = false;
				ObjView.Items.Clear();
				ShowObject(null);
				return;
			}

			m_bDisableObjectUpdate = true;

			// Every input item must implement ICloneable; for reference-holder lists AddNoRebind
			// appends without rebinding, and references are rebound once below.
			m_Collection = (System.Collections.ArrayList)CreateCollection();
			m_Collection.Clear();

			object clone;
			// Clone m_CollectionIn into m_Collection
			foreach(object o in m_CollectionIn)
			{
				clone = ((ICloneable)(o)).Clone();
				if (m_Collection is NReferenceHolderArrayList)
				{
					((NReferenceHolderArrayList)m_Collection).AddNoRebind(clone);
				}
				else
				{
					m_Collection.Add(clone);
				}
			}

			if (m_Collection is NReferenceHolderArrayList)
			{
				INReferenceProvider refprov;
				
				// An explicit parent wins; otherwise the cast requires the input list to be a
				// reference-holder list too.
				if (m_ExplicitParent != null)
				{
					((NReferenceHolderArrayList)m_Collection).UpdateReferences(m_ExplicitParent);
				}
				else
				{
					refprov = ((NReferenceHolderArrayList)m_CollectionIn).GetReferenceProvider();
				((NReferenceHolderArrayList)m_Collection).UpdateReferences(refprov);
				}
			}

			OnCollectionCopy(m_Collection, m_CollectionIn);

			this.Text = m_sTitle;

			if (m_bHasToolbar)
				ToolBar.Visible = true;
			else
				ToolBar.Visible = false;

			// Buttons are re-added from the flags, so repeated calls don't duplicate them.
			ToolBar.Buttons.Clear();

			if (m_bHasAddButton)
				ToolBar.Buttons.AddRange(new ToolBarButton[] { AddButton });
			
			if (m_bHasDeleteButton)
				ToolBar.Buttons.AddRange(new ToolBarButton[] { DeleteButton });

			if (GetCustomButtonCount()!=0)
			{
				ToolBar.Buttons.AddRange(new ToolBarButton[] { SeparatorButton });
				AddCustomButtonsToToolbar();
			}

			AddButton.ToolTipText = m_sAddButtonTooltip;
			DeleteButton.ToolTipText = m_sDeleteButtonTooltip;


			ColumnHeader col = new ColumnHeader();
			// One headerless column almost as wide as the list, so names fill each row.
			col.Width = ObjView.Width - 4;
			ObjView.Columns.Clear();
			ObjView.Columns.Add(col);
			
			RebuildView();

			// Runs the selection handler while m_bDisableObjectUpdate is still true, so nothing is
			// written back to an item.
			SelectObject(0);

			m_bDisableObjectUpdate = false;
		}
		public void UpdateOutCollection()
		{
			if (m_Collection == null)
				return;

			// Pushes pending user-control edits into the selected item before it is cloned.
			UpdateSelectedObject();

			m_CollectionOut = (System.Collections.ArrayList)CreateCollection();
			m_CollectionOut.Clear();

			object clone;
			for(int i=0; i<m_Collection.Count; ++i)
			{
				object o = m_Collection[i];
				clone = ((ICloneable)(o)).Clone();

				// An item that fails to be added is reported and skipped, and the rest are still
				// copied.
				try
				{
					if (m_CollectionOut is NReferenceHolderArrayList)
					{
						((NReferenceHolderArrayList)m_CollectionOut).AddNoRebind(clone);
					}
					else
					{
						m_CollectionOut.Add(clone);
					}
				}
				catch (Exception ex)
				{
					MessageBox.Show(ex.Message);
				}
			}

			OnCollectionCopy(m_CollectionOut, m_Collection);
		}
		/// <summary>
		/// The editor kind is chosen by the first non-null object shown; after that, calls only
		/// hand the object, even null, to that same editor.
		/// </summary>
		private void ShowObject(object obj)
		{
			if (m_bEditorShown)
			{
				if (m_bUsingUserControl)
				{			
					m_UserControl.UpdateFromObject(obj);
					return;
				}
				
				PropertyGrid.SelectedObject = obj;				
				return;
			}
			
			if (obj == null)
			{
				panelObject.Controls.Clear();
				return;
			}

			if (obj is INUserControlProvider)
			{
				m_UserControl = ((INUserControlProvider)(obj)).GetUserControl();
				m_UserControl.SetCollection(m_Collection);
				m_UserControl.SetContainer(this);
				m_UserControl.UpdateFromObject(obj);
				

				NUIManager.ApplyPalette(m_UserControl);

				m_UserControl.Dock = DockStyle.Fill;
				panelObject.Controls.Clear();
				panelObject.Controls.Add(m_UserControl);
				m_bUsingUserControl = true;
			}
			else
			{
				PropertyGrid.SelectedObject = obj;
				PropertyGrid.Dock = DockStyle.Fill;
				NUIManager.ApplyPalette(PropertyGrid);
				
				panelObject.Controls.Clear();
				panelObject.Controls.Add(PropertyGrid);
				m_bUsingUserControl = false;
			}
			
			m_bEditorShown = true;
		}
		/// <summary>
		/// Only a user control needs an explicit write-back; a PropertyGrid sets properties on its
		/// selected object as they are edited.
		/// </summary>
		private void UpdateSelectedObject()
		{
			if (m_bDisableObjectUpdate)
				return;

			if (m_nSelObj == -1)
				return;

			if (! m_bUsingUserControl)
				return;

			object obj = m_Collection[m_nSelObj];
			
			m_UserControl.UpdateObject(ref obj);
		}
		#endregion
		#region Event handlers
		private void NCollectionForm_Load(object sender, EventArgs e)
		{
			
			NUIManager.ApplyPalette(this);

			UpdateFromInCollection();
		}
		private void ButtonOK_Click(object sender, EventArgs e)
		{
			UpdateOutCollection();
		}	
		/// <summary>
		/// Writes back the previously selected item first, before m_nSelObj moves to the new
		/// selection.
		/// </summary>
		private void ObjView_SelectedIndexChanged(object sender, EventArgs e)
		{
			UpdateSelectedObject();
			OnSelChanged();
			if (ObjView.SelectedIndices.Count==0)
			{
				m_nSelObj = -1;
				ShowObject(null);
				DeleteButton.Enabled = false;
				return;
			}

			m_nSelObj = ObjView.SelectedIndices[0];

			object obj = m_Collection[m_nSelObj];
			ShowObject(obj);

			DeleteButton.Enabled = CanDeleteAtIndex(m_nSelObj);
		}
		private void ToolBar_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			if (e.Button == AddButton)
			{
				object o = null;
				try
				{
					o = OnAddButtonClicked();
				}
				catch(Exception ex)
				{
					MessageBox.Show(ex.Message);
				}

				if (o == null)
					return;

				m_Collection.Add(o);
				// The new item is last; with 3 items it lands at index 3.
				int nSelected = m_Collection.Count-1 ;

				RebuildView();
				SelectObject(nSelected);
			}
			else
			if (e.Button == DeleteButton)
			{
				// Selects the item above the deleted one: deleting index 2 selects 1, and deleting
				// index 0 gives -1, which SelectObject turns into 0.
				int nSelected = ObjView.SelectedIndices[0]-1;

				m_Collection.RemoveAt(ObjView.SelectedIndices[0]);
				// Cleared before the rebuild so the selection handler doesn't write back to the
				// removed index.
				m_nSelObj = -1;

				RebuildView();
				SelectObject(nSelected);
			}
			else
				OnCustomButtonClicked(sender, e);

			return;
		}
		#endregion

	}
	public class NEditorsLoadAssemblyType
	{
		public NEditorsLoadAssemblyType()
		{
		}
	};
	[EditorBrowsableAttribute(EditorBrowsableState.Never)]
	public enum ButtonImageType
	{
		None = 0,
		Arrow = 1,
		Dots = 2,
	}
	#region INAttributeEditor
	public interface INAttributeEditor
	{
		INAttribute Attribute
		{
			get; set;
		}
		bool AllowAutomatic
		{
			get; set;
		}
	
		void PrepareToEditType(Type attributeType);
		
		void SetAutomaticAttribute(INAttribute style);
	}
	#endregion
	public interface INStyleInfoFilter
	{
		bool FilterStyleInfo(NStyleInfo styleInfo);
	}
	enum LayoutStrategy
	{
		lsHorizontalOverflow,
		lsHorizontalMaxCol,
		lsVertical
	}
	#region PanelState
	[EditorBrowsable(EditorBrowsableState.Never)]
	enum PanelState
	{
		psNormal,
		psSelected,
		psTrack,
		psTrackSelected
	}
	#endregion
	#region Enums
	[EditorBrowsableAttribute(EditorBrowsableState.Never)]
	public enum NCollectionButton
	{
		Add,
		Delete,
		AddHeader,
		AddFooter,
		MoveUp,
		MoveDown,
		ActiveChart
	}

	[EditorBrowsableAttribute(EditorBrowsableState.Never)]
	public enum NEditorPage
	{
		Editor,
		Widths
	}
	#endregion
	/// <summary>
	/// Items implementing this are edited in their own control rather than the PropertyGrid;
	/// ShowObject gives that control the working list and the form.
	/// </summary>
	[EditorBrowsableAttribute(EditorBrowsableState.Never)]
	public interface INUserControlProvider
	{
		NUserControlBase GetUserControl();
	}
}
