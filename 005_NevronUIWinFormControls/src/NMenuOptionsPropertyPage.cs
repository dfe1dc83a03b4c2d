/*
 * Edits an NMenuOptions object in place through WinForms controls. LoadContent copies the options'
 * sizes, flags and background-image settings into the controls, and each change handler writes its
 * control's value straight back to the same object. The two share m_UpdateCount: LoadContent
 * raises it while filling the controls, so the change events that filling fires return early and
 * write nothing back. Handlers that touch the background image also refresh the preview label,
 * whose Paint handler draws that image. m_Options must be set before LoadContent or any handler
 * runs.
 */
namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NMenuOptionsPropertyPage.
	/// </summary>
	class NMenuOptionsPropertyPage : NPropertyPage
	{
		#region internal int m_UpdateCount;

		/// <summary>
		/// Nonzero while LoadContent is copying options into the controls; every change handler
		/// except the button clicks checks it and returns early.
		/// </summary>
		internal int m_UpdateCount;

		#endregion

		#region private System.ComponentModel.Container components = null;

		private System.ComponentModel.Container components = null;

		#endregion

		#region Constructors

		/// <summary>
		/// Default constructor
		/// </summary>
		internal NMenuOptionsPropertyPage()
		{
			InitializeComponent();

			m_UpdateCount = 0;
			m_sDescription = "Edit Child Menu Options";
		}
		/// <summary>
		/// Constructor which takes the menu options to be associated with the property page
		/// </summary>
		/// <param name="options" type="NMenuOptions">
		/// <para>Specifies the menu options to be associated with the property page</para>
		/// </param>
		internal NMenuOptionsPropertyPage(NMenuOptions options):this()
		{m_Options = options;}
		#endregion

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
   
		#region Methods
		/// <summary>
		/// Raises m_UpdateCount around all control assignments, so each ValueChanged,
		/// CheckedChanged or SelectedIndexChanged event fired here is ignored.
		/// </summary>
		protected internal override void LoadContent()
		{
			m_UpdateCount++;

			this.m_AlphaNumericUpDown.Value = (decimal)m_Options.m_BackgroundImageInfo.fAlpha;
			this.m_ImageSpaceCheckBox.Checked = m_Options.ImageSpace;
			this.m_ImageAndCheckCheckBox.Checked = m_Options.ImageAndCheck;
			this.m_GrayScaleCheckBox.Checked = m_Options.m_BackgroundImageInfo.bGrayScale;
			this.m_ColumnOnLeftCheckBox.Checked = m_Options.ColumnOnLeft;
			this.m_ImageWidthNumericUpDown.Value = (decimal)m_Options.m_szImageSize.Width;
			this.m_ImageHeightNumericUpDown.Value = (decimal)m_Options.m_szImageSize.Height;
			this.m_CommandWidthNumericUpDown.Value = (decimal)m_Options.m_szCommandSize.Width;
			this.m_CommandHeightNumericUpDown.Value = (decimal)m_Options.m_szCommandSize.Height;

			// Clearing first lets repeated loads refill the list without duplicate entries, and
			// SelectedItem then picks the entry equal to the stored mode.
			this.m_DrawModeComboBox.Items.Clear();

			foreach(object mode in System.Enum.GetValues(typeof(ImageDrawMode)))
			{this.m_DrawModeComboBox.Items.Add(mode);}
			this.m_DrawModeComboBox.SelectedItem = m_Options.m_BackgroundImageInfo.mode;

			m_UpdateCount--;

			// Repaints the preview only after the counter drops, once all loaded values are in
			// place.
			this.m_PreviewLabel.Refresh();
		}

		#endregion

		#region Event handling
		private void OnColumnOnLeftCheckedChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			m_Options.ColumnOnLeft = this.m_ColumnOnLeftCheckBox.Checked;
		}
		private void OnImageSpaceCheckedChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			m_Options.ImageSpace = this.m_ImageSpaceCheckBox.Checked;
		}
		private void OnImageAndCheckCheckedChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			m_Options.ImageAndCheck = this.m_ImageAndCheckCheckBox.Checked;
		}
		private void OnDrawModeSelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			m_Options.BackgroundImageInfo.mode = (ImageDrawMode)this.m_DrawModeComboBox.SelectedItem;
			this.m_PreviewLabel.Refresh();
		}

		private void OnSetImageClick(object sender, System.EventArgs e)
		{
			System.Windows.Forms.OpenFileDialog file_dlg = new System.Windows.Forms.OpenFileDialog();
			file_dlg.Title = "Select Image:";
			file_dlg.Filter = NUIManager.AllImageFilesFilter;

			file_dlg.RestoreDirectory = true;
			file_dlg.Multiselect = false;

			if(file_dlg.ShowDialog() != System.Windows.Forms.DialogResult.OK)
			{return;}

			// Image.FromFile throws if the chosen file cannot be read as an image; otherwise the
			// new image replaces the stored one before the preview repaints.
			m_Options.m_BackgroundImageInfo.img = System.Drawing.Image.FromFile(file_dlg.FileName);
			this.m_PreviewLabel.Refresh();
		}
		private void OnClearImageClick(object sender, System.EventArgs e)
		{
			// No m_UpdateCount check is needed here, because LoadContent never raises button
			// clicks.
			m_Options.m_BackgroundImageInfo.img = null;
			this.m_PreviewLabel.Refresh();
		}
		private void OnAlphaValueChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			// The spinner has one decimal place, a 0.1 increment and a maximum of 1, so alpha is
			// stored as a float in 0.1 steps, such as 0.7.
			m_Options.m_BackgroundImageInfo.fAlpha = (float)this.m_AlphaNumericUpDown.Value;
			this.m_PreviewLabel.Refresh();
		}

		private void OnGrayScaleCheckedChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			m_Options.m_BackgroundImageInfo.bGrayScale = this.m_GrayScaleCheckBox.Checked;
			this.m_PreviewLabel.Refresh();
		}

		private void OnImageSizeValueChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			// Width and height spinners share this handler and rebuild the whole Size from both;
			// width 24 with height 16 stores Size(24,16).
			int w = (int)this.m_ImageWidthNumericUpDown.Value;
			int h = (int)this.m_ImageHeightNumericUpDown.Value;

			m_Options.ImageSize = new System.Drawing.Size(w,h);
		}
		private void OnCommandSizeValueChanged(object sender, System.EventArgs e)
		{
			if(m_UpdateCount != 0)
			{return;}

			int w = (int)this.m_CommandWidthNumericUpDown.Value;
			int h = (int)this.m_CommandHeightNumericUpDown.Value;

			m_Options.CommandSize = new System.Drawing.Size(w,h);
		}

		private void OnPreviewPaint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// Without background-image info there is nothing to draw, so the label stays blank.
			if(m_Options.m_BackgroundImageInfo == null)
			{return;}

			System.Drawing.Rectangle rect = this.m_PreviewLabel.ClientRectangle;

			// Overwrites the shared info's draw rectangle with the label's client area on every
			// paint before passing it to the renderer.
			m_Options.m_BackgroundImageInfo.rDrawRect = rect;
			NUIRenderer.DrawImage(e.Graphics, m_Options.m_BackgroundImageInfo);
		}
		

		/// <summary>
		/// Edits the existing palette if there is one, otherwise a new NUIPalette that is kept only
		/// if the editor returns OK.
		/// </summary>
		private void OnPaletteClick(object sender, System.EventArgs e)
		{
			NPalette palette;

			if(m_Options.m_Palette != null)
			{palette = m_Options.m_Palette;}
			else
			{palette = new NUIPalette();}

			if(palette.ShowEditor() != System.Windows.Forms.DialogResult.OK)
			{return;}

			// Only a newly created palette needs attaching, because an existing one is already
			// referenced by the options.
			if(m_Options.m_Palette == null)
			{m_Options.m_Palette = palette;}
		}

		#endregion Event handling

		#region Code outlining information

		#region InitializeComponent()
		/// <summary>
		/// Builds and wires the controls. Image-size spinners range from 16 to 300, command-size
		/// spinners from 20 to 500, and both pairs start at their minimum.
		/// </summary>
		private void InitializeComponent()
		{
			this.m_ColumnOnLeftCheckBox = new NCheckBox();
			this.m_ImageSpaceCheckBox = new NCheckBox();
			this.m_ImageAndCheckCheckBox = new NCheckBox();
			this.m_BackgroundImageGroupBox = new NGroupBox();
			this.m_PreviewLabel = new System.Windows.Forms.Label();
			this.m_ClearImageButton = new NButton();
			this.label1 = new System.Windows.Forms.Label();
			this.m_GrayScaleCheckBox = new NCheckBox();
			this.m_SetImageButton = new NButton();
			this.m_DrawModeComboBox = new NComboBox();
			this.m_DrawModeLabel = new System.Windows.Forms.Label();
			this.m_AlphaNumericUpDown = new NNumericUpDown();
			this.m_StandardGroupBox = new NGroupBox();
			this.m_CommandSizeGroupBox = new NGroupBox();
			this.m_CommandHeightLabel = new System.Windows.Forms.Label();
			this.m_CommandHeightNumericUpDown = new NNumericUpDown();
			this.m_CommandWidthLabel = new System.Windows.Forms.Label();
			this.m_CommandWidthNumericUpDown = new NNumericUpDown();
			this.m_ImageSizeGroupBox = new NGroupBox();
			this.m_ImageHeightLabel = new System.Windows.Forms.Label();
			this.m_ImageHeightNumericUpDown = new NNumericUpDown();
			this.m_ImageWidthLabel = new System.Windows.Forms.Label();
			this.m_ImageWidthNumericUpDown = new NNumericUpDown();
			this.m_PaletteButton = new NButton();
			this.m_ClearPaletteButton = new NButton();
			this.m_BackgroundImageGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_AlphaNumericUpDown)).BeginInit();
			this.m_StandardGroupBox.SuspendLayout();
			this.m_CommandSizeGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_CommandHeightNumericUpDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_CommandWidthNumericUpDown)).BeginInit();
			this.m_ImageSizeGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_ImageHeightNumericUpDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_ImageWidthNumericUpDown)).BeginInit();
			this.SuspendLayout();
			// 
			// m_ColumnOnLeftCheckBox
			// 
			this.m_ColumnOnLeftCheckBox.Location = new System.Drawing.Point(240, 112);
			this.m_ColumnOnLeftCheckBox.Name = "m_ColumnOnLeftCheckBox";
			this.m_ColumnOnLeftCheckBox.Size = new System.Drawing.Size(96, 24);
			this.m_ColumnOnLeftCheckBox.TabIndex = 4;
			this.m_ColumnOnLeftCheckBox.Text = "Column On Left";
			this.m_ColumnOnLeftCheckBox.CheckedChanged += new System.EventHandler(this.OnColumnOnLeftCheckedChanged);
			// 
			// m_ImageSpaceCheckBox
			// 
			this.m_ImageSpaceCheckBox.Location = new System.Drawing.Point(24, 112);
			this.m_ImageSpaceCheckBox.Name = "m_ImageSpaceCheckBox";
			this.m_ImageSpaceCheckBox.Size = new System.Drawing.Size(88, 24);
			this.m_ImageSpaceCheckBox.TabIndex = 2;
			this.m_ImageSpaceCheckBox.Text = "Image Space";
			this.m_ImageSpaceCheckBox.CheckedChanged += new System.EventHandler(this.OnImageSpaceCheckedChanged);
			// 
			// m_ImageAndCheckCheckBox
			// 
			this.m_ImageAndCheckCheckBox.Location = new System.Drawing.Point(120, 112);
			this.m_ImageAndCheckCheckBox.Name = "m_ImageAndCheckCheckBox";
			this.m_ImageAndCheckCheckBox.Size = new System.Drawing.Size(112, 24);
			this.m_ImageAndCheckCheckBox.TabIndex = 3;
			this.m_ImageAndCheckCheckBox.Text = "Image And Check";
			this.m_ImageAndCheckCheckBox.CheckedChanged += new System.EventHandler(this.OnImageAndCheckCheckedChanged);
			// 
			// m_BackgroundImageGroupBox
			// 
			this.m_BackgroundImageGroupBox.Controls.Add(this.m_PreviewLabel);
			this.m_BackgroundImageGroupBox.Controls.Add(this.m_ClearImageButton);
			this.m_BackgroundImageGroupBox.Controls.Add(this.label1);
			this.m_BackgroundImageGroupBox.Controls.Add(this.m_GrayScaleCheckBox);
			this.m_BackgroundImageGroupBox.Controls.Add(this.m_SetImageButton);
			this.m_BackgroundImageGroupBox.Controls.Add(this.m_DrawModeComboBox);
			this.m_BackgroundImageGroupBox.Controls.Add(this.m_DrawModeLabel);
			this.m_BackgroundImageGroupBox.Controls.Add(this.m_AlphaNumericUpDown);
			this.m_BackgroundImageGroupBox.ImageIndex = 0;
			this.m_BackgroundImageGroupBox.Location = new System.Drawing.Point(8, 168);
			this.m_BackgroundImageGroupBox.Name = "nGroupBox1";
			this.m_BackgroundImageGroupBox.Size = new System.Drawing.Size(352, 232);
			this.m_BackgroundImageGroupBox.TabIndex = 1;
			this.m_BackgroundImageGroupBox.TabStop = false;
			this.m_BackgroundImageGroupBox.Text = "Background Image";
			// 
			// m_PreviewLabel
			// 
			this.m_PreviewLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.m_PreviewLabel.Location = new System.Drawing.Point(208, 112);
			this.m_PreviewLabel.Name = "m_PreviewLabel";
			this.m_PreviewLabel.Size = new System.Drawing.Size(128, 112);
			this.m_PreviewLabel.TabIndex = 23;
			this.m_PreviewLabel.Paint += new System.Windows.Forms.PaintEventHandler(this.OnPreviewPaint);
			// 
			// m_ClearImageButton
			// 
			this.m_ClearImageButton.Location = new System.Drawing.Point(120, 144);
			this.m_ClearImageButton.Name = "m_ClearImageButton";
			this.m_ClearImageButton.Size = new System.Drawing.Size(80, 24);
			this.m_ClearImageButton.TabIndex = 22;
			this.m_ClearImageButton.Text = "Clear Image...";
			this.m_ClearImageButton.Click += new System.EventHandler(this.OnClearImageClick);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(56, 56);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(56, 24);
			this.label1.TabIndex = 21;
			this.label1.Text = "Alpha:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// m_GrayScaleCheckBox
			// 
			this.m_GrayScaleCheckBox.Location = new System.Drawing.Point(120, 80);
			this.m_GrayScaleCheckBox.Name = "m_GrayScaleCheckBox";
			this.m_GrayScaleCheckBox.Size = new System.Drawing.Size(96, 24);
			this.m_GrayScaleCheckBox.TabIndex = 2;
			this.m_GrayScaleCheckBox.Text = "Gray Scale";
			this.m_GrayScaleCheckBox.CheckedChanged += new System.EventHandler(this.OnGrayScaleCheckedChanged);
			// 
			// m_SetImageButton
			// 
			this.m_SetImageButton.Location = new System.Drawing.Point(120, 112);
			this.m_SetImageButton.Name = "m_SetImageButton";
			this.m_SetImageButton.Size = new System.Drawing.Size(80, 24);
			this.m_SetImageButton.TabIndex = 3;
			this.m_SetImageButton.Text = "Set Image...";
			this.m_SetImageButton.Click += new System.EventHandler(this.OnSetImageClick);
			// 
			// m_DrawModeComboBox
			// 
			this.m_DrawModeComboBox.ListProperties.ColumnOnLeft = false;
			this.m_DrawModeComboBox.Location = new System.Drawing.Point(120, 24);
			this.m_DrawModeComboBox.Name = "m_DrawModeComboBox";
			this.m_DrawModeComboBox.Size = new System.Drawing.Size(136, 22);
			this.m_DrawModeComboBox.TabIndex = 0;
			this.m_DrawModeComboBox.SelectedIndexChanged += new System.EventHandler(this.OnDrawModeSelectedIndexChanged);
			// 
			// label5
			// 
			this.m_DrawModeLabel.Location = new System.Drawing.Point(8, 24);
			this.m_DrawModeLabel.Name = "label5";
			this.m_DrawModeLabel.Size = new System.Drawing.Size(104, 24);
			this.m_DrawModeLabel.TabIndex = 16;
			this.m_DrawModeLabel.Text = "Draw Image Mode:";
			this.m_DrawModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// m_AlphaNumericUpDown
			// 
			this.m_AlphaNumericUpDown.DecimalPlaces = 1;
			this.m_AlphaNumericUpDown.Increment = new System.Decimal(new int[] {
			1,
			0,
			0,
			65536});
			this.m_AlphaNumericUpDown.Location = new System.Drawing.Point(120, 56);
			this.m_AlphaNumericUpDown.Maximum = new System.Decimal(new int[] {
			1,
			0,
			0,
			0});
			this.m_AlphaNumericUpDown.Name = "m_AlphaNumericUpDown";
			this.m_AlphaNumericUpDown.Size = new System.Drawing.Size(80, 20);
			this.m_AlphaNumericUpDown.TabIndex = 1;
			this.m_AlphaNumericUpDown.ValueChanged += new System.EventHandler(this.OnAlphaValueChanged);
			// 
			// m_StandardGroupBox
			// 
			this.m_StandardGroupBox.Controls.Add(this.m_CommandSizeGroupBox);
			this.m_StandardGroupBox.Controls.Add(this.m_ImageSizeGroupBox);
			this.m_StandardGroupBox.Controls.Add(this.m_ImageSpaceCheckBox);
			this.m_StandardGroupBox.Controls.Add(this.m_ColumnOnLeftCheckBox);
			this.m_StandardGroupBox.Controls.Add(this.m_ImageAndCheckCheckBox);
			this.m_StandardGroupBox.ImageIndex = 0;
			this.m_StandardGroupBox.Location = new System.Drawing.Point(8, 8);
			this.m_StandardGroupBox.Name = "nGroupBox2";
			this.m_StandardGroupBox.Size = new System.Drawing.Size(352, 144);
			this.m_StandardGroupBox.TabIndex = 0;
			this.m_StandardGroupBox.TabStop = false;
			this.m_StandardGroupBox.Text = "Standard";
			// 
			// m_CommandSizeGroupBox
			// 
			this.m_CommandSizeGroupBox.Controls.Add(this.m_CommandHeightLabel);
			this.m_CommandSizeGroupBox.Controls.Add(this.m_CommandHeightNumericUpDown);
			this.m_CommandSizeGroupBox.Controls.Add(this.m_CommandWidthLabel);
			this.m_CommandSizeGroupBox.Controls.Add(this.m_CommandWidthNumericUpDown);
			this.m_CommandSizeGroupBox.ImageIndex = 0;
			this.m_CommandSizeGroupBox.Location = new System.Drawing.Point(184, 24);
			this.m_CommandSizeGroupBox.Name = "nGroupBox4";
			this.m_CommandSizeGroupBox.Size = new System.Drawing.Size(152, 80);
			this.m_CommandSizeGroupBox.TabIndex = 1;
			this.m_CommandSizeGroupBox.TabStop = false;
			this.m_CommandSizeGroupBox.Text = "Command Size";
			// 
			// label4
			// 
			this.m_CommandHeightLabel.Location = new System.Drawing.Point(16, 48);
			this.m_CommandHeightLabel.Name = "label4";
			this.m_CommandHeightLabel.Size = new System.Drawing.Size(40, 20);
			this.m_CommandHeightLabel.TabIndex = 23;
			this.m_CommandHeightLabel.Text = "Height:";
			this.m_CommandHeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// m_CommandHeightNumericUpDown
			// 
			this.m_CommandHeightNumericUpDown.Location = new System.Drawing.Point(64, 48);
			this.m_CommandHeightNumericUpDown.Maximum = new System.Decimal(new int[] {
			500,
			0,
			0,
			0});
			this.m_CommandHeightNumericUpDown.Minimum = new System.Decimal(new int[] {
			20,
			0,
			0,
			0});
			this.m_CommandHeightNumericUpDown.Name = "m_CommandHeightNumericUpDown";
			this.m_CommandHeightNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.m_CommandHeightNumericUpDown.TabIndex = 1;
			this.m_CommandHeightNumericUpDown.Value = new System.Decimal(new int[] {
			20,
			0,
			0,
			0});
			this.m_CommandHeightNumericUpDown.ValueChanged += new System.EventHandler(this.OnCommandSizeValueChanged);
			// 
			// label6
			// 
			this.m_CommandWidthLabel.Location = new System.Drawing.Point(16, 24);
			this.m_CommandWidthLabel.Name = "label6";
			this.m_CommandWidthLabel.Size = new System.Drawing.Size(40, 20);
			this.m_CommandWidthLabel.TabIndex = 17;
			this.m_CommandWidthLabel.Text = "Width:";
			this.m_CommandWidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// m_CommandWidthNumericUpDown
			// 
			this.m_CommandWidthNumericUpDown.Location = new System.Drawing.Point(64, 24);
			this.m_CommandWidthNumericUpDown.Maximum = new System.Decimal(new int[] {
			500,
			0,
			0,
			0});
			this.m_CommandWidthNumericUpDown.Minimum = new System.Decimal(new int[] {
			20,
			0,
			0,
			0});
			this.m_CommandWidthNumericUpDown.Name = "m_CommandWidthNumericUpDown";
			this.m_CommandWidthNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.m_CommandWidthNumericUpDown.TabIndex = 0;
			this.m_CommandWidthNumericUpDown.Value = new System.Decimal(new int[] {
			20,
			0,
			0,
			0});
			this.m_CommandWidthNumericUpDown.ValueChanged += new System.EventHandler(this.OnCommandSizeValueChanged);
			// 
			// m_ImageSizeGroupBox
			// 
			this.m_ImageSizeGroupBox.Controls.Add(this.m_ImageHeightLabel);
			this.m_ImageSizeGroupBox.Controls.Add(this.m_ImageHeightNumericUpDown);
			this.m_ImageSizeGroupBox.Controls.Add(this.m_ImageWidthLabel);
			this.m_ImageSizeGroupBox.Controls.Add(this.m_ImageWidthNumericUpDown);
			this.m_ImageSizeGroupBox.ImageIndex = 0;
			this.m_ImageSizeGroupBox.Location = new System.Drawing.Point(24, 24);
			this.m_ImageSizeGroupBox.Name = "nGroupBox3";
			this.m_ImageSizeGroupBox.Size = new System.Drawing.Size(152, 80);
			this.m_ImageSizeGroupBox.TabIndex = 0;
			this.m_ImageSizeGroupBox.TabStop = false;
			this.m_ImageSizeGroupBox.Text = "Image Size";
			// 
			// label3
			// 
			this.m_ImageHeightLabel.Location = new System.Drawing.Point(16, 48);
			this.m_ImageHeightLabel.Name = "label3";
			this.m_ImageHeightLabel.Size = new System.Drawing.Size(40, 20);
			this.m_ImageHeightLabel.TabIndex = 23;
			this.m_ImageHeightLabel.Text = "Height:";
			this.m_ImageHeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// m_ImageHeightNumericUpDown
			// 
			this.m_ImageHeightNumericUpDown.Location = new System.Drawing.Point(64, 48);
			this.m_ImageHeightNumericUpDown.Maximum = new System.Decimal(new int[] {
			300,
			0,
			0,
			0});
			this.m_ImageHeightNumericUpDown.Minimum = new System.Decimal(new int[] {
			16,
			0,
			0,
			0});
			this.m_ImageHeightNumericUpDown.Name = "m_ImageHeightNumericUpDown";
			this.m_ImageHeightNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.m_ImageHeightNumericUpDown.TabIndex = 1;
			this.m_ImageHeightNumericUpDown.Value = new System.Decimal(new int[] {
			16,
			0,
			0,
			0});
			this.m_ImageHeightNumericUpDown.ValueChanged += new System.EventHandler(this.OnImageSizeValueChanged);
			// 
			// label2
			// 
			this.m_ImageWidthLabel.Location = new System.Drawing.Point(16, 24);
			this.m_ImageWidthLabel.Name = "label2";
			this.m_ImageWidthLabel.Size = new System.Drawing.Size(40, 20);
			this.m_ImageWidthLabel.TabIndex = 17;
			this.m_ImageWidthLabel.Text = "Width:";
			this.m_ImageWidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// m_ImageWidthNumericUpDown
			// 
			this.m_ImageWidthNumericUpDown.Location = new System.Drawing.Point(64, 24);
			this.m_ImageWidthNumericUpDown.Maximum = new System.Decimal(new int[] {
			300,
			0,
			0,
			0});
			this.m_ImageWidthNumericUpDown.Minimum = new System.Decimal(new int[] {
			16,
			0,
			0,
			0});
			this.m_ImageWidthNumericUpDown.Name = "m_ImageWidthNumericUpDown";
			this.m_ImageWidthNumericUpDown.Size = new System.Drawing.Size(72, 20);
			this.m_ImageWidthNumericUpDown.TabIndex = 0;
			this.m_ImageWidthNumericUpDown.Value = new System.Decimal(new int[] {
			16,
			0,
			0,
			0});
			this.m_ImageWidthNumericUpDown.ValueChanged += new System.EventHandler(this.OnImageSizeValueChanged);
			// 
			// m_PaletteButton
			// 
			this.m_PaletteButton.Location = new System.Drawing.Point(272, 408);
			this.m_PaletteButton.Name = "m_PaletteButton";
			this.m_PaletteButton.Size = new System.Drawing.Size(88, 24);
			this.m_PaletteButton.TabIndex = 24;
			this.m_PaletteButton.Text = "Palette...";
			this.m_PaletteButton.Click += new System.EventHandler(this.OnPaletteClick);
			// 
			// m_ClearPaletteButton
			// 
			this.m_ClearPaletteButton.Location = new System.Drawing.Point(176, 408);
			this.m_ClearPaletteButton.Name = "m_ClearPaletteButton";
			this.m_ClearPaletteButton.Size = new System.Drawing.Size(88, 24);
			this.m_ClearPaletteButton.TabIndex = 25;
			this.m_ClearPaletteButton.Text = "Clear Palette";
			this.m_ClearPaletteButton.Click += new System.EventHandler(this.OnClearPaletteClick);
			// 
			// NMenuOptionsPropertyPage
			// 
			this.Controls.Add(this.m_ClearPaletteButton);
			this.Controls.Add(this.m_StandardGroupBox);
			this.Controls.Add(this.m_BackgroundImageGroupBox);
			this.Controls.Add(this.m_PaletteButton);
			this.Name = "NMenuOptionsPropertyPage";
			this.Size = new System.Drawing.Size(368, 440);
			this.m_BackgroundImageGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_AlphaNumericUpDown)).EndInit();
			this.m_StandardGroupBox.ResumeLayout(false);
			this.m_CommandSizeGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_CommandHeightNumericUpDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_CommandWidthNumericUpDown)).EndInit();
			this.m_ImageSizeGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_ImageHeightNumericUpDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_ImageWidthNumericUpDown)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region Event handling
		/// <summary>
		/// Disposes and clears the palette, so the next Palette click starts from a fresh
		/// NUIPalette.
		/// </summary>
		private void OnClearPaletteClick(object sender, System.EventArgs e)
		{
			if(m_Options.m_Palette == null)
			{return;}

			m_Options.m_Palette.Dispose();
			m_Options.m_Palette = null;
		}
		#endregion Event handling

		#endregion


		#region Variables
        /// <summary>
        /// The object every handler writes to, set by the options constructor. The default
        /// constructor leaves it null.
        /// </summary>
        internal NMenuOptions m_Options;
		private NGroupBox m_BackgroundImageGroupBox;
		private NGroupBox m_StandardGroupBox;
		private NComboBox m_DrawModeComboBox;
		private System.Windows.Forms.Label m_DrawModeLabel;
        private NCheckBox m_GrayScaleCheckBox;
		private NNumericUpDown m_AlphaNumericUpDown;
		private System.Windows.Forms.Label label1;
        private NCheckBox m_ColumnOnLeftCheckBox;
		private NCheckBox m_ImageSpaceCheckBox;
		private NCheckBox m_ImageAndCheckCheckBox;
		private NGroupBox m_ImageSizeGroupBox;
		private System.Windows.Forms.Label m_ImageWidthLabel;
		private NNumericUpDown m_ImageWidthNumericUpDown;
		private System.Windows.Forms.Label m_ImageHeightLabel;
		private NNumericUpDown m_ImageHeightNumericUpDown;
		private NGroupBox m_CommandSizeGroupBox;
		private System.Windows.Forms.Label m_CommandHeightLabel;
		private NNumericUpDown m_CommandHeightNumericUpDown;
		private System.Windows.Forms.Label m_CommandWidthLabel;
		private NNumericUpDown m_CommandWidthNumericUpDown;
        private NButton m_SetImageButton;
		private NButton m_ClearImageButton;
		private System.Windows.Forms.Label m_PreviewLabel;
		private NButton m_PaletteButton;
		private NButton m_ClearPaletteButton;
		#endregion

	}
}
