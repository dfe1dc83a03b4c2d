using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Dialog that edits an attribute with the editor control registered for its type in NStyleInfoCollection.
	/// With AllowAutomatic an Automatic check box is shown; while it is checked the dialog hands back null.
	/// </summary>
	public class NStyleEditor : Form, INAttributeEditor, INStyleInfoFilter
	{
		#region Constructors
		public NStyleEditor()
		{
			InitializeComponent();
			m_bAllowAutomatic = true;
			this.AcceptButton = this.OKButton;
			this.CancelButton = this.CloseButton;
		}
		#endregion

		#region INAttributeEditor
		/// <summary>
		/// Null when Automatic is checked; otherwise a new attribute built from the editor.
		/// </summary>
		public INAttribute Attribute
		{
			get
			{
				if (AutomaticCheckBox.Checked || m_StyleEditor == null)
				{
					return null;
				}
				return m_StyleEditor.Style;
			}
			set
			{
				AutomaticCheckBox.Checked = m_bAllowAutomatic && value == null;
				if (value == null && m_AttributeType != null && !m_AttributeType.IsAbstract)
				{
					value = (INAttribute)Activator.CreateInstance(m_AttributeType);
				}
				else if (value is ICloneable)
				{
					value = (INAttribute)((ICloneable)value).Clone();
				}
				m_StyleEditor.Style = value;
				ArrangeControls();
				OnStyleEditorStyleChanged(this, EventArgs.Empty);
			}
		}
		public bool AllowAutomatic
		{
			get
			{
				return m_bAllowAutomatic;
			}
			set
			{
				m_bAllowAutomatic = value;
				AutomaticCheckBox.Visible = value;
				if (!value)
				{
					AutomaticCheckBox.Checked = false;
				}
			}
		}
		/// <summary>
		/// Creates the editor control for the type, the one registered for the type itself before one of a base
		/// type registered earlier, and sizes the dialog around it.
		/// </summary>
		public void PrepareToEditType(Type attributeType)
		{
			m_AttributeType = attributeType;
			m_StyleInfo = NStyleInfoCollection.Instance.FindStyleInfoForType(attributeType, this) ?? NStyleInfoCollection.Instance.FindStyleInfoForType(attributeType, null);
			if (m_StyleInfo == null)
			{
				throw new ArgumentException("No editor is registered for " + attributeType.Name + ".");
			}
			this.Text = m_StyleInfo.EditorCaption;
			m_StyleEditor = m_StyleInfo.CreateStyleUserControl();
			m_StyleEditor.Location = new Point(8, 8);
			m_StyleEditor.StyleChanged += new EventHandler(OnStyleEditorStyleChanged);
			this.Controls.Add(m_StyleEditor);
			ArrangeControls();
		}
		/// <summary>
		/// Rejects the entries of other types than the edited one.
		/// </summary>
		public bool FilterStyleInfo(NStyleInfo styleInfo)
		{
			return styleInfo.Type != m_AttributeType;
		}
		/// <summary>
		/// Sizes the dialog around the editor control, which grows as the tabs of a composite style are added.
		/// </summary>
		private void ArrangeControls()
		{
			Size szContent = OnArrangeStyleEditor(m_StyleInfo, m_StyleEditor.Bounds);
			int nButtonsTop = szContent.Height + 16;
			AutomaticCheckBox.Location = new Point(8, nButtonsTop);
			CloseButton.Location = new Point(Math.Max(szContent.Width, 248) + 8 - CloseButton.Width, nButtonsTop);
			OKButton.Location = new Point(CloseButton.Left - 8 - OKButton.Width, nButtonsTop);
			this.ClientSize = new Size(Math.Max(szContent.Width, 248) + 16, nButtonsTop + CloseButton.Height + 8);
		}
		/// <summary>
		/// Shows the style with Automatic checked.
		/// </summary>
		public void SetAutomaticAttribute(INAttribute style)
		{
			AllowAutomatic = true;
			Attribute = style;
			AutomaticCheckBox.Checked = true;
		}
		#endregion

		#region Overridables
		/// <summary>
		/// Lays out what goes beside the editor control, each time it is sized; returns the size of the content
		/// area.
		/// </summary>
		protected virtual Size OnArrangeStyleEditor(NStyleInfo styleInfo, Rectangle editorBounds)
		{
			return new Size(editorBounds.Right - 8, editorBounds.Bottom - 8);
		}
		/// <summary>
		/// Called after every change of the edited style.
		/// </summary>
		protected virtual void OnStyleEditorStyleChanged(object sender, EventArgs e)
		{
		}
		#endregion

		#region Implementation
		protected NStyleEditorUC StyleEditorControl
		{
			get { return m_StyleEditor; }
		}
		private void OnAutomaticCheckBoxCheckedChanged(object sender, EventArgs e)
		{
			if (m_StyleEditor != null)
			{
				m_StyleEditor.Enabled = !AutomaticCheckBox.Checked;
			}
		}
		private void OnOKButtonClick(object sender, EventArgs e)
		{
			if (m_StyleEditor != null)
			{
				m_StyleEditor.SaveRegistryInformation();
			}
			this.DialogResult = DialogResult.OK;
		}
		private void OnFormLoad(object sender, EventArgs e)
		{
			NUIManager.ApplyPalette(this);
		}
		private void InitializeComponent()
		{
			this.AutomaticCheckBox = new NCheckBox();
			this.OKButton = new NButton();
			this.CloseButton = new NButton();
			this.SuspendLayout();
			this.AutomaticCheckBox.Name = "AutomaticCheckBox";
			this.AutomaticCheckBox.Size = new Size(88, 24);
			this.AutomaticCheckBox.TabIndex = 1;
			this.AutomaticCheckBox.Text = "Automatic";
			this.AutomaticCheckBox.CheckedChanged += new EventHandler(this.OnAutomaticCheckBoxCheckedChanged);
			this.OKButton.Name = "OKButton";
			this.OKButton.Size = new Size(75, 23);
			this.OKButton.TabIndex = 2;
			this.OKButton.Text = "OK";
			this.OKButton.Click += new EventHandler(this.OnOKButtonClick);
			this.CloseButton.DialogResult = DialogResult.Cancel;
			this.CloseButton.Name = "CloseButton";
			this.CloseButton.Size = new Size(75, 23);
			this.CloseButton.TabIndex = 3;
			this.CloseButton.Text = "Cancel";
			this.Controls.Add(this.AutomaticCheckBox);
			this.Controls.Add(this.OKButton);
			this.Controls.Add(this.CloseButton);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "NStyleEditor";
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Load += new EventHandler(this.OnFormLoad);
			this.ResumeLayout(false);
		}
		#endregion

		#region Fields
		private NCheckBox AutomaticCheckBox;
		private NButton OKButton;
		private NButton CloseButton;
		private NStyleEditorUC m_StyleEditor;
		private NStyleInfo m_StyleInfo;
		private Type m_AttributeType;
		private bool m_bAllowAutomatic;
		#endregion
	}
}
