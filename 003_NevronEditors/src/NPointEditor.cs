/*
 * Modal dialog that edits an NPoint through an embedded NPointEditorUC, with OK and Cancel buttons
 * that set the dialog result before closing. The Point property reads and writes the embedded
 * control directly. A caller sets Point, calls ShowDialog and reads Point back only when the
 * result is OK.
 */
using System.Windows.Forms;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// This editor form allows the user to modify NPoint object.
	/// </summary>
    /// <exclude/>
    public class NPointEditor : System.Windows.Forms.Form
    {
        #region Constructors

        /// <summary>
        /// The manager argument is passed to the inner point editor for its X and Y editors.
        /// </summary>
        public NPointEditor(NMeasurementSystemManager measurementSystemManager)
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
            // Must follow InitializeComponent, which creates m_PointEditor.
            m_PointEditor.InitMeasurementSystem(measurementSystemManager);

            //set cancel button to the close button
            this.CancelButton = this.CloseButton;
        }
        #endregion

        #region Properties


        public NPoint Point
        {
            get
            {
                return m_PointEditor.Point; 
            }
            set
            {
                m_PointEditor.Point = value; 
            }
        }
        #endregion

        #region Overrides

        /// <summary>
        /// Overriden to clean the resources
        /// </summary>
        /// <param name="disposing"></param>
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
            this.m_PointEditor = new Nevron.Editors.NPointEditorUC();
            this.OKButton = new Nevron.UI.WinForm.Controls.NButton();
            this.CloseButton = new Nevron.UI.WinForm.Controls.NButton();
            this.SuspendLayout();
            // 
            // m_PointEditor
            // 
            this.m_PointEditor.Location = new System.Drawing.Point(8, 8);
            this.m_PointEditor.Name = "nPointEditorUC1";
            this.m_PointEditor.Size = new System.Drawing.Size(256, 48);
            this.m_PointEditor.TabIndex = 0;
            // 
            // OKButton
            // 
            this.OKButton.Location = new System.Drawing.Point(104, 64);
            this.OKButton.Name = "OKButton";
            this.OKButton.TabIndex = 1;
            this.OKButton.Text = "OK";
            this.OKButton.Click += new System.EventHandler(this.OnOKButtonClick);
            // 
            // CloseButton
            // 
            this.CloseButton.Location = new System.Drawing.Point(184, 64);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.TabIndex = 2;
            this.CloseButton.Text = "Cancel";
            this.CloseButton.Click += new System.EventHandler(this.OnCloseButtonClick);
            // 
            // NPointEditor
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(266, 95);
            this.Controls.Add(this.CloseButton);
            this.Controls.Add(this.OKButton);
            this.Controls.Add(this.m_PointEditor);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "NPointEditor";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Point editor";
            this.Load += new System.EventHandler(this.OnFormLoad);
            this.ResumeLayout(false);

        }
        #endregion

        private void OnOKButtonClick(object sender, System.EventArgs e)
		{
			// ShowDialog returns this value to its caller, and NPointTypeEditor takes the edited
			// point only on OK.
			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void OnCloseButtonClick(object sender, System.EventArgs e)
		{
			// On Cancel the caller keeps its original point, whatever was typed into the editors.
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		private void OnFormLoad(object sender, System.EventArgs e)
		{
            NUIManager.ApplyPalette(this);
		}

        private NPointEditorUC m_PointEditor;
        private NButton OKButton;
        private NButton CloseButton;
		private System.ComponentModel.Container components = null;
        #endregion
    }
}
