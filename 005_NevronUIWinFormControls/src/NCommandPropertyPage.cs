/*
 * Lets the user edit one command's properties through combo boxes, check boxes and a text box.
 * SetCommand copies the command's values into the controls, then calls UpdateImageLists to rebuild
 * the three image index lists. While either method writes to the controls, it raises m_nUpdating
 * so the change handlers ignore those writes. At other times each handler copies its control's
 * value straight back into the command's properties. Text is applied only when Set Text is
 * clicked, and while that button is enabled it serves as the form's accept button.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommandPropertyPage

	internal class NCommandPropertyPage : Nevron.UI.WinForm.Controls.NPropertyPage
	{
		#region Constructors and Destructor

		internal NCommandPropertyPage()
		{
			InitializeComponent();

			this.m_nUpdating = 0;

			// SetCommand and OnStyleChanged treat the selected index as the CommandStyle value
			// itself, so these items must stay in the enum's value order starting at zero.
			styleCombo.FillFromEnum(typeof(CommandStyle), false);
			// The handler casts SelectedItem to ShowArrowStyle, so this list is read by item value
			// rather than by position.
			showArrowStyleCombo.FillFromEnum(typeof(ShowArrowStyle), false);
		}

		Container components = null;

		protected override void Dispose(bool disposing)
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}

			base.Dispose(disposing);
		}

		#endregion

		#region Public methods

		/// <summary>
		/// A null command hides the page and leaves m_Command null, which the guarded handlers
		/// check before touching it.
		/// </summary>
		internal void SetCommand(Nevron.UI.WinForm.Controls.NCommand comm)
		{
			this.m_Command = comm;
			if(comm == null)
			{
				this.Visible = false;
				return;
			}

			this.Visible = true;
			// Setting the controls below raises their change events, and the counter stops those
			// events from writing the same values back into the command.
			m_nUpdating ++;

			beginGroupCheckBox.Checked = comm.m_Properties.BeginGroup;
			selectableCheckBox.Checked = comm.m_Properties.Selectable;
			fadeImageCheckBox.Checked = m_Command.m_Properties.FadeImage;
			imageShadowCheckBox.Checked = m_Command.m_Properties.ImageShadow;

			styleCombo.SelectedIndex = (int)comm.m_Properties.Style;

			showArrowStyleCombo.SelectedItem = comm.m_Properties.ShowArrowStyle;

			textBox.Text = comm.m_Properties.m_sText;
			// Assigning the text above runs OnTextBoxTextChanged first. The button is then forced
			// off because the box now matches the stored text.
			setTextButton.Enabled = false;

			// Menu Options is enabled only when the command has child commands.
			menuOptionsButton.Enabled = m_Command.m_Commands.Count > 0;
			menuCenteredTextCheckBox.Checked = comm.m_Properties.MenuCenteredText;

			this.UpdateImageLists();

			m_nUpdating --;
		}

		/// <summary>
		/// Each list gets a "(none)" entry at position 0 standing for index -1, followed by one
		/// entry per image. This makes combo position equal image index + 1.
		/// </summary>
		internal void UpdateImageLists()
		{
			m_nUpdating ++;

			imageIndexCombo.Items.Clear();
			selectedImageIndexCombo.Items.Clear();
			pressedImageIndexCombo.Items.Clear();

			// With no image list, the combos stay empty and disabled. The counter is lowered
			// before this early return so it stays balanced.
			if(m_Command.m_Properties.m_ImageList == null)
			{
				imageIndexCombo.Enabled = false;
				selectedImageIndexCombo.Enabled = false;
				pressedImageIndexCombo.Enabled = false;
				m_nUpdating --;
				return;
			}

			imageIndexCombo.Enabled = true;
			selectedImageIndexCombo.Enabled = true;
			pressedImageIndexCombo.Enabled = true;
			imageIndexCombo.ImageList = m_Command.m_Properties.m_ImageList;
			selectedImageIndexCombo.ImageList = m_Command.m_Properties.m_ImageList;
			pressedImageIndexCombo.ImageList = m_Command.m_Properties.m_ImageList;
			imageIndexCombo.Items.Add(new NListBoxItem(
									 -1,
									 "(none)",
									 false));
			selectedImageIndexCombo.Items.Add(new NListBoxItem(
									-1, 
									"(none)", 
									false));
			pressedImageIndexCombo.Items.Add(new NListBoxItem(
									-1, 
									"(none)", 
									false));

			for(int idx = 0; idx < m_Command.m_Properties.m_ImageList.Images.Count; idx ++)
			{
				NListBoxItem item = new NListBoxItem(idx, idx.ToString(), false);
				imageIndexCombo.Items.Add(item);
				selectedImageIndexCombo.Items.Add(item);
				pressedImageIndexCombo.Items.Add(item);
			}

			// Example: ImageIndex 2 selects position 3, and ImageIndex -1 selects "(none)" at
			// position 0.
			imageIndexCombo.SelectedIndex = m_Command.m_Properties.ImageIndex + 1;
			selectedImageIndexCombo.SelectedIndex = m_Command.m_Properties.SelectedImageIndex + 1;
			pressedImageIndexCombo.SelectedIndex = m_Command.m_Properties.PressedImageIndex + 1;

			m_nUpdating --;
		}

		#endregion

		#region Event Handlers

		private void OnStyleChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			m_Command.m_Properties.Style = (CommandStyle)styleCombo.SelectedIndex;
		}
		
		private void OnImageIndexChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;
			
			// Undoes the +1 offset, so position 0 ("(none)") stores -1.
			int idx = imageIndexCombo.SelectedIndex-1;
			m_Command.m_Properties.ImageIndex = idx;
		}
		
		private void OnSelectedImageIndexChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			int idx = selectedImageIndexCombo.SelectedIndex-1;
			m_Command.m_Properties.SelectedImageIndex = idx;
		}
		
		private void OnPressedImageIndexChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			int idx = pressedImageIndexCombo.SelectedIndex-1;
			m_Command.m_Properties.PressedImageIndex = idx;
		}

		private void OnShowArrowStyleChanged(object sender, System.EventArgs e)
		{
			if(m_nUpdating != 0 || m_Command == null)
				return;
			m_Command.m_Properties.ShowArrowStyle = (ShowArrowStyle)showArrowStyleCombo.SelectedItem;
		}

		private void OnTextBoxTextChanged(object sender, System.EventArgs e)
		{
			// No updating guard here, so this also runs while SetCommand fills the text box.
			setTextButton.Enabled = textBox.Text != m_Command.m_Properties.m_sText;
		}
		
		private void OnBeginGroupChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			m_Command.m_Properties.BeginGroup = beginGroupCheckBox.Checked;
		}
		
		private void OnSelectableChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			m_Command.m_Properties.Selectable = selectableCheckBox.Checked;
		}
		
		/// <summary>
		/// Writes through the Text property, then disables the button, which in turn restores the
		/// previous accept button.
		/// </summary>
		private void OnSetTextClick(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			m_Command.m_Properties.Text = textBox.Text;
			setTextButton.Enabled = false;
		}
		
		/// <summary>
		/// While Set Text is enabled, it becomes the form's accept button so Enter applies the
		/// text. The first enabling saves the form's previous accept button, and disabling puts it
		/// back. This handler does nothing while the page is not on a form.
		/// </summary>
		private void OnSetTextEnabledChanged(object sender, System.EventArgs e)
		{
			Form frm = this.FindForm();
			if(frm == null)
				return;

			bool bEnabled = setTextButton.Enabled;
			
			if(bEnabled)
			{
				if(m_OldAcceptButton == null)
					m_OldAcceptButton = frm.AcceptButton;
			
				frm.AcceptButton = setTextButton;
			}
			else
			{
				if(m_OldAcceptButton != null)
					frm.AcceptButton = m_OldAcceptButton;
			}	
		}
		
		private void OnFadeImageChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			m_Command.m_Properties.FadeImage = fadeImageCheckBox.Checked;
		}
		
		private void OnImageShadowChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			m_Command.m_Properties.ImageShadow = imageShadowCheckBox.Checked;
		}
		
		private void OnMenuCenteredTextChanged(object sender, System.EventArgs e)
		{
			if(m_Command == null || m_nUpdating != 0)
				return;

			m_Command.m_Properties.MenuCenteredText = menuCenteredTextCheckBox.Checked;
		}
		
		private void OnMenuOptionsClick(object sender, System.EventArgs e)
		{
			// A command that is currently dropped down is reset to Default through its parent
			// before the editor opens.
			if(m_Command.m_VisualState.m_State == CommandState.DroppedDown && 
				m_Command.m_Parent != null)
				m_Command.m_Parent.SetCommandState(m_Command, CommandState.Default);

			// Uses the renderer's palette when there is one, otherwise NUIManager's shared
			// palette.
			Nevron.UI.WinForm.Controls.NPalette palette = (m_Command.Renderer != null) ? 
				m_Command.Renderer.Palette : 
				Nevron.UI.WinForm.Controls.NUIManager.m_Palette;

			m_Command.m_Properties.MenuOptions.ShowEditor(palette);
		}

		#endregion

		#region Windows Forms Code

		internal Nevron.UI.WinForm.Controls.NCommand m_Command;
		/// <summary>
		/// This is a nesting counter rather than a flag, so SetCommand can call UpdateImageLists
		/// and the page stays suppressed until the outer call ends. Non-zero means the page is
		/// writing to its own controls.
		/// </summary>
		internal int m_nUpdating;

		protected virtual void InitializeComponent()
		{
			System.Resources.ResourceManager res = new System.Resources.ResourceManager(typeof(NCommandPropertyPage));

			beginGroupCheckBox = new NCheckBox();
			label1 = new System.Windows.Forms.Label();
			selectableCheckBox = new NCheckBox();
			styleCombo = new NComboBox();
			label2 = new System.Windows.Forms.Label();
			imageIndexCombo = new NComboBox();
			label3 = new System.Windows.Forms.Label();
			textBox = new NTextBox();
			setTextButton = new NButton();
			selectedImageIndexCombo = new NComboBox();
			label4 = new System.Windows.Forms.Label();
			fadeImageCheckBox = new NCheckBox();
			pressedImageIndexCombo = new NComboBox();
			label5 = new System.Windows.Forms.Label();
			menuOptionsButton = new NButton();
			imageShadowCheckBox = new NCheckBox();
			menuCenteredTextCheckBox = new NCheckBox();
			label6 = new System.Windows.Forms.Label();
			showArrowStyleCombo = new NComboBox();
			this.SuspendLayout();
			// 
			// beginGroupCheckBox
			// 
			this.beginGroupCheckBox.Location = new System.Drawing.Point(120, 192);
			this.beginGroupCheckBox.Name = "beginGroupCheckBox";
			this.beginGroupCheckBox.Size = new System.Drawing.Size(96, 24);
			this.beginGroupCheckBox.TabIndex = 6;
			this.beginGroupCheckBox.Text = "Begin a Group";
			this.beginGroupCheckBox.CheckedChanged += new System.EventHandler(this.OnBeginGroupChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(27, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(85, 24);
			this.label1.TabIndex = 1;
			this.label1.Text = "Style:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// selectableCheckBox
			// 
			this.selectableCheckBox.Location = new System.Drawing.Point(224, 192);
			this.selectableCheckBox.Name = "selectableCheckBox";
			this.selectableCheckBox.Size = new System.Drawing.Size(88, 24);
			this.selectableCheckBox.TabIndex = 7;
			this.selectableCheckBox.Text = "Selectable";
			this.selectableCheckBox.CheckedChanged += new System.EventHandler(this.OnSelectableChanged);
			// 
			// styleCombo
			// 
			this.styleCombo.Location = new System.Drawing.Point(120, 8);
			this.styleCombo.Name = "styleCombo";
			this.styleCombo.Size = new System.Drawing.Size(128, 22);
			this.styleCombo.TabIndex = 0;
			this.styleCombo.Text = "nComboBox1";
			this.styleCombo.SelectedIndexChanged += new System.EventHandler(this.OnStyleChanged);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(3, 72);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(112, 24);
			this.label2.TabIndex = 6;
			this.label2.Text = "Image Index:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// imageIndexCombo
			// 
			this.imageIndexCombo.Location = new System.Drawing.Point(120, 72);
			this.imageIndexCombo.Name = "imageIndexCombo";
			this.imageIndexCombo.Size = new System.Drawing.Size(128, 22);
			this.imageIndexCombo.TabIndex = 1;
			this.imageIndexCombo.Text = "nComboBox2";
			this.imageIndexCombo.SelectedIndexChanged += new System.EventHandler(this.OnImageIndexChanged);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(43, 168);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(72, 24);
			this.label3.TabIndex = 8;
			this.label3.Text = "&Text:";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBox
			// 
			this.textBox.Location = new System.Drawing.Point(120, 168);
			this.textBox.Name = "textBox";
			this.textBox.Size = new System.Drawing.Size(128, 20);
			this.textBox.TabIndex = 4;
			this.textBox.Text = "";
			this.textBox.TextChanged += new System.EventHandler(this.OnTextBoxTextChanged);
			// 
			// setTextButton
			// 
			this.setTextButton.Location = new System.Drawing.Point(256, 168);
			this.setTextButton.Name = "setTextButton";
			this.setTextButton.Size = new System.Drawing.Size(80, 21);
			this.setTextButton.TabIndex = 5;
			this.setTextButton.Text = "Set Te&xt";
			this.setTextButton.Click += new System.EventHandler(this.OnSetTextClick);
			this.setTextButton.EnabledChanged += new System.EventHandler(this.OnSetTextEnabledChanged);
			// 
			// selectedImageIndexCombo
			// 
			this.selectedImageIndexCombo.Location = new System.Drawing.Point(120, 104);
			this.selectedImageIndexCombo.Name = "selectedImageIndexCombo";
			this.selectedImageIndexCombo.Size = new System.Drawing.Size(128, 22);
			this.selectedImageIndexCombo.TabIndex = 2;
			this.selectedImageIndexCombo.Text = "nComboBox2";
			this.selectedImageIndexCombo.SelectedIndexChanged += new System.EventHandler(this.OnSelectedImageIndexChanged);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(-5, 104);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(120, 24);
			this.label4.TabIndex = 11;
			this.label4.Text = "Selected Image Index:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// fadeImageCheckBox
			// 
			this.fadeImageCheckBox.Location = new System.Drawing.Point(120, 216);
			this.fadeImageCheckBox.Name = "fadeImageCheckBox";
			this.fadeImageCheckBox.Size = new System.Drawing.Size(96, 24);
			this.fadeImageCheckBox.TabIndex = 9;
			this.fadeImageCheckBox.Text = "Fade Image";
			this.fadeImageCheckBox.CheckedChanged += new System.EventHandler(this.OnFadeImageChanged);
			// 
			// pressedImageIndexCombo
			// 
			this.pressedImageIndexCombo.Location = new System.Drawing.Point(120, 136);
			this.pressedImageIndexCombo.Name = "pressedImageIndexCombo";
			this.pressedImageIndexCombo.Size = new System.Drawing.Size(128, 22);
			this.pressedImageIndexCombo.TabIndex = 3;
			this.pressedImageIndexCombo.SelectedIndexChanged += new System.EventHandler(this.OnPressedImageIndexChanged);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(-5, 136);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(120, 24);
			this.label5.TabIndex = 14;
			this.label5.Text = "Pressed Image Index:";
			this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// menuOptionsButton
			// 
			this.menuOptionsButton.Location = new System.Drawing.Point(120, 272);
			this.menuOptionsButton.Name = "menuOptionsButton";
			this.menuOptionsButton.Size = new System.Drawing.Size(96, 24);
			this.menuOptionsButton.TabIndex = 11;
			this.menuOptionsButton.Text = "Menu Options...";
			this.menuOptionsButton.Click += new System.EventHandler(this.OnMenuOptionsClick);
			// 
			// imageShadowCheckBox
			// 
			this.imageShadowCheckBox.Location = new System.Drawing.Point(224, 216);
			this.imageShadowCheckBox.Name = "imageShadowCheckBox";
			this.imageShadowCheckBox.Size = new System.Drawing.Size(96, 24);
			this.imageShadowCheckBox.TabIndex = 10;
			this.imageShadowCheckBox.Text = "Image Shadow";
			this.imageShadowCheckBox.CheckedChanged += new System.EventHandler(this.OnImageShadowChanged);
			// 
			// menuCenteredTextCheckBox
			// 
			this.menuCenteredTextCheckBox.Location = new System.Drawing.Point(120, 240);
			this.menuCenteredTextCheckBox.Name = "menuCenteredTextCheckBox";
			this.menuCenteredTextCheckBox.Size = new System.Drawing.Size(128, 24);
			this.menuCenteredTextCheckBox.TabIndex = 15;
			this.menuCenteredTextCheckBox.Text = "Menu Centered Text";
			this.menuCenteredTextCheckBox.TransparentBackground = true;
			this.menuCenteredTextCheckBox.CheckedChanged += new System.EventHandler(this.OnMenuCenteredTextChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 40);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(104, 24);
			this.label6.TabIndex = 16;
			this.label6.Text = "Show Arrow Style:";
			this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// showArrowStyleCombo
			// 
			this.showArrowStyleCombo.Location = new System.Drawing.Point(120, 40);
			this.showArrowStyleCombo.Name = "showArrowStyleCombo";
			this.showArrowStyleCombo.Size = new System.Drawing.Size(128, 22);
			this.showArrowStyleCombo.TabIndex = 17;
			this.showArrowStyleCombo.Text = "nComboBox1";
			this.showArrowStyleCombo.SelectedIndexChanged += new System.EventHandler(this.OnShowArrowStyleChanged);
			// 
			// NCommandPropertyPage
			// 
			this.Controls.Add(this.showArrowStyleCombo);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.menuCenteredTextCheckBox);
			this.Controls.Add(this.imageShadowCheckBox);
			this.Controls.Add(this.menuOptionsButton);
			this.Controls.Add(this.pressedImageIndexCombo);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.fadeImageCheckBox);
			this.Controls.Add(this.selectedImageIndexCombo);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.setTextButton);
			this.Controls.Add(this.textBox);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.imageIndexCombo);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.styleCombo);
			this.Controls.Add(this.selectableCheckBox);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.beginGroupCheckBox);
			this.Name = "NCommandPropertyPage";
			this.Size = new System.Drawing.Size(344, 304);
			this.ResumeLayout(false);
		}

		private Nevron.UI.WinForm.Controls.NCheckBox beginGroupCheckBox;
		private System.Windows.Forms.Label label1;
		private NCheckBox selectableCheckBox;
		private Nevron.UI.WinForm.Controls.NComboBox styleCombo;
		private System.Windows.Forms.Label label2;
		private Nevron.UI.WinForm.Controls.NComboBox imageIndexCombo;
		private System.Windows.Forms.Label label3;
		private Nevron.UI.WinForm.Controls.NTextBox textBox;
		private Nevron.UI.WinForm.Controls.NButton setTextButton;
		private Nevron.UI.WinForm.Controls.NComboBox selectedImageIndexCombo;
		private System.Windows.Forms.Label label4;
		private Nevron.UI.WinForm.Controls.NCheckBox fadeImageCheckBox;
		private Nevron.UI.WinForm.Controls.NComboBox pressedImageIndexCombo;
		private System.Windows.Forms.Label label5;
		private Nevron.UI.WinForm.Controls.NButton menuOptionsButton;
		private Nevron.UI.WinForm.Controls.NCheckBox imageShadowCheckBox;
		private Nevron.UI.WinForm.Controls.NCheckBox menuCenteredTextCheckBox;
		private System.Windows.Forms.Label label6;
		private Nevron.UI.WinForm.Controls.NComboBox showArrowStyleCombo;
		/// <summary>
		/// Because this is never cleared after being restored, later enablings keep the first
		/// accept button saved.
		/// </summary>
		internal System.Windows.Forms.IButtonControl m_OldAcceptButton;
		#endregion
	}

	#endregion
}
