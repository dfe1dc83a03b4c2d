/*
 * Edits a global menu options object in a property page: whether menus have a shadow and its
 * offset, colour and alpha, the animation type and length, and the drop-down delay.
 * UpdateFromOptions copies the options into the controls. Each change handler writes one control's
 * value straight into the options fields, so edits take effect at once with no separate commit
 * step. LoadContent and SetDefaults both end by calling UpdateFromOptions.
 */
namespace Nevron.UI.WinForm.Controls
{
	internal class NGlobalMenuOptionsPropertyPage : NPropertyPage
	{
		private System.Windows.Forms.Label m_OffsetLabel;
		private NGroupBox m_ShadowGroupBox;
		/// <summary>
		/// The options object shared with the caller and edited in place; every handler and
		/// UpdateFromOptions dereference it.
		/// </summary>
		internal NGlobalMenuOptions m_Options;
		private NGroupBox m_AnimationGroupBox;
		private System.Windows.Forms.Label m_ColorLabel;
		private System.Windows.Forms.Label m_LengthLabel;
		private NNumericUpDown m_ShadowOffsetNumeric;
		internal NComboBox m_AnimationTypeCombo;
		private NCheckBox m_HasShadowCheck;
		private NColorButton m_ShadowColorButton;
		private NNumericUpDown m_AnimationLengthNumeric;
		internal int m_nUpdating;
		private System.Windows.Forms.Label m_AlphaLabel;
		private NNumericUpDown m_ShadowAlphaNumeric;
		private NGroupBox m_DropDownGroupBox;
		private System.Windows.Forms.Label m_DelayLabel;
		private NNumericUpDown m_DropDownDelayNumeric;
		private System.Windows.Forms.Label label1;

		internal NGlobalMenuOptionsPropertyPage(NGlobalMenuOptions props)
		{
			this.InitializeComponent();
			// The parameterless constructor never sets m_Options, so an instance built that way
			// needs m_Options assigned before LoadContent, SetDefaults or any control change.
			this.m_Options = props;
			this.m_sDescription = "Edit Menu Properties";
		}

		internal NGlobalMenuOptionsPropertyPage()
		{
			this.InitializeComponent();
		}

		protected internal override void LoadContent()
		{
			this.UpdateFromOptions();
		}

		public override void SetDefaults()
		{
			// Resets the shared options first, then reloads the controls so they show the
			// defaults.
			this.m_Options.Reset();
			this.UpdateFromOptions();
		}

		internal void UpdateFromOptions()
		{
			// While the counter is non-zero every change handler returns early, so filling the
			// controls here does not write values back into the options. A counter is used rather
			// than a flag so that nested refreshes stay guarded.
			this.m_nUpdating++;
			// The combo is refilled from MenuAnimation on every refresh, before SelectedIndex is
			// set further down.
			this.m_AnimationTypeCombo.FillFromEnum(typeof(MenuAnimation), true);
			this.m_HasShadowCheck.Checked = this.m_Options.m_Shadow;
			// The colour button shows the colour fully opaque, and the alpha is kept in its own
			// numeric box. For example, a stored colour of (128, 0, 0, 0) shows as opaque black
			// with an alpha of 128.
			this.m_ShadowColorButton.Color = System.Drawing.Color.FromArgb(255, this.m_Options.m_ShadowColor);
			// The alpha numeric box allows 0 to 255, the full range of Color.A.
			this.m_ShadowAlphaNumeric.Value = this.m_Options.m_ShadowColor.A;
			this.m_AnimationLengthNumeric.Value = this.m_Options.m_AnimLength;
			// Assumes the combo's item order matches the MenuAnimation values, so the enum value
			// can serve directly as the list index. The same mapping is used in reverse when the
			// selection is written back.
			this.m_AnimationTypeCombo.SelectedIndex = (int)this.m_Options.m_Animation;
			// The numeric boxes are limited in InitializeComponent to 1–10 for the offset and
			// 100–1000 for the delay.
			this.m_ShadowOffsetNumeric.Value = this.m_Options.m_ShadowOffset;
			this.m_DropDownDelayNumeric.Value = this.m_Options.m_DropDownDelay;
			bool hasShadow = this.m_Options.m_Shadow;
			this.m_ShadowOffsetNumeric.Enabled = hasShadow;
			this.m_ShadowColorButton.Enabled = hasShadow;
			this.m_ShadowAlphaNumeric.Enabled = hasShadow;
			this.m_nUpdating--;
		}

