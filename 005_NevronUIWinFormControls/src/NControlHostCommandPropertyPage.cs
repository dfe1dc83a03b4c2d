/*
 * A property page that edits a control-host command. SetCommand copies the command's preferred
 * width and height, exceed-bounds logic, text and begin-group flag into the editors, and each
 * editor's change handler writes its value back into the command. The counter updateCount is a
 * guard: while it is above zero, handlers ignore events, so filling the editors in code never
 * writes back. Text is applied only when Set Text is clicked, and while that button is enabled it
 * takes over as the form's accept button.
 */
namespace Nevron.UI.WinForm.Controls
{
	internal class NControlHostCommandPropertyPage : Nevron.UI.WinForm.Controls.NPropertyPage
	{
		private System.Windows.Forms.Label label1;
		private Nevron.UI.WinForm.Controls.NNumericUpDown widthUpDown;
		private Nevron.UI.WinForm.Controls.NNumericUpDown heightUpDown;
		private System.Windows.Forms.Label heightLabel;
		private System.Windows.Forms.Label exceedBoundsLabel;
		private Nevron.UI.WinForm.Controls.NButton setTextButton;
		private Nevron.UI.WinForm.Controls.NTextBox textTextBox;
		private System.Windows.Forms.Label textLabel;
		private Nevron.UI.WinForm.Controls.NComboBox exceedBoundsComboBox;
		internal Nevron.UI.WinForm.Controls.NControlHostCommand command;
		/// <summary>
		/// Above zero while the code itself sets editor values; every handler returns early unless
		/// it is zero.
		/// </summary>
		internal int updateCount;
		private Nevron.UI.WinForm.Controls.NCheckBox beginGroupCheckBox;
		/// <summary>
		/// The form's accept button from before Set Text took over, restored when Set Text is
		/// disabled again.
		/// </summary>
		internal System.Windows.Forms.IButtonControl previousAcceptButton;
		private System.ComponentModel.Container components = null;
		internal NControlHostCommandPropertyPage()
		{
			this.InitializeComponent();
			// Raised so that events fired while the ranges are set and the list is filled do not
			// reach the handlers.
			this.updateCount++;
			this.heightUpDown.Minimum = (decimal)(20);
			this.heightUpDown.Maximum = (decimal)(1000);
			this.widthUpDown.Minimum = (decimal)(20);
			this.widthUpDown.Maximum = (decimal)(1000);
			this.exceedBoundsComboBox.Items.Clear();
			// The combo box holds one item for each ExceedBoundsLogic value, in the order
			// Enum.GetValues returns them.
			foreach (Nevron.UI.WinForm.Controls.ExceedBoundsLogic c in System.Enum.GetValues(typeof(Nevron.UI.WinForm.Controls.ExceedBoundsLogic)))
			{
				this.exceedBoundsComboBox.Items.Add(c);
			}
			this.updateCount--;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					this.components.Dispose();
				}
			}

