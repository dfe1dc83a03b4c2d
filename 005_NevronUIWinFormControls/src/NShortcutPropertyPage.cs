/*
 * Lets the user type a key combination for one shortcut, see which other provider already uses it,
 * and either take that combination or strip it from the other provider. Typing edits only a
 * working copy (m_TempShortcut). Each text change searches m_Shortcuts for a provider with the
 * same key and modifier and stores the match in m_AssignedTo.Tag. Remove reads that tag, and
 * Assign or OnEditCommited copies the working copy into m_Shortcut.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Designer form that allows selection of shortcuts
	/// </summary>
	[ToolboxItem(false)]
	public class NShortcutPropertyPage : NPropertyPage
	{
		#region Constructors

		/// <summary>
		/// Creates the page for the specified shortcut.
		/// </summary>
		public NShortcutPropertyPage(NShortcut shortcut)
		{
			InitializeComponent();

			m_Shortcut = shortcut;
			// Working copy, so typing leaves the caller's shortcut unchanged until Assign or
			// commit.
			m_TempShortcut = new NShortcut(shortcut.m_Key, shortcut.m_Modifier);

			this.m_Assign.Top = this.m_ShortcutLabel.Bottom - 2;

			// create the text box
			m_TextBox = new NShortcutTextBox(m_TempShortcut);
			m_TextBox.TextChanged += new EventHandler(OnTextBoxTextChanged);
			m_TextBox.Width = m_AssignedTo.Width;
			m_TextBox.TabIndex = 0;
			m_TextBox.Location = new Point(this.m_ShortcutLabel.Left, this.m_ShortcutLabel.Bottom);
			m_TextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			m_TextBox.Parent = this;

			// call the event handler
			OnTextBoxTextChanged(null, null);
		}
		#endregion

		#region Events

		/// <summary>
		/// Handles the Click event of m_AssignButton.
		/// </summary>
		private void OnAssignButtonClick(object sender, System.EventArgs e)
		{
			// Only the caller's shortcut changes here; a conflicting provider keeps the same
			// combination unless Remove cleared it first.
			m_Shortcut.m_Key = m_TempShortcut.m_Key;
			m_Shortcut.m_Modifier = m_TempShortcut.m_Modifier;
		}

		/// <summary>
		/// Handles the Click event of m_RemoveButton.
		/// </summary>
		private void OnRemoveButtonClick(object sender, System.EventArgs e)
		{
			// Tag holds the provider found by the last search, so null means there is nothing to
			// clear.
			if(!(m_AssignedTo.Tag is INShortcutProvider))
				return;

			NShortcut shortcut = (m_AssignedTo.Tag as INShortcutProvider).Shortcut;
			// Clears the other provider's shortcut object itself by setting both parts to
			// Keys.None.
			shortcut.m_Key = Keys.None;
			shortcut.m_Modifier = Keys.None;

			m_AssignedTo.Text = "";
			
			m_Remove.Enabled = false;
		}

		/// <summary>
		/// Handles the TextChanged event of m_TextBox.
		/// </summary>
		private void OnTextBoxTextChanged(object sender, EventArgs e)
		{
			// With no provider list or an empty combination, the previous result stays on screen.
			if(this.m_Shortcuts == null || m_TempShortcut.IsEmpty())
				return;

			this.m_AssignedTo.Text = "";
			this.m_AssignedTo.Tag = null;

			m_Remove.Enabled = false;

			// search for the shortcut
			foreach(INShortcutProvider provider in this.m_Shortcuts)
			{
				// The casts make this a reference comparison, skipping the page's own shortcut.
				// The loop never breaks, so when several providers match, the last one in list
				// order is shown.
				if((object)provider != (object)m_Shortcut &&
					provider.Shortcut.m_Key == m_TempShortcut.m_Key && 
					provider.Shortcut.m_Modifier == m_TempShortcut.m_Modifier  )
				{
					this.m_AssignedTo.Text = provider.Description;
					this.m_AssignedTo.Tag = provider;
					// A match with an empty description leaves Remove disabled.
					m_Remove.Enabled = m_AssignedTo.Text.Length > 0;
				}
			}
		}

		private void m_AssignedTo_TextChanged(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// OK in the hosting dialog assigns the typed combination, as the Assign button does.
		/// </summary>
		public override void OnEditCommited()
		{
			OnAssignButtonClick(null, EventArgs.Empty);
		}
		#endregion

		#region Handlers

		/// <summary>
		/// InitializeComponent
		/// </summary>
		private void InitializeComponent()
		{
			this.m_ShortcutLabel = new System.Windows.Forms.Label();
			this.m_AssignedToLabel = new System.Windows.Forms.Label();
			this.m_AssignedTo = new NTextBox();
			this.m_Remove = new NButton();
			this.m_Assign = new NButton();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.m_ShortcutLabel.Location = new System.Drawing.Point(2, 0);
			this.m_ShortcutLabel.Name = "label1";
			this.m_ShortcutLabel.Size = new System.Drawing.Size(136, 24);
			this.m_ShortcutLabel.TabIndex = 2;
			this.m_ShortcutLabel.Text = "Press a key combination:";
			this.m_ShortcutLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label2
			// 
			this.m_AssignedToLabel.Location = new System.Drawing.Point(2, 47);
			this.m_AssignedToLabel.Name = "label2";
			this.m_AssignedToLabel.Size = new System.Drawing.Size(145, 23);
			this.m_AssignedToLabel.TabIndex = 1;
			this.m_AssignedToLabel.Text = "Shortcut currently used by:";
			this.m_AssignedToLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// m_AssignedTo
			// 
			this.m_AssignedTo.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.m_AssignedTo.Location = new System.Drawing.Point(3, 74);
			this.m_AssignedTo.Name = "m_AssignedTo";
			this.m_AssignedTo.ReadOnly = true;
			this.m_AssignedTo.Size = new System.Drawing.Size(202, 21);
			this.m_AssignedTo.TabIndex = 3;
			this.m_AssignedTo.Text = "";
			this.m_AssignedTo.TextChanged += new System.EventHandler(this.m_AssignedTo_TextChanged);
			// 
			// m_Remove
			// 
			this.m_Remove.Enabled = false;
			this.m_Remove.Location = new System.Drawing.Point(208, 74);
			this.m_Remove.Name = "m_Remove";
			this.m_Remove.Size = new System.Drawing.Size(66, 22);
			this.m_Remove.TabIndex = 1;
			this.m_Remove.Text = "&Remove";
			this.m_Remove.Click += new System.EventHandler(this.OnRemoveButtonClick);
			// 
			// m_Assign
			// 
			this.m_Assign.Location = new System.Drawing.Point(208, 17);
			this.m_Assign.Name = "m_Assign";
			this.m_Assign.Size = new System.Drawing.Size(66, 22);
			this.m_Assign.TabIndex = 0;
			this.m_Assign.Text = "&Assign";
			this.m_Assign.Click += new System.EventHandler(this.OnAssignButtonClick);
			// 
			// NShortcutPropertyPage
			// 
			this.Controls.Add(this.m_Assign);
			this.Controls.Add(this.m_Remove);
			this.Controls.Add(this.m_AssignedTo);
			this.Controls.Add(this.m_AssignedToLabel);
			this.Controls.Add(this.m_ShortcutLabel);
			this.Name = "NShortcutPropertyPage";
			this.Size = new System.Drawing.Size(277, 102);
			this.ResumeLayout(false);

		}
		#endregion

		#region Fields

		/// <summary>
		/// foreach casts each item to INShortcutProvider, so any other item type throws.
		/// </summary>
		[NonSerialized]
		internal ArrayList m_Shortcuts;
		[NonSerialized]
		internal NShortcut m_Shortcut;
		[NonSerialized]
		internal NShortcut m_TempShortcut;
		private System.Windows.Forms.Label m_ShortcutLabel;
		private System.Windows.Forms.Label m_AssignedToLabel;
		private NTextBox m_AssignedTo;
		private NButton m_Remove;
		private NButton m_Assign;
		internal NShortcutTextBox m_TextBox;
		#endregion
	}
}
