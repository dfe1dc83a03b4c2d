using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// This editor user control allows the user to modify NPoint object.
	/// </summary>
    /// <exclude/>
    public class NPointEditorUC : System.Windows.Forms.UserControl
    {
        #region Constructors

        /// <summary>
        /// Without a manager argument the X and Y editors use the default manager.
        /// </summary>
        public NPointEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

            //init the measurement system and measurement units
            InitMeasurementSystem(NMeasurementSystemManager.DefaultMeasurementSystemManager);            
		}

        public NPointEditorUC(NMeasurementSystemManager measurementSystemManager)
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            InitMeasurementSystem(measurementSystemManager);            
        }
        #endregion

        #region Properties

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NPoint Point
        {
            get
            {
                // Builds a fresh NPoint from both length editors on every read.
                return new NPoint(m_tbX.Length, m_tbY.Length);
            }
            set
            {
                // Suppresses PointChanged while X and Y are being set programmatically, since each
                // assignment raises LengthChanged.
                m_bUpdating = true;
                m_tbX.Length = value.X;
                m_tbY.Length = value.Y;
                m_bUpdating = false;
            }
        }
        #endregion

        #region Events

        public event EventHandler PointChanged;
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
            this.m_tbX = new Nevron.Editors.NLengthEditorUC();
            this.m_tbY = new Nevron.Editors.NLengthEditorUC();
            this.SuspendLayout();
            // 
            // XEditorUC
            // 
            this.m_tbX.Location = new System.Drawing.Point(0, 0);
            this.m_tbX.Name = "XEditorUC";
            this.m_tbX.Size = new System.Drawing.Size(256, 24);
            this.m_tbX.TabIndex = 0;
            this.m_tbX.LengthChanged += new System.EventHandler(this.OnTextBoxesLeave);
            // 
            // YEditorUC
            // 
            this.m_tbY.Location = new System.Drawing.Point(0, 24);
            this.m_tbY.Name = "YEditorUC";
            this.m_tbY.Size = new System.Drawing.Size(256, 24);
            this.m_tbY.TabIndex = 1;
            this.m_tbY.LengthChanged += new System.EventHandler(this.OnTextBoxesLeave);
            // 
            // NPointEditorUC
            // 
            this.Controls.Add(this.m_tbY);
            this.Controls.Add(this.m_tbX);
            this.Name = "NPointEditorUC";
            this.Size = new System.Drawing.Size(256, 48);
            this.Load += new System.EventHandler(this.OnFormLoad);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// X and Y must share one manager so both coordinates use the same unit definitions.
        /// </summary>
        internal void InitMeasurementSystem(NMeasurementSystemManager measurementSystemManager)
        {
            m_tbX.m_MeasurementSystemManager = measurementSystemManager;
            m_tbY.m_MeasurementSystemManager = measurementSystemManager;
        }

        private void OnTextBoxLeave(object sender, EventArgs e)
        {
            if (m_bUpdating)
                return;
            if (PointChanged != null)
                PointChanged(sender, e);
        }

        private void OnFormLoad(object sender, EventArgs e)
        {
            NUIManager.ApplyPalette(this);

            // Labels are set on Load, after the palette is applied, so they appear only once the
            // control has loaded.
            m_tbX.LengthLabel.Text = "X:";
            m_tbY.LengthLabel.Text = "Y:";
        }
        #endregion
        
        #region Fields
        private NLengthEditorUC m_tbX;
        private NLengthEditorUC m_tbY;

        // flag to disable validation while setting the Value property
        private bool m_bUpdating = false;


		private System.ComponentModel.Container components = null;
        #endregion

        /// <summary>
        /// Shared LengthChanged handler for both coordinate editors.
        /// </summary>
        private void OnTextBoxesLeave(object sender, EventArgs e)
        {
            OnTextBoxLeave(sender, e);
        }
    }

	#region NPointTypeEditor
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public class NPointTypeEditor : System.Drawing.Design.UITypeEditor
	{
		#region Overrides
		/// <summary>
		/// Get the edit style for the editor.
		/// </summary>
		/// <param name="context">The context object.</param>
		/// <returns>The edit style for the editor.</returns>
		public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
		{
			return System.Drawing.Design.UITypeEditorEditStyle.Modal;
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
		public override object EditValue(
            ITypeDescriptorContext context,
			IServiceProvider provider,
			object inObj)
		{
			NPointEditor pointEditor  = new NPointEditor(NMeasurementSystemManager.ProvideMeasurementSystemManager(context));

			// Kept as the result if the dialog is not confirmed with OK.
			NPoint pt = (NPoint)inObj;
			try
			{
				pointEditor.Point = pt;
				if (pointEditor.ShowDialog() == System.Windows.Forms.DialogResult.OK)
					pt = pointEditor.Point;
			}
			finally
			{
				pointEditor.Dispose();
			}

			return pt;
		}
		#endregion
	}
	#endregion
}