		private void OnShadowOffsetChanged(object sender, System.EventArgs e)
		{
			if (this.m_nUpdating != 0)
			{
				return;
			}
			int value = (int)this.m_ShadowOffsetNumeric.Value;
			this.m_Options.m_ShadowOffset = value;
		}

		private void OnShadowColorChanged(object sender, System.EventArgs e)
		{
			if (this.m_nUpdating != 0)
			{
				return;
			}
			System.Drawing.Color color = this.m_ShadowColorButton.Color;
			int value = (int)this.m_ShadowAlphaNumeric.Value;
			// Joins the chosen RGB with the current alpha, so that picking a colour keeps the
			// transparency already set.
			this.m_Options.m_ShadowColor = System.Drawing.Color.FromArgb(value, color);
		}

		private void OnShadowAlphaChanged(object sender, System.EventArgs e)
		{
			if (this.m_nUpdating != 0)
			{
				return;
			}
			int value = (int)this.m_ShadowAlphaNumeric.Value;
			// Changes only the alpha of the stored colour and keeps its RGB.
			this.m_Options.m_ShadowColor = System.Drawing.Color.FromArgb(value, this.m_Options.m_ShadowColor);
		}

		private void OnHasShadowCheckedChanged(object sender, System.EventArgs e)
		{
			if (this.m_nUpdating != 0)
			{
				return;
			}
			bool noShadow = !this.m_HasShadowCheck.Checked;
			this.m_Options.m_Shadow = !noShadow;
			// The offset, colour and alpha boxes are only editable while the shadow is on.
			this.m_ShadowOffsetNumeric.Enabled = !noShadow;
			this.m_ShadowColorButton.Enabled = !noShadow;
			this.m_ShadowAlphaNumeric.Enabled = !noShadow;
		}

		private void OnAnimationTypeChanged(object sender, System.EventArgs e)
		{
			if (this.m_nUpdating != 0)
			{
				return;
			}
			this.m_Options.m_Animation = (MenuAnimation)this.m_AnimationTypeCombo.SelectedIndex;
		}

		private void OnAnimationLengthChanged(object sender, System.EventArgs e)
		{
			if (this.m_nUpdating != 0)
			{
				return;
			}
			this.m_Options.m_AnimLength = (int)this.m_AnimationLengthNumeric.Value;
		}

		private void OnDropDownDelayChanged(object sender, System.EventArgs e)
		{
			if (this.m_nUpdating != 0)
			{
				return;
			}
			int value = (int)this.m_DropDownDelayNumeric.Value;
			// This runs on every ValueChanged, so each step of the up/down arrows is stored at
			// once.
			this.m_Options.m_DropDownDelay = value;
		}

