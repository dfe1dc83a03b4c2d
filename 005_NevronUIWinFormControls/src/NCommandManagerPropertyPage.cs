/*
 * Shows a command manager's ranges in one list and the contexts of the selected range in a second
 * list. The constructor stores the manager. Only in design mode does it also get the designer
 * services and subscribe to ComponentChanged. OnLoad then calls InitRanges, which wires both
 * selection handlers, fills the ranges and selects the first one. A range selection refills the
 * contexts list through FillContextsList. In design mode, a context selection replaces the
 * designer's selection, and any change to a context component repaints the list. Dispose
 * unsubscribes the change handler only when the page had subscribed.
 */
#region Using directives

using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;

#endregion

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NCommandManagerPropertyPage.
	/// </summary>
	internal class NCommandManagerPropertyPage : NPropertyPage
	{
		#region Fields
		[NonSerialized]
		internal NCommandManager m_Manager;

		[NonSerialized]
		internal IDesignerHost	m_DesignerHost;
		[NonSerialized]
		internal ISelectionService m_SelectionService;
		[NonSerialized]
		internal System.ComponentModel.Design.IComponentChangeService m_ComponentChangeService;

		internal bool m_bDesignTime;
		internal System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Label label1;
		internal Nevron.UI.WinForm.Controls.NListBox m_lbRanges;
		internal NCommandContextListBox m_lbContexts;
		private System.Windows.Forms.Label label2;


		#endregion
		#region Constructors

		internal NCommandManagerPropertyPage() : base()
		{
			InitializeComponent();
			// Works because the base constructor enables SupportsTransparentBackColor; the setter
			// then picks Color.Transparent.
			this.TransparentBackground = true;
		}

		internal NCommandManagerPropertyPage(NCommandManager manager) : this()
		{
			this.m_Manager = manager;
			// The design-mode flag is read once here and gates the service lookups below, the
			// context selection handler and the unsubscription in Dispose, so these stay in step.
			m_bDesignTime = m_Manager.m_Manager.IsDesignMode;

			if (!m_bDesignTime)
				return;

			m_DesignerHost = m_Manager.m_Manager.QueryService(typeof(IDesignerHost)) as IDesignerHost;
			m_SelectionService = m_Manager.m_Manager.QueryService(typeof(ISelectionService)) as ISelectionService;
			m_ComponentChangeService = m_Manager.m_Manager.QueryService(typeof(IComponentChangeService)) as IComponentChangeService;
			IComponentChangeService changeService = m_Manager.m_Manager.QueryService(typeof(IComponentChangeService)) as IComponentChangeService;
			// The page subscribes to a service that outlives it, so Dispose must remove this
			// handler.
			changeService.ComponentChanged += new ComponentChangedEventHandler(OnComponentChanged);
		}
		#endregion
		#region Destructor
		#endregion
		#region Methods
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				this.m_lbRanges.Dispose();
				this.m_lbContexts.Dispose();

				// Unsubscribes only on the same design-time path that subscribed. A new delegate
				// for the same target and method compares equal, so -= removes the one added in
				// the constructor.
				if (m_bDesignTime)
				{
					m_DesignerHost = null;
					m_SelectionService = null;
					IComponentChangeService changeService = m_Manager.m_Manager.QueryService(typeof(IComponentChangeService)) as IComponentChangeService;
					changeService.ComponentChanged -= new ComponentChangedEventHandler(OnComponentChanged);
				}

				this.m_Manager = null;
			}

			base.Dispose( disposing );
		}
		protected override void OnLoad(System.EventArgs e)
		{
			base.OnLoad(e);

			//
			// Events
			//
			this.InitRanges();
		}

		/// <summary>
		/// Handlers are attached before the list is filled and the first item selected, so any
		/// change event raised by that selection reaches them.
		/// </summary>
		internal void InitRanges()
		{
			this.m_lbRanges.SelectedIndexChanged += new EventHandler(m_lbRanges_SelectedIndexChanged);
			m_lbRanges.UpdateItems();

			this.m_lbContexts.SelectedIndexChanged += new EventHandler(m_lbContexts_SelectedIndexChanged);

			//
			// Range items
			//
			foreach(NRange range in this.m_Manager.m_arrRanges)
			{
				if (range.m_bEditorBrowsable)
				{
					NListBoxItem li = new NListBoxItem(range);
					m_lbRanges.Items.Add(li);
				}
			}

			// This trailing entry is built without a range. When no NRange comes back from its
			// tag, the range handler passes null contexts, and FillContextsList then lists every
			// editor-browsable context.
			NListBoxItem item = new NListBoxItem();
			item.m_sText = "All Commands";
			m_lbRanges.Items.Add(item);

			// Index 0 is the first editor-browsable range, or "All Commands" when there is none.
			m_lbRanges.SelectedIndex = 0;	
		}
		internal void FillContextsList(ArrayList contexts)
		{
			m_lbContexts.Items.Clear();

			// A null argument means "no range filter": every editor-browsable context is listed
			// instead.
			if (contexts == null)
				contexts = m_Manager.GetEditorBrowsableContexts();

			foreach(NCommandContext context in contexts)
			{
				m_lbContexts.Items.Add(context);
			}
		}
		#endregion

		#region Events Declarations

		private void m_lbContexts_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Outside the designer there is no selection service, so selecting a context has no
			// effect.
			if (!m_bDesignTime)
				return;

			NListBoxItem item = m_lbContexts.SelectedItem as NListBoxItem;
			if (item == null)
				return;

			NCommandContext nContext = item.m_Tag as NCommandContext;

			ArrayList contexts = new ArrayList();
			contexts.Add(nContext);

			// Replace drops whatever was selected before, leaving just this one context selected
			// in the designer.
			m_SelectionService.SetSelectedComponents(contexts, SelectionTypes.Replace);
		}

		private void m_lbRanges_SelectedIndexChanged(object sender, EventArgs e)
		{
			NListBoxItem item = m_lbRanges.SelectedItem as NListBoxItem;
			if (item == null)
				return;
			
			NRange range = item.m_Tag as NRange;
			ArrayList contexts = null;
			// Entries without an NRange tag leave contexts null, which FillContextsList treats as
			// all contexts.
			if (range != null)
			{
				contexts = m_Manager.GetContextsByRangeID(range.m_iID, false);
			}

			FillContextsList(contexts);

			// Auto-selects the first context so that, in design mode, the designer selection
			// follows the range change; an empty list leaves the selection untouched.
			if (m_lbContexts.Items.Count > 0)
				m_lbContexts.SelectedIndex = 0;
		}


		private void OnComponentChanged(object sender, ComponentChangedEventArgs e)
		{
			// Changes to any other component type are ignored.
			if (e.Component is NCommandContext)
			{
				m_lbContexts.Refresh();
			}
		}


		#endregion
		#region Init
		private void InitializeComponent()
		{
			this.panel1 = new System.Windows.Forms.Panel();
			this.m_lbContexts = new NCommandContextListBox();
			this.m_lbRanges = new Nevron.UI.WinForm.Controls.NListBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.m_lbContexts);
			this.panel1.Controls.Add(this.m_lbRanges);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(376, 304);
			this.panel1.TabIndex = 0;
			// 
			// m_lbContexts
			// 
			this.m_lbContexts.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.m_lbContexts.Location = new System.Drawing.Point(144, 24);
			this.m_lbContexts.Name = "m_lbContexts";
			this.m_lbContexts.Size = new System.Drawing.Size(224, 268);
			this.m_lbContexts.TabIndex = 3;
			this.m_lbContexts.Items.AddRange(new Nevron.UI.WinForm.Controls.NListBoxItem[] {
																							   });
			// 
			// m_lbRanges
			// 
			this.m_lbRanges.Anchor = ((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left)));
			this.m_lbRanges.Location = new System.Drawing.Point(8, 24);
			this.m_lbRanges.Name = "m_lbRanges";
			this.m_lbRanges.Size = new System.Drawing.Size(128, 204);
			this.m_lbRanges.TabIndex = 2;
			this.m_lbRanges.Items.AddRange(new Nevron.UI.WinForm.Controls.NListBoxItem[] {
																							});
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(144, 0);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(112, 23);
			this.label2.TabIndex = 1;
			this.label2.Text = "Commands:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 0);
			this.label1.Name = "label1";
			this.label1.TabIndex = 0;
			this.label1.Text = "Categories:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// NCommandManagerPropertyPage
			// 
			this.Controls.Add(this.panel1);
			this.Name = "NCommandManagerPropertyPage";
			this.Size = new System.Drawing.Size(376, 304);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

	}
}