			base.Dispose(disposing);
		}

		internal void SetCommand(Nevron.UI.WinForm.Controls.NControlHostCommand comm)
		{
			this.command = comm;
			// A null command hides the page and leaves the editors showing their old values.
			if (comm == null)
			{
				this.Visible = false;
				return;
			}

			this.Visible = true;
			this.updateCount++;
			this.heightUpDown.Value = comm.PrefferedHeight;
			this.widthUpDown.Value = comm.PrefferedWidth;
			this.exceedBoundsComboBox.SelectedItem = comm.ExceedBoundsLogic;
			this.textTextBox.Text = comm.ControlText;
			this.beginGroupCheckBox.Checked = comm.m_Properties.BeginGroup;
			// The text box now matches the command, so nothing is pending. Disabling here also
			// raises EnabledChanged, which hands the accept button back.
			this.setTextButton.Enabled = false;
			this.updateCount--;
		}

		private void OnTextBoxTextChanged(object sender, System.EventArgs e)
		{
			if (this.command == null || this.updateCount != 0)
			{
				return;
			}

			// Typing a change enables the button, and typing the text back to match disables it.
			this.setTextButton.Enabled = this.textTextBox.Text != this.command.ControlText;
		}

		private void OnSetTextButtonClick(object sender, System.EventArgs e)
		{
			if (this.command == null || this.updateCount != 0)
			{
				return;
			}

			this.command.m_Properties.Text = this.textTextBox.Text;
			this.setTextButton.Enabled = false;
		}

		private void OnWidthValueChanged(object sender, System.EventArgs e)
		{
			if (this.command == null || this.updateCount != 0)
			{
				return;
			}

			this.command.PrefferedWidth = (int)this.widthUpDown.Value;
		}

		private void OnHeightValueChanged(object sender, System.EventArgs e)
		{
			if (this.command == null || this.updateCount != 0)
			{
				return;
			}

			this.command.PrefferedHeight = (int)this.heightUpDown.Value;
		}

		private void OnSetTextButtonEnabledChanged(object sender, System.EventArgs e)
		{
			System.Windows.Forms.Form c = this.FindForm();
			if (c == null)
			{
				return;
			}

			bool f = this.setTextButton.Enabled;
			// For example, if the form's accept button is OK, the first enable saves OK and
			// installs Set Text. A later disable puts OK back. The saved value is kept afterwards,
			// so it is reused on the next enable.
			if (f)
			{
				if (this.previousAcceptButton == null)
				{
					this.previousAcceptButton = c.AcceptButton;
				}

				c.AcceptButton = this.setTextButton;
				return;
			}
			else
			{
				if (this.previousAcceptButton != null)
				{
					c.AcceptButton = this.previousAcceptButton;
				}
			}
		}

		private void OnExceedBoundsSelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (this.updateCount != 0)
			{
				return;
			}

			this.command.ExceedBoundsLogic = (Nevron.UI.WinForm.Controls.ExceedBoundsLogic)this.exceedBoundsComboBox.SelectedIndex;
		}

		private void OnBeginGroupCheckedChanged(object sender, System.EventArgs e)
		{
			if (this.command == null || this.updateCount != 0)
			{
				return;
			}

			this.command.m_Properties.BeginGroup = this.beginGroupCheckBox.Checked;
		}

		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.widthUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.heightUpDown = new Nevron.UI.WinForm.Controls.NNumericUpDown();
			this.heightLabel = new System.Windows.Forms.Label();
			this.exceedBoundsLabel = new System.Windows.Forms.Label();
			this.exceedBoundsComboBox = new Nevron.UI.WinForm.Controls.NComboBox();
			this.setTextButton = new Nevron.UI.WinForm.Controls.NButton();
			this.textTextBox = new Nevron.UI.WinForm.Controls.NTextBox();
			this.textLabel = new System.Windows.Forms.Label();
			this.beginGroupCheckBox = new Nevron.UI.WinForm.Controls.NCheckBox();
			((System.ComponentModel.ISupportInitialize)(this.widthUpDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.heightUpDown)).BeginInit();
			this.SuspendLayout();
			//
			// label1
			//
			this.label1.Location = new System.Drawing.Point(8, 0);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(88, 23);
			this.label1.TabIndex = 0;
			this.label1.Text = "Preffered &Width:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			// widthUpDown
			//
			this.widthUpDown.Location = new System.Drawing.Point(8, 24);
			this.widthUpDown.Name = "widthUpDown";
			this.widthUpDown.Size = new System.Drawing.Size(96, 20);
			this.widthUpDown.TabIndex = 0;
			this.widthUpDown.ValueChanged += new System.EventHandler(this.OnWidthValueChanged);
			//
			// heightUpDown
			//
			this.heightUpDown.Location = new System.Drawing.Point(8, 72);
			this.heightUpDown.Name = "heightUpDown";
			this.heightUpDown.Size = new System.Drawing.Size(96, 20);
			this.heightUpDown.TabIndex = 1;
			this.heightUpDown.ValueChanged += new System.EventHandler(this.OnHeightValueChanged);
			//
			// heightLabel
			//
			this.heightLabel.Location = new System.Drawing.Point(8, 48);
			this.heightLabel.Name = "label2";
			this.heightLabel.Size = new System.Drawing.Size(92, 23);
			this.heightLabel.TabIndex = 2;
			this.heightLabel.Text = "Preffered &Height:";
			this.heightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			// exceedBoundsLabel
			//
			this.exceedBoundsLabel.Location = new System.Drawing.Point(8, 96);
			this.exceedBoundsLabel.Name = "label3";
			this.exceedBoundsLabel.Size = new System.Drawing.Size(120, 23);
			this.exceedBoundsLabel.TabIndex = 4;
			this.exceedBoundsLabel.Text = "Exceed Bounds &Logic:";
			this.exceedBoundsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			// exceedBoundsComboBox
			//
			this.exceedBoundsComboBox.ListProperties.ColumnOnLeft = false;
			this.exceedBoundsComboBox.Location = new System.Drawing.Point(8, 120);
			this.exceedBoundsComboBox.Name = "exceedBoundsComboBox";
			this.exceedBoundsComboBox.Size = new System.Drawing.Size(168, 22);
			this.exceedBoundsComboBox.TabIndex = 2;
			this.exceedBoundsComboBox.SelectedIndexChanged += new System.EventHandler(this.OnExceedBoundsSelectedIndexChanged);
			//
			// setTextButton
			//
			this.setTextButton.Location = new System.Drawing.Point(184, 176);
			this.setTextButton.Name = "setTextButton";
			this.setTextButton.Size = new System.Drawing.Size(56, 21);
			this.setTextButton.TabIndex = 4;
			this.setTextButton.Text = "Set Te&xt";
			this.setTextButton.Click += new System.EventHandler(this.OnSetTextButtonClick);
			this.setTextButton.EnabledChanged += new System.EventHandler(this.OnSetTextButtonEnabledChanged);
			//
			// textTextBox
			//
			this.textTextBox.Location = new System.Drawing.Point(8, 176);
			this.textTextBox.Name = "textTextBox";
			this.textTextBox.Size = new System.Drawing.Size(168, 21);
			this.textTextBox.TabIndex = 3;
			this.textTextBox.Text = "";
			this.textTextBox.TextChanged += new System.EventHandler(this.OnTextBoxTextChanged);
			//
			// textLabel
			//
			this.textLabel.Location = new System.Drawing.Point(8, 152);
			this.textLabel.Name = "label4";
			this.textLabel.Size = new System.Drawing.Size(72, 24);
			this.textLabel.TabIndex = 11;
			this.textLabel.Text = "&Text:";
			this.textLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			// beginGroupCheckBox
			//
			this.beginGroupCheckBox.Location = new System.Drawing.Point(8, 208);
			this.beginGroupCheckBox.Name = "beginGroupCheckBox";
			this.beginGroupCheckBox.TabIndex = 5;
			this.beginGroupCheckBox.Text = "&Begin a group";
			this.beginGroupCheckBox.CheckedChanged += new System.EventHandler(this.OnBeginGroupCheckedChanged);
			//
			// NControlHostCommandPropertyPage
			//
			this.Controls.Add(this.beginGroupCheckBox);
			this.Controls.Add(this.setTextButton);
			this.Controls.Add(this.textTextBox);
			this.Controls.Add(this.textLabel);
			this.Controls.Add(this.exceedBoundsComboBox);
			this.Controls.Add(this.exceedBoundsLabel);
			this.Controls.Add(this.heightUpDown);
			this.Controls.Add(this.heightLabel);
			this.Controls.Add(this.widthUpDown);
			this.Controls.Add(this.label1);
			this.Name = "NControlHostCommandPropertyPage";
			this.Size = new System.Drawing.Size(264, 272);
			((System.ComponentModel.ISupportInitialize)(this.widthUpDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.heightUpDown)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
