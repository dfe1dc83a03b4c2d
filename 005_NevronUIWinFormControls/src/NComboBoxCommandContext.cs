/*
 * Keeps one combo box state shared by every NComboBoxCommand bound to this context. A private
 * template NComboBox holds the shared items, list properties and editable flag, and the Items,
 * ListProperties and Editable members read and write it directly. When a command executes,
 * Executing is raised first. Then the executing combo's state is copied into every other command's
 * hosted combo and into the template. Finally Executed is raised while m_Current points at that
 * command. ControlText pushes new text to each command.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using Nevron.Utility;
using NListBoxItem = Nevron.UI.WinForm.Controls.NListBoxItem;
using Nevron.UI.WinForm.Controls;

namespace Nevron.UI.WinForm.Controls
{
	public class NComboBoxCommandContext : NCommandContext
	{
		#region Fields
		/// <summary>
		/// Template combo whose list, properties and editable flag serve as the context's shared
		/// state; it is disposed with the context.
		/// </summary>
		internal NComboBox	m_ComboBox;
		internal int		m_iPrefWidth;
		internal int		m_iPrefHeight;
		#endregion

		#region Constructors
		public NComboBoxCommandContext()
		{
			m_ComboBox = new NComboBox();
			// OnShortcut instead sets m_bEnterLoop and calls EnterLoop on the first command's
			// hosted combo.
			m_ComboBox.m_bAutoEnterLoop = false;
			m_Type = ContextType.ComboBox;
			m_iPrefWidth = 120;
			m_iPrefHeight = 20;
		}
		#endregion

		#region Dispose
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				// The null check and the reset to null make a repeated Dispose(true) leave the
				// combo alone.
				if(m_ComboBox != null)
					m_ComboBox.Dispose();
				m_ComboBox = null;
			}
			base.Dispose (disposing);
		}
		#endregion

		#region Serialization

		public override NSerializationData GetSerializationData()
		{
			// Serialization data wraps a reference to this context.
			NComboBoxCommandContextData data = new NComboBoxCommandContextData();
			data.Context = this;
			return data;
		}
		#endregion

		#region Command Context Overrides
		/// <summary>
		/// Used by the parent command bars manager.
		/// </summary>
		/// <param name="value">New ImageList.</param>
		protected internal override void SetImageList(ImageList value)
		{
			base.SetImageList (value);
			// The base class calls this when Properties.ImageList changes, so the template's
			// drop-down list follows the context's image list.
			m_ComboBox.m_List.m_ImageList = value;
		}
		#endregion

		#region Override ExecuteCommand
		/// <summary>
		/// Method used by the combo boxes to execute the command.
		/// </summary>
		/// <param name="comm">Command to be executed.</param>
		/// <returns>True if the command was executed.</returns>
		protected internal override bool ExecuteCommand(NCommand comm)
		{
			NComboBoxCommand comboCommand = comm as NComboBoxCommand;
			NComboBox combo = comboCommand.HostedControl;
			CommandContextCancelEventArgs e = new CommandContextCancelEventArgs(this);
			// A cancelled Executing returns before any combo is synchronised, so all hosted combos
			// keep their state.
			if(!base.OnExecuting(e))
				return false;

			// Every bound command must be an NComboBoxCommand, or the foreach cast throws; the
			// source combo itself is skipped.
			foreach(NComboBoxCommand c in this.m_arrCommands)
			{
				if(comm != c)
					c.HostedControl.InitFromCombo(combo);
			}
			// The template is synchronised too, so the Items, Editable and ControlText getters
			// reflect the last executed combo.
			m_ComboBox.InitFromCombo(combo);

			// Executing has run above, so only Executed is raised here.
			object temp = m_Current;
			// Unlike the base ExecuteCommand, which goes through Execute and CanExecute, this path
			// does not check GetEnabled.
			m_Current = comm;
			// OnExecuted returns true only when an Executed handler ran on this context, a parent
			// context or the manager; with none it returns false.
			bool bResult = base.OnExecuted(new CommandContextEventArgs(this));
			m_Current = temp;
			return bResult;
		}

		/// <summary>
		/// Notify derived classes that the shortcut was activated.
		/// </summary>
		protected internal override void OnShortcut()
		{
			// With no commands there is no hosted combo to open, so the shortcut does nothing.
			if(m_arrCommands.Count == 0)
				return;
			// Only the first bound command's combo enters its loop.
			NComboBox combo = ((NComboBoxCommand)m_arrCommands[0]).HostedControl;
			combo.m_bEnterLoop = true;
			combo.EnterLoop();
		}

		#endregion

		#region Object Model

		#region Items
		[
		Description("Gets the ListBox.ObjectCollection for the NComboBox."),
		Category("Nevron.ComboBoxContext"),
		DefaultValue(null),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public NListBoxItemCollection Items
		{
			get
			{
				return m_ComboBox.m_List.Items;
			}
		}
		#endregion

		#region ListProperties
		[
		Description("Gets the common properties of the drop-down listbox part."),
		Category("Nevron.ComboBoxContext"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public NListBoxProperties ListProperties
		{
			get
			{
				return m_ComboBox.m_Properties;
			}
			set
			{
				// Null is rejected with ArgumentException, not ArgumentNullException.
				if(value == null)
					throw new ArgumentException("Cannot specify null as ListProperties.");
				m_ComboBox.ListProperties = value;
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeListProperties()
		{
			return NUISystem.ShouldSerializeObject(this.m_ComboBox.m_Properties);
		}
		#endregion

		#region Editable
		[
		Category("Nevron.ComboBoxContext"),
		Description("Gets or sets a value whether the NComboBox object will have an edit portion."),
		DefaultValue(false)
		]		
		public bool Editable
		{
			get
			{
				// The getter reads the field while the setter goes through NComboBox.Editable.
				return m_ComboBox.m_bEditable;
			}
			set
			{
				m_ComboBox.Editable = value;
			}
		}
		
		#endregion

		#region TextBoxWidth
		[
		Description("Gets or sets the preffered width of the combobox."),
		Category("Nevron.ComboBoxContext"),
		DefaultValue(20),
		NRunTimeBrowsable(true)]
		public int PrefferedWidth
		{
			get
			{
				return m_iPrefWidth;
			}
			set
			{
				m_iPrefWidth = value;
			}
		}
		#endregion

		#region PrefferedHeight
		
		[
		Description("Gets or sets the preffered height of the combobox."),
		Category("Nevron.ComboBoxContext"),
		DefaultValue(20),
		NRunTimeBrowsable(true)
		]
		public int PrefferedHeight
		{
			get
			{
				return m_iPrefHeight;
			}
			set
			{
				m_iPrefHeight = value;
			}
		}
		#endregion

		[
		Browsable(false)
		]
		public NComboBox ComboBox
		{
			get
			{
				return m_ComboBox;
			}
		}

		public string ControlText
		{
			get
			{
				return this.m_ComboBox.Text;
			}
			set
			{
				// Equal text is ignored. The setter never writes the template's Text itself; it
				// sets each command's ControlText, and the getter reads the template.
				if(this.m_ComboBox.Text == value)
					return;
				NComboBoxCommand c;
				for(int i = 0, isize = this.m_arrCommands.Count; i < isize; i++)
				{
					c = (NComboBoxCommand)m_arrCommands[i];
					c.ControlText = value;
				}
			}
		}
		#endregion
	}
	
}
