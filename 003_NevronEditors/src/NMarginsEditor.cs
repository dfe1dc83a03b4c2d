/*
 * Wraps the margins editor control in a fixed dialog with OK and Cancel buttons, whose
 * DialogResult values close the form. Margins reads and writes straight through to that control.
 */
using System.Windows.Forms;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// This editor form allows the user to modify NMargins object.
	/// </summary>
	public class NMarginsEditor : System.Windows.Forms.Form
	{
		#region Constructors
		public NMarginsEditor(NMeasurementSystemManager measurementSystemManager)
		{
			InitializeComponent(measurementSystemManager);
			// Enter presses OK and Escape presses Cancel.
			this.AcceptButton = this.OKButton;
			this.CancelButton = this.CloseButton;
		}
		#endregion

		#region Properties
		public NMargins Margins
		{
			get
			{
				return m_MarginsEditor.Margins;
			}
			set
			{
				m_MarginsEditor.Margins = value;
			}
		}
		#endregion

		#region Implementation
		private void InitializeComponent(NMeasurementSystemManager measurementSystemManager)
		{
			this.m_MarginsEditor = new NMarginsEditorUC(measurementSystemManager);
			this.OKButton = new NButton();
			this.CloseButton = new NButton();
			this.SuspendLayout();
			this.m_MarginsEditor.Location = new System.Drawing.Point(8, 8);
			this.m_MarginsEditor.Name = "MarginsEditorUC";
			this.m_MarginsEditor.TabIndex = 0;
			this.OKButton.DialogResult = DialogResult.OK;
			this.OKButton.Location = new System.Drawing.Point(104, 112);
			this.OKButton.Name = "OKButton";
			this.OKButton.TabIndex = 1;
			this.OKButton.Text = "OK";
			this.CloseButton.DialogResult = DialogResult.Cancel;
			this.CloseButton.Location = new System.Drawing.Point(184, 112);
			this.CloseButton.Name = "CloseButton";
			this.CloseButton.TabIndex = 2;
			this.CloseButton.Text = "Cancel";
			this.ClientSize = new System.Drawing.Size(272, 144);
			this.Controls.Add(this.CloseButton);
			this.Controls.Add(this.OKButton);
			this.Controls.Add(this.m_MarginsEditor);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "NMarginsEditor";
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Margins editor";
			this.Load += new System.EventHandler(this.OnFormLoad);
			this.ResumeLayout(false);
		}
		private void OnFormLoad(object sender, System.EventArgs e)
		{
			// The palette is applied on Load, once every control has been created.
			NUIManager.ApplyPalette(this);
		}
		#endregion

		#region Fields
		private NMarginsEditorUC m_MarginsEditor;
		private NButton OKButton;
		private NButton CloseButton;
		#endregion
	}
}
