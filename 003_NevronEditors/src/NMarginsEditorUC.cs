/*
 * Edits a four-sided margin value through four stacked length editors, one per side, and wraps
 * that editing in a modal type editor for property grids. The Margins property reads the four
 * lengths into a new NMargins and writes a given NMargins back into them. A shared m_bUpdating
 * flag keeps those writes from being reported as user edits. Each side editor's LengthChanged
 * event goes through OnTextBoxesLeave to OnTextBoxLeave, which raises MarginsChanged. The
 * measurement system manager must be handed to all four side editors, which both constructors do
 * right after InitializeComponent creates them.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using System.Drawing.Drawing2D;
using Nevron.GraphicsCore;
using System.Drawing.Design;

namespace Nevron.Editors
{
	/// <summary>
    /// This editor user control allows the user to modify NMargins object.
	/// </summary>
    /// <exclude/>
    public class NMarginsEditorUC : System.Windows.Forms.UserControl
    {
        #region Constructors

        /// <summary>
        /// This parameterless form, which the designer can use, falls back to the default
        /// measurement system manager.
        /// </summary>
        public NMarginsEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
            InitMeasurementSystem(NMeasurementSystemManager.DefaultMeasurementSystemManager);
        }

        /// <summary>
        /// InitializeComponent must run first, since InitMeasurementSystem writes into the side
        /// editors it creates.
        /// </summary>
        public NMarginsEditorUC(NMeasurementSystemManager measurementSystemManager)
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
            InitMeasurementSystem(measurementSystemManager);
        }
        #endregion

        #region Properties

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NMargins Margins
        {
            get
            { 
                // Each call builds a fresh NMargins from the current lengths, in Left, Top, Right,
                // Bottom constructor order, and nothing is cached.
                return new NMargins(m_tbLeft.Length, m_tbTop.Length, m_tbRight.Length, m_tbBottom.Length);
            }
            set
            {
                // The flag stays set for all four assignments, so any LengthChanged they fire
                // returns early in OnTextBoxLeave instead of raising MarginsChanged.
                m_bUpdating = true;
                m_tbLeft.Length = value.Left;
                m_tbTop.Length = value.Top;
                m_tbRight.Length = value.Right;
                m_tbBottom.Length = value.Bottom;
                m_bUpdating = false;
            }
        }
        #endregion


        #region Events

        /// <summary>
        /// Raised with null EventArgs after a change to any one side, but not for values pushed in
        /// through the Margins setter.
        /// </summary>
        public event EventHandler MarginsChanged;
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
            this.m_tbLeft = new Nevron.Editors.NLengthEditorUC();
            this.m_tbTop = new Nevron.Editors.NLengthEditorUC();
            this.m_tbRight = new Nevron.Editors.NLengthEditorUC();
            this.m_tbBottom = new Nevron.Editors.NLengthEditorUC();
            this.SuspendLayout();
            // 
            // LeftEditorUC
            // 
            this.m_tbLeft.Location = new System.Drawing.Point(0, 0);
            this.m_tbLeft.Name = "LeftEditorUC";
            this.m_tbLeft.Size = new System.Drawing.Size(256, 24);
            this.m_tbLeft.TabIndex = 0;
            this.m_tbLeft.LengthChanged += new System.EventHandler(this.OnTextBoxesLeave);
            // 
            // TopEditorUC
            // 
            this.m_tbTop.Location = new System.Drawing.Point(0, 24);
            this.m_tbTop.Name = "TopEditorUC";
            this.m_tbTop.Size = new System.Drawing.Size(256, 24);
            this.m_tbTop.TabIndex = 1;
            this.m_tbTop.LengthChanged += new System.EventHandler(this.OnTextBoxesLeave);
            // 
            // RightEditorUC
            // 
            this.m_tbRight.Location = new System.Drawing.Point(0, 48);
            this.m_tbRight.Name = "RightEditorUC";
            this.m_tbRight.Size = new System.Drawing.Size(256, 24);
            this.m_tbRight.TabIndex = 2;
            this.m_tbRight.LengthChanged += new System.EventHandler(this.OnTextBoxesLeave);
            // 
            // BottomEditorUC
            // 
            this.m_tbBottom.Location = new System.Drawing.Point(0, 72);
            this.m_tbBottom.Name = "BottomEditorUC";
            this.m_tbBottom.Size = new System.Drawing.Size(256, 24);
            this.m_tbBottom.TabIndex = 3;
            this.m_tbBottom.LengthChanged += new System.EventHandler(this.OnTextBoxesLeave);
            // 
            // NMarginsEditorUC
            // 
            this.Controls.Add(this.m_tbBottom);
            this.Controls.Add(this.m_tbRight);
            this.Controls.Add(this.m_tbTop);
            this.Controls.Add(this.m_tbLeft);
            this.Name = "NMarginsEditorUC";
            this.Size = new System.Drawing.Size(256, 96);
            this.Load += new System.EventHandler(this.OnFormLoad);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Gives the same manager instance to all four side editors, so every side converts lengths
        /// with one shared set of measurement systems.
        /// </summary>
        internal void InitMeasurementSystem(NMeasurementSystemManager measurementSystemManager)
        {
            m_tbLeft.m_MeasurementSystemManager = measurementSystemManager;
            m_tbTop.m_MeasurementSystemManager = measurementSystemManager;
            m_tbRight.m_MeasurementSystemManager = measurementSystemManager;
            m_tbBottom.m_MeasurementSystemManager = measurementSystemManager;
        }

        private void OnTextBoxLeave(object sender, EventArgs e)
        {
            // Skipped while the Margins setter is pushing values in.
            if (m_bUpdating)
                return;
            if (MarginsChanged != null)
                MarginsChanged(this, null);
        }

        /// <summary>
        /// The side labels are set at load time; the editors sit 24 pixels apart at y 0, 24, 48 and
        /// 72, filling the 96-pixel control height.
        /// </summary>
        private void OnFormLoad(object sender, System.EventArgs e)
        {
            NUIManager.ApplyPalette(this);

            m_tbLeft.LengthLabel.Text = "Left:";
            m_tbTop.LengthLabel.Text = "Top:";
            m_tbRight.LengthLabel.Text = "Right:";
            m_tbBottom.LengthLabel.Text = "Bottom:";
        }
        #endregion
        
        #region Fields
        private NLengthEditorUC m_tbLeft;
        private NLengthEditorUC m_tbTop;
        private NLengthEditorUC m_tbRight;
        private NLengthEditorUC m_tbBottom;

        // flag to disable validation while setting the Value property
        private bool m_bUpdating = false;


		private System.ComponentModel.Container components = null;
        #endregion

        /// <summary>
        /// This common LengthChanged handler is wired to all four side editors and forwards its
        /// arguments unchanged to OnTextBoxLeave.
        /// </summary>
        private void OnTextBoxesLeave(object sender, EventArgs e)
        {
            OnTextBoxLeave(sender, e);
        }
    }

	#region NMarginsTypeEditor
    /// <summary>
    /// A type editor class for the NMargins struct.
    /// </summary>
    public class NMarginsTypeEditor : UITypeEditor
    {
        #region Constructor
        /// <summary>
        /// Constructor for the NMarginsTypeEditor class.
        /// </summary>
        public NMarginsTypeEditor()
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
            // Modal style makes the property grid show an ellipsis button that calls EditValue.
            return UITypeEditorEditStyle.Modal;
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
            // The dialog's manager is obtained for the given context rather than taken from the
            // default.
            NMarginsEditor editor = new NMarginsEditor(NMeasurementSystemManager.ProvideMeasurementSystemManager(context));

            NMargins margins = (NMargins)inObj;
            try
            {
                editor.Margins = margins;
                // Only an OK result replaces the value; on cancel the margins passed in are
                // returned unchanged.
                if (editor.ShowDialog() == DialogResult.OK)
                    margins = editor.Margins;
            }
            finally
            {
                // Disposed in finally, so the dialog is released even when showing it throws.
                editor.Dispose();
            }

            return margins;
        }
        #endregion
    }
    #endregion
}
