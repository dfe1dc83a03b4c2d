/*
 * Shows a fixed, centered evaluation dialog with an image, an information label and two buttons,
 * each of which closes it. The purchase button first asks the shell to open a web page.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	#region NNagForm

	/// <summary>
	/// Evaluation mode screen.
	/// </summary>
	internal class NNagScreen : Form
	{
		private System.Windows.Forms.PictureBox pictureBox1;
        private NButton m_EvaluateButton;
        /// <summary>
        /// No text is set here. The field is internal so other code in the assembly can fill it
        /// before the dialog is shown.
        /// </summary>
        internal Label m_InformationLabel;
        private NButton m_PurchaseButton;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		internal NNagScreen()
		{
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
					components.Dispose();
			}
            base.Dispose(disposing);
		}

		private void m_PurchaseButton_Click(object sender, System.EventArgs e)
		{
			// Any error while starting the shell is swallowed, so the dialog still closes.
			try
			{
				System.Diagnostics.Process process = new System.Diagnostics.Process();
				process.StartInfo.UseShellExecute = true;
				process.StartInfo.FileName = "http://www.vendor.example/Purchase.aspx";
				process.Start();
			}
			catch {}

			Close();
		}

		private void m_EvaluateButton_Click(object sender, System.EventArgs e)
		{
			Close();		
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Evaluate has tab index 0, so it gets focus before Purchase.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(NNagScreen));
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.m_EvaluateButton = new NButton();
			this.m_PurchaseButton = new NButton();
			this.m_InformationLabel = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// pictureBox1
			// 
			this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
			this.pictureBox1.Location = new System.Drawing.Point(0, 0);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(376, 368);
			this.pictureBox1.TabIndex = 0;
			this.pictureBox1.TabStop = false;
			// 
			// m_EvaluateButton
			// 
			this.m_EvaluateButton.Location = new System.Drawing.Point(288, 368);
			this.m_EvaluateButton.Name = "m_EvaluateButton";
			this.m_EvaluateButton.Size = new System.Drawing.Size(80, 24);
			this.m_EvaluateButton.TabIndex = 0;
			this.m_EvaluateButton.Text = "E&valuate";
			this.m_EvaluateButton.Click += new System.EventHandler(this.m_EvaluateButton_Click);
			// 
			// m_PurchaseButton
			// 
			this.m_PurchaseButton.Location = new System.Drawing.Point(288, 400);
			this.m_PurchaseButton.Name = "m_PurchaseButton";
			this.m_PurchaseButton.Size = new System.Drawing.Size(80, 24);
			this.m_PurchaseButton.TabIndex = 1;
			this.m_PurchaseButton.Text = "&Purchase";
			this.m_PurchaseButton.Click += new System.EventHandler(this.m_PurchaseButton_Click);
			// 
			// m_InformationLabel
			// 
			this.m_InformationLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.m_InformationLabel.Location = new System.Drawing.Point(8, 368);
			this.m_InformationLabel.Name = "m_InformationLabel";
			this.m_InformationLabel.Size = new System.Drawing.Size(272, 48);
			this.m_InformationLabel.TabIndex = 2;
			// 
			// NNagScreen
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size(376, 432);
			this.Controls.Add(this.m_InformationLabel);
			this.Controls.Add(this.m_PurchaseButton);
			this.Controls.Add(this.m_EvaluateButton);
			this.Controls.Add(this.pictureBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "NNagScreen";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Nevron User Interface Evaluation Mode";
			this.ResumeLayout(false);
		}
		#endregion
	}

	#endregion
}