		/// <summary>
		/// Builds the Shadow, Animation and Drop-down group boxes and attaches the change handlers,
		/// which is why UpdateFromOptions must guard its writes. Each new decimal(int[]) takes the
		/// four ints as the decimal's bits, with the first as the low 32 bits, so an array of {10,
		/// 0, 0, 0} is 10. The length box allows 50–500 in steps of 10 and starts at 50. The delay
		/// box starts at 100 and steps by 10.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resourceManager = new System.Resources.ResourceManager(typeof(NGlobalMenuOptionsPropertyPage));
			this.m_AnimationTypeCombo = new NComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.m_OffsetLabel = new System.Windows.Forms.Label();
			this.m_ShadowOffsetNumeric = new NNumericUpDown();
			this.m_ShadowGroupBox = new NGroupBox();
			this.m_ShadowAlphaNumeric = new NNumericUpDown();
			this.m_AlphaLabel = new System.Windows.Forms.Label();
			this.m_ShadowColorButton = new NColorButton();
			this.m_ColorLabel = new System.Windows.Forms.Label();
			this.m_HasShadowCheck = new NCheckBox();
			this.m_AnimationGroupBox = new NGroupBox();
			this.m_AnimationLengthNumeric = new NNumericUpDown();
			this.m_LengthLabel = new System.Windows.Forms.Label();
			this.m_DropDownGroupBox = new NGroupBox();
			this.m_DropDownDelayNumeric = new NNumericUpDown();
			this.m_DelayLabel = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.m_ShadowOffsetNumeric)).BeginInit();
			this.m_ShadowGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_ShadowAlphaNumeric)).BeginInit();
			this.m_AnimationGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_AnimationLengthNumeric)).BeginInit();
			this.m_DropDownGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_DropDownDelayNumeric)).BeginInit();
			this.SuspendLayout();
			this.m_AnimationTypeCombo.Items.AddRange(new object[]
			{
				resourceManager.GetObject("m_AnimationTypeCombo.Items"),
				resourceManager.GetObject("m_AnimationTypeCombo.Items1"),
				resourceManager.GetObject("m_AnimationTypeCombo.Items2"),
				resourceManager.GetObject("m_AnimationTypeCombo.Items3"),
				resourceManager.GetObject("m_AnimationTypeCombo.Items4")
			});
			this.m_AnimationTypeCombo.Location = new System.Drawing.Point(80, 16);
			this.m_AnimationTypeCombo.Name = "m_AnimationTypeCombo";
			this.m_AnimationTypeCombo.Size = new System.Drawing.Size(144, 22);
			this.m_AnimationTypeCombo.TabIndex = 0;
			this.m_AnimationTypeCombo.SelectedIndexChanged += new System.EventHandler(this.OnAnimationTypeChanged);
			this.label1.Location = new System.Drawing.Point(16, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(56, 24);
			this.label1.TabIndex = 0;
			this.label1.Text = "&Type:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_OffsetLabel.Location = new System.Drawing.Point(24, 16);
			this.m_OffsetLabel.Name = "label2";
			this.m_OffsetLabel.Size = new System.Drawing.Size(48, 24);
			this.m_OffsetLabel.TabIndex = 0;
			this.m_OffsetLabel.Text = "O&ffset:";
			this.m_OffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_ShadowOffsetNumeric.Location = new System.Drawing.Point(80, 16);
			int[] array = new int[4];
			array[0] = 10;
			this.m_ShadowOffsetNumeric.Maximum = new decimal(array);
			array = new int[4];
			array[0] = 1;
			this.m_ShadowOffsetNumeric.Minimum = new decimal(array);
			this.m_ShadowOffsetNumeric.Name = "m_ShadowOffsetNumeric";
			this.m_ShadowOffsetNumeric.Size = new System.Drawing.Size(80, 20);
			this.m_ShadowOffsetNumeric.TabIndex = 0;
			array = new int[4];
			array[0] = 1;
			this.m_ShadowOffsetNumeric.Value = new decimal(array);
			this.m_ShadowOffsetNumeric.ValueChanged += new System.EventHandler(this.OnShadowOffsetChanged);
			this.m_ShadowGroupBox.Controls.Add(this.m_ShadowAlphaNumeric);
			this.m_ShadowGroupBox.Controls.Add(this.m_AlphaLabel);
			this.m_ShadowGroupBox.Controls.Add(this.m_ShadowColorButton);
			this.m_ShadowGroupBox.Controls.Add(this.m_ColorLabel);
			this.m_ShadowGroupBox.Controls.Add(this.m_HasShadowCheck);
			this.m_ShadowGroupBox.Controls.Add(this.m_OffsetLabel);
			this.m_ShadowGroupBox.Controls.Add(this.m_ShadowOffsetNumeric);
			this.m_ShadowGroupBox.ImageIndex = 0;
			this.m_ShadowGroupBox.Location = new System.Drawing.Point(8, 8);
			this.m_ShadowGroupBox.Name = "nGroupBox1";
			this.m_ShadowGroupBox.Size = new System.Drawing.Size(232, 144);
			this.m_ShadowGroupBox.TabIndex = 0;
			this.m_ShadowGroupBox.TabStop = false;
			this.m_ShadowGroupBox.Text = "Shadow";
			this.m_ShadowAlphaNumeric.Location = new System.Drawing.Point(80, 80);
			int[] array2 = new int[4];
			array2[0] = 255;
			this.m_ShadowAlphaNumeric.Maximum = new decimal(array2);
			this.m_ShadowAlphaNumeric.Name = "m_ShadowAlphaNumeric";
			this.m_ShadowAlphaNumeric.Size = new System.Drawing.Size(80, 20);
			this.m_ShadowAlphaNumeric.TabIndex = 2;
			this.m_ShadowAlphaNumeric.ValueChanged += new System.EventHandler(this.OnShadowAlphaChanged);
			this.m_AlphaLabel.Location = new System.Drawing.Point(16, 80);
			this.m_AlphaLabel.Name = "label5";
			this.m_AlphaLabel.Size = new System.Drawing.Size(56, 24);
			this.m_AlphaLabel.TabIndex = 5;
			this.m_AlphaLabel.Text = "&Alpha:";
			this.m_AlphaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_ShadowColorButton.ArrowClickOptions = false;
			this.m_ShadowColorButton.Color = System.Drawing.Color.White;
			this.m_ShadowColorButton.Location = new System.Drawing.Point(80, 48);
			this.m_ShadowColorButton.Name = "m_ShadowColorButton";
			this.m_ShadowColorButton.Size = new System.Drawing.Size(80, 23);
			this.m_ShadowColorButton.TabIndex = 1;
			this.m_ShadowColorButton.ColorChanged += new System.EventHandler(this.OnShadowColorChanged);
			this.m_ColorLabel.Location = new System.Drawing.Point(24, 48);
			this.m_ColorLabel.Name = "label3";
			this.m_ColorLabel.Size = new System.Drawing.Size(48, 24);
			this.m_ColorLabel.TabIndex = 2;
			this.m_ColorLabel.Text = "&Color:";
			this.m_ColorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_HasShadowCheck.Location = new System.Drawing.Point(80, 112);
			this.m_HasShadowCheck.Name = "m_HasShadowCheck";
			this.m_HasShadowCheck.Size = new System.Drawing.Size(144, 24);
			this.m_HasShadowCheck.TabIndex = 3;
			this.m_HasShadowCheck.Text = "Has &Shadow";
			this.m_HasShadowCheck.CheckedChanged += new System.EventHandler(this.OnHasShadowCheckedChanged);
			this.m_AnimationGroupBox.Controls.Add(this.m_AnimationLengthNumeric);
			this.m_AnimationGroupBox.Controls.Add(this.m_LengthLabel);
			this.m_AnimationGroupBox.Controls.Add(this.label1);
			this.m_AnimationGroupBox.Controls.Add(this.m_AnimationTypeCombo);
			this.m_AnimationGroupBox.ImageIndex = 0;
			this.m_AnimationGroupBox.Location = new System.Drawing.Point(8, 160);
			this.m_AnimationGroupBox.Name = "nGroupBox2";
			this.m_AnimationGroupBox.Size = new System.Drawing.Size(232, 80);
			this.m_AnimationGroupBox.TabIndex = 1;
			this.m_AnimationGroupBox.TabStop = false;
			this.m_AnimationGroupBox.Text = "Animation";
			int[] array3 = new int[4];
			array3[0] = 10;
			this.m_AnimationLengthNumeric.Increment = new decimal(array3);
			this.m_AnimationLengthNumeric.Location = new System.Drawing.Point(80, 48);
			int[] array4 = new int[4];
			array4[0] = 500;
			this.m_AnimationLengthNumeric.Maximum = new decimal(array4);
			int[] array5 = new int[4];
			array5[0] = 50;
			this.m_AnimationLengthNumeric.Minimum = new decimal(array5);
			this.m_AnimationLengthNumeric.Name = "m_AnimationLengthNumeric";
			this.m_AnimationLengthNumeric.Size = new System.Drawing.Size(80, 20);
			this.m_AnimationLengthNumeric.TabIndex = 1;
			int[] array6 = new int[4];
			array6[0] = 50;
			this.m_AnimationLengthNumeric.Value = new decimal(array6);
			this.m_AnimationLengthNumeric.ValueChanged += new System.EventHandler(this.OnAnimationLengthChanged);
			this.m_LengthLabel.Location = new System.Drawing.Point(16, 48);
			this.m_LengthLabel.Name = "label4";
			this.m_LengthLabel.Size = new System.Drawing.Size(56, 24);
			this.m_LengthLabel.TabIndex = 2;
			this.m_LengthLabel.Text = "&Length:";
			this.m_LengthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_DropDownGroupBox.Controls.Add(this.m_DropDownDelayNumeric);
			this.m_DropDownGroupBox.Controls.Add(this.m_DelayLabel);
			this.m_DropDownGroupBox.ImageIndex = 0;
			this.m_DropDownGroupBox.Location = new System.Drawing.Point(8, 248);
			this.m_DropDownGroupBox.Name = "nGroupBox3";
			this.m_DropDownGroupBox.Size = new System.Drawing.Size(232, 56);
			this.m_DropDownGroupBox.TabIndex = 2;
			this.m_DropDownGroupBox.TabStop = false;
			this.m_DropDownGroupBox.Text = "Drop-down";
			int[] array7 = new int[4];
			array7[0] = 10;
			this.m_DropDownDelayNumeric.Increment = new decimal(array7);
			this.m_DropDownDelayNumeric.Location = new System.Drawing.Point(80, 16);
			int[] array8 = new int[4];
			array8[0] = 1000;
			this.m_DropDownDelayNumeric.Maximum = new decimal(array8);
			int[] array9 = new int[4];
			array9[0] = 100;
			this.m_DropDownDelayNumeric.Minimum = new decimal(array9);
			this.m_DropDownDelayNumeric.Name = "m_DropDownDelayNumeric";
			this.m_DropDownDelayNumeric.Size = new System.Drawing.Size(80, 20);
			this.m_DropDownDelayNumeric.TabIndex = 1;
			int[] array10 = new int[4];
			array10[0] = 100;
			this.m_DropDownDelayNumeric.Value = new decimal(array10);
			this.m_DropDownDelayNumeric.ValueChanged += new System.EventHandler(this.OnDropDownDelayChanged);
			this.m_DelayLabel.Location = new System.Drawing.Point(16, 16);
			this.m_DelayLabel.Name = "label6";
			this.m_DelayLabel.Size = new System.Drawing.Size(56, 24);
			this.m_DelayLabel.TabIndex = 2;
			this.m_DelayLabel.Text = "&Delay:";
			this.m_DelayLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			base.Controls.Add(this.m_DropDownGroupBox);
			base.Controls.Add(this.m_AnimationGroupBox);
			base.Controls.Add(this.m_ShadowGroupBox);
			base.Name = "NGlobalMenuOptionsPropertyPage";
			base.Size = new System.Drawing.Size(248, 312);
			((System.ComponentModel.ISupportInitialize)(this.m_ShadowOffsetNumeric)).EndInit();
			this.m_ShadowGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_ShadowAlphaNumeric)).EndInit();
			this.m_AnimationGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_AnimationLengthNumeric)).EndInit();
			this.m_DropDownGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_DropDownDelayNumeric)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
