using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The manager's customize dialog (NCommandBarsManager.ShowEditor): the Toolbars, Commands and Options pages,
	/// and a property editor for the selected command or context. Closing it ends the customisation.
	/// </summary>
	internal class NCommandBarsCustomizeForm : Form
	{
		internal NCommandBarsCustomizeForm(NCommandBarsManager manager)
		{
			m_Manager = manager;
			Text = "Customize";
			FormBorderStyle = FormBorderStyle.SizableToolWindow;
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			ClientSize = new Size(640, 380);

			NToolbarCollectionPropertyPage toolbars = new NToolbarCollectionPropertyPage(manager.Toolbars);
			m_btnNewToolbar = toolbars.m_NewButton;
			m_btnRenameToolbar = toolbars.m_RenameButton;
			m_btnDeleteToolbar = toolbars.m_DeleteButton;

			m_TabControl = new TabControl();
			m_TabControl.Dock = DockStyle.Fill;
			AddPage("Toolbars", toolbars);
			AddPage("Commands", new E_CommandContextsManagerPage(manager));
			AddPage("Options", new GlobalMenusEditor(NUIManager.MenuOptions));

			m_PropertyEditor = new PropertyEditor();
			m_PropertyEditor.Dock = DockStyle.Right;
			m_PropertyEditor.Width = 250;

			Panel buttons = new Panel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Size = new Size(ClientSize.Width, 36);
			Button close = new Button();
			close.Text = "Close";
			close.DialogResult = DialogResult.Cancel;
			close.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			close.SetBounds(ClientSize.Width - 83, 6, 75, 24);
			close.Click += new EventHandler(OnCloseClick);
			buttons.Controls.Add(close);
			CancelButton = close;

			Controls.Add(m_TabControl);
			Controls.Add(m_PropertyEditor);
			Controls.Add(buttons);
		}

		void AddPage(string text, NPropertyPage page)
		{
			TabPage tab = new TabPage(text);
			page.Dock = DockStyle.Fill;
			tab.Controls.Add(page);
			m_TabControl.TabPages.Add(tab);
		}

		void OnCloseClick(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Ends the customisation: the toolbars stop taking drops, the selection is cleared and the manager's hook
		/// and message filter are removed.
		/// </summary>
		protected override void OnClosed(EventArgs e)
		{
			base.OnClosed(e);
			foreach (NToolbar tb in m_Manager.m_arrToolbars)
				tb.AllowDrop = false;
			m_Manager.ClearSelectedCommand();
			m_Manager.m_Hook.WndProcUnhook();
			m_Manager.m_Hook.RemoveFilter();
			m_Manager.m_bEditorShown = false;
			NCommandBarsManager.s_bCustomizing = false;
		}

		/// <summary>
		/// Shows the property page of the edited object, or a property grid for an object that has none.
		/// </summary>
		internal class PropertyEditor : Panel
		{
			internal void EditObject(object obj)
			{
				if (obj == m_Object)
					return;
				m_Object = obj;
				while (Controls.Count > 0)
					Controls[0].Dispose();
				if (obj == null)
					return;

				INPropertyPageProvider provider = obj as INPropertyPageProvider;
				Control editor;
				if (provider != null)
					editor = provider.PropertyPage;
				else
				{
					PropertyGrid grid = new PropertyGrid();
					grid.SelectedObject = obj;
					editor = grid;
				}
				editor.Dock = DockStyle.Fill;
				Controls.Add(editor);
			}

			internal object m_Object;
		}

		internal NCommandBarsManager m_Manager;
		internal TabControl m_TabControl;
		internal PropertyEditor m_PropertyEditor;
		internal NButton m_btnNewToolbar;
		internal NButton m_btnRenameToolbar;
		internal NButton m_btnDeleteToolbar;
	}
}
