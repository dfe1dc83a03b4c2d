/*
 * Lets the user pick a measurement unit in two steps: first a measurement system, then one of that
 * system's units, each in its own combo box of names. The system combo is filled from the
 * manager's MeasurementSystems list. Choosing a system refills the unit combo and selects its
 * first unit. Choosing a unit looks both names back up through the manager, stores the resulting
 * NMeasurementUnit and raises MeasurementUnitChanged. The MeasurementUnit setter only moves the
 * combo selections, and the stored unit changes through that chain of SelectedIndexChanged
 * handlers. NMeasurementUnitTypeEditor hosts the control in a property-grid drop-down.
 */
using System;
using System.Collections;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// This editor user control allows the user to modify NMeasurementUnit object.
	/// </summary>
    /// <exclude/>
    public class NMeasurementUnitEditorUC : System.Windows.Forms.UserControl
    {
        #region Constructors

        /// <summary>
        /// This constructor falls back to the default manager, and the field is assigned before
        /// InitControls because that method reads the field.
        /// </summary>
        public NMeasurementUnitEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

            //init the measurement system
            m_MeasurementSystemManager = NMeasurementSystemManager.DefaultMeasurementSystemManager;

            //init the measurement controls
            InitControls(m_MeasurementSystemManager);
		}

        public NMeasurementUnitEditorUC(NMeasurementSystemManager measurementSystemManager)
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            //init the measurement system
            m_MeasurementSystemManager = measurementSystemManager;

            //init the measurement controls
            InitControls(m_MeasurementSystemManager);
        }
        #endregion

        #region Properties

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NMeasurementUnit MeasurementUnit
        {
            get
            {
                // Returns whatever OnMeasurementUnitChanged last stored; before any unit is
                // selected this is the field's default value.
                return m_MeasurementUnit;
            }
            set
            {          
                // The system is selected before the unit because selecting a system replaces the
                // unit list. For example, setting a unit of another system first selects that
                // system, which refills the units and stores its first unit. Selecting value.Name
                // then stores the requested unit.
                NMeasurementSystem measurementSystem = m_MeasurementSystemManager.GetUnitMeasurementSystem(value);
                m_cbMeasurementSystems.SelectedItem = measurementSystem.Name;                
                m_cbMeasurementUnits.SelectedItem = value.Name;
            }
        }
        #endregion

        #region Events

        /// <summary>
        /// Raised after the stored unit is updated, passing on the sender and arguments of the unit
        /// combo's event.
        /// </summary>
        public event EventHandler MeasurementUnitChanged;
        #endregion

        #region Overrides

        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
        }
        #endregion

        #region Implementation

        #region Windows Form Designer generated code
        /// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
        private void InitializeComponent()
        {
            this.m_cbMeasurementSystems = new Nevron.UI.WinForm.Controls.NComboBox();
            this.m_cbMeasurementUnits = new Nevron.UI.WinForm.Controls.NComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // m_cbMeasurementSystems
            // 
            this.m_cbMeasurementSystems.Location = new System.Drawing.Point(134, 6);
            this.m_cbMeasurementSystems.Name = "MeasurementSystemCombo";
            this.m_cbMeasurementSystems.Size = new System.Drawing.Size(154, 20);
            this.m_cbMeasurementSystems.TabIndex = 1;
            this.m_cbMeasurementSystems.SelectedIndexChanged += new System.EventHandler(this.OnMeasurementSystemChanged);
            // 
            // m_cbMeasurementUnits
            // 
            this.m_cbMeasurementUnits.Location = new System.Drawing.Point(134, 30);
            this.m_cbMeasurementUnits.Name = "MeasurementUnitCombo";
            this.m_cbMeasurementUnits.Size = new System.Drawing.Size(154, 20);
            this.m_cbMeasurementUnits.TabIndex = 3;
            this.m_cbMeasurementUnits.SelectedIndexChanged += new System.EventHandler(this.OnMeasurementUnitIndexChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(9, 6);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(116, 20);
            this.label1.TabIndex = 0;
            this.label1.Text = "Measurement system:";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(9, 30);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(116, 20);
            this.label2.TabIndex = 2;
            this.label2.Text = "Measurement unit:";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // NMeasurementUnitEditorUC
            // 
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.m_cbMeasurementUnits);
            this.Controls.Add(this.m_cbMeasurementSystems);
            this.Name = "NMeasurementUnitEditorUC";
            this.Size = new System.Drawing.Size(294, 56);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Reads the m_MeasurementSystemManager field rather than its parameter, so the field must
        /// be set first; clearing the items first keeps repeated calls from duplicating names.
        /// </summary>
        internal void InitControls(NMeasurementSystemManager measurementSystemManager)
        {
            // Fill the measurement system combo
            ArrayList list = m_MeasurementSystemManager.MeasurementSystems;

            m_cbMeasurementSystems.Items.Clear();

            int count = list.Count;
            for (int i = 0; i < count; i++)
            {
                // Only names are stored, so every later lookup goes back through the manager by
                // name.
                m_cbMeasurementSystems.Items.Add(((NMeasurementSystem)list[i]).Name);
            }

        }

        /// <summary>
        /// Resolves the selection in two steps: the system by name through the manager, then the
        /// unit by name within that system.
        /// </summary>
        private void OnMeasurementUnitChanged(object sender, System.EventArgs e)
        {
            //apply the new value
            string measurementSystem = (string)m_cbMeasurementSystems.SelectedItem;
            string strMeasurementUnit = (string)m_cbMeasurementUnits.SelectedItem;
            NMeasurementSystem system = m_MeasurementSystemManager.GetMeasurementSystemFromName(ref measurementSystem);
            m_MeasurementUnit = system.GetMeasurementUnitFromName(ref strMeasurementUnit);

            //notify
            if (MeasurementUnitChanged != null)
                MeasurementUnitChanged(sender, e); ;
        }
        
        #region Event Handlers
        
        /// <summary>
        /// Runs on every change of the system selection, including one made by the MeasurementUnit
        /// setter.
        /// </summary>
        private void OnMeasurementSystemChanged(object sender, System.EventArgs e)
        {
            // update the measurement units list
            string measurementSystem = (string)m_cbMeasurementSystems.SelectedItem;
            NMeasurementSystem system = m_MeasurementSystemManager.GetMeasurementSystemFromName(ref measurementSystem);
            NMeasurementUnit[] units = system.MeasurementUnits;

            //update the measurement units combo
            m_cbMeasurementUnits.Items.Clear();

            int count = units.Length;
            for (int i = 0; i < count; i++)               
            {
                m_cbMeasurementUnits.Items.Add(units[i].Name);
            }            

            // Selecting index 0 fires the unit combo's SelectedIndexChanged, so switching systems
            // stores that system's first unit and raises MeasurementUnitChanged. This requires the
            // system to have at least one unit.
            m_cbMeasurementUnits.SelectedIndex = 0;
        }

        /// <summary>
        /// This handler for the unit combo forwards to OnMeasurementUnitChanged.
        /// </summary>
        private void OnMeasurementUnitIndexChanged(object sender, System.EventArgs e)
        {
            OnMeasurementUnitChanged(sender, e);
        }
        
        #endregion

        private NComboBox m_cbMeasurementSystems;
        private NComboBox m_cbMeasurementUnits;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.ComponentModel.Container components = null;
		private NMeasurementUnit m_MeasurementUnit;
		private NMeasurementSystemManager m_MeasurementSystemManager;

        #endregion
    }

	#region NMeasurementUnitTypeEditor
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public class NMeasurementUnitTypeEditor : UITypeEditor
	{
		#region Constructor
		/// <summary>
		/// Constructor for the NMeasurementUnitTypeEditor class.
		/// </summary>
		public NMeasurementUnitTypeEditor()
		{
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Get the edit style for the editor.
		/// </summary>
		/// <param name="context">The context object.</param>
		/// <returns>The edit style for the editor.</returns>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			// DropDown style shows the control in a drop-down under the property grid row.
			return UITypeEditorEditStyle.DropDown;
		}

		/// <summary>
		/// Used to edit the peoperty value.
		/// </summary>
		/// <param name="context">An instance of <see cref="ITypeDescriptorContext"/> that can be used to 
		/// gain additional context information.</param>
		/// <param name="provider">An instance of <see cref="IServiceProvider"/> that this editor can use 
		/// to obtain services.</param>
		/// <param name="inObj">The object to edit.</param>
		/// <returns></returns>
		public override object EditValue(ITypeDescriptorContext context,
            IServiceProvider provider,
            object inObj)
		{
			NMeasurementUnitEditorUC unitEditor = new NMeasurementUnitEditorUC(NMeasurementSystemManager.ProvideMeasurementSystemManager(context));
			// Set before showing, so both combos open on the current unit's system and unit.
			unitEditor.MeasurementUnit = (NMeasurementUnit)inObj;

			try
			{
				IWindowsFormsEditorService	edSvc = (IWindowsFormsEditorService)
					provider.GetService(typeof(IWindowsFormsEditorService));

				// DropDownControl blocks until the drop-down closes; there is no cancel path, so
				// the last selected unit is returned.
				edSvc.DropDownControl(unitEditor);
			}
			finally
			{
				unitEditor.Dispose();
			}

			// This reads the stored private field, which the Dispose override above does not
			// clear, so it still holds the selection after disposal.
			return unitEditor.MeasurementUnit;
		}
		#endregion
	}
	#endregion
}
