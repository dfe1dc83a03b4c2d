using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Style editor for a family of style types: a combo picks the type and the page below edits a style of
	/// that type. Derived editors add their NTypeSelectorInfo entries and then call InitControls.
	/// </summary>
	public class NTypeSelectorStyleEditorUC : NStyleEditorUC
	{
		#region Constructors
		public NTypeSelectorStyleEditorUC()
		{
			m_TypeSelectorInfos = new ArrayList();
			InitializeComponent();
		}
		#endregion

		#region Properties
		public ArrayList TypeSelectorInfos
		{
			get { return m_TypeSelectorInfos; }
		}

		/// <summary>
		/// The style of the selected page. Setting a style selects the page of its type (the default style
		/// stands in for null).
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				NTypeSelectorInfo info = SelectedInfo;
				return info == null ? null : info.Editor.Style;
			}
			set
			{
				if (value == null)
				{
					value = CreateDefaultStyle();
				}
				int nIndex = FindInfoIndex(value.GetType());
				if (nIndex == -1)
				{
					return;
				}
				m_bUpdating = true;
				m_TypeComboBox.SelectedIndex = nIndex;
				ShowPage(nIndex);
				NTypeSelectorInfo info = (NTypeSelectorInfo)m_TypeSelectorInfos[nIndex];
				info.Editor.Style = value;
				m_AssignedPages[nIndex] = true;
				m_bUpdating = false;
			}
		}
		#endregion

		#region Public Methods
		public override void SaveRegistryInformation()
		{
			foreach (NTypeSelectorInfo info in m_TypeSelectorInfos)
			{
				info.Editor.SaveRegistryInformation();
			}
		}
		public override void UpdateStyle(INAttribute style)
		{
			NTypeSelectorInfo info = SelectedInfo;
			if (info != null)
			{
				info.Editor.UpdateStyle(style);
			}
		}
		public override void CheckAndAssignStyle(INAttribute style)
		{
			NTypeSelectorInfo info = SelectedInfo;
			if (info != null)
			{
				info.Editor.CheckAndAssignStyle(style);
			}
		}
		#endregion

		#region Protected Methods
		/// <summary>
		/// Fills the combo from TypeSelectorInfos, puts every page in the page area, grows this control to fit
		/// the largest page and shows the default style.
		/// </summary>
		protected void InitControls()
		{
			m_AssignedPages = new bool[m_TypeSelectorInfos.Count];
			m_TypeComboBox.Items.Clear();
			Size szPages = m_PagePanel.Size;
			foreach (NTypeSelectorInfo info in m_TypeSelectorInfos)
			{
				m_TypeComboBox.Items.Add(info.Name);
				info.Editor.Dock = DockStyle.Fill;
				info.Editor.Visible = false;
				info.Editor.StyleChanged += new EventHandler(OnStyleChanged);
				szPages.Width = Math.Max(szPages.Width, info.Editor.Width);
				szPages.Height = Math.Max(szPages.Height, info.Editor.Height);
				m_PagePanel.Controls.Add(info.Editor);
			}
			Width += szPages.Width - m_PagePanel.Width;
			Height += szPages.Height - m_PagePanel.Height;
			Style = null;
		}
		protected virtual INAttribute CreateDefaultStyle()
		{
			return m_TypeSelectorInfos.Count == 0 ? null : (INAttribute)((ICloneable)((NTypeSelectorInfo)m_TypeSelectorInfos[0]).Prototype).Clone();
		}
		#endregion

		#region Implementation
		private NTypeSelectorInfo SelectedInfo
		{
			get
			{
				int nIndex = m_TypeComboBox.SelectedIndex;
				return nIndex < 0 || nIndex >= m_TypeSelectorInfos.Count ? null : (NTypeSelectorInfo)m_TypeSelectorInfos[nIndex];
			}
		}
		/// <summary>
		/// The page whose prototype has exactly the type, else the first whose prototype type it derives from,
		/// else the first whose prototype's base type it derives from: a page takes the family of its prototype,
		/// as the raster page, shown with a bitmap format, takes every raster format.
		/// </summary>
		private int FindInfoIndex(Type type)
		{
			for (int i = 0; i < m_TypeSelectorInfos.Count; i++)
			{
				if (((NTypeSelectorInfo)m_TypeSelectorInfos[i]).Prototype.GetType() == type)
				{
					return i;
				}
			}
			for (int i = 0; i < m_TypeSelectorInfos.Count; i++)
			{
				if (((NTypeSelectorInfo)m_TypeSelectorInfos[i]).Prototype.GetType().IsAssignableFrom(type))
				{
					return i;
				}
			}
			for (int i = 0; i < m_TypeSelectorInfos.Count; i++)
			{
				if (((NTypeSelectorInfo)m_TypeSelectorInfos[i]).Prototype.GetType().BaseType.IsAssignableFrom(type))
				{
					return i;
				}
			}
			return -1;
		}
		private void ShowPage(int nIndex)
		{
			for (int i = 0; i < m_TypeSelectorInfos.Count; i++)
			{
				((NTypeSelectorInfo)m_TypeSelectorInfos[i]).Editor.Visible = i == nIndex;
			}
		}
		/// <summary>
		/// A page picked by the user starts from a copy of its prototype the first time it is shown.
		/// </summary>
		private void OnTypeComboBoxSelectedIndexChanged(object sender, EventArgs e)
		{
			if (m_bUpdating)
			{
				return;
			}
			int nIndex = m_TypeComboBox.SelectedIndex;
			if (nIndex < 0 || nIndex >= m_TypeSelectorInfos.Count)
			{
				return;
			}
			ShowPage(nIndex);
			NTypeSelectorInfo info = (NTypeSelectorInfo)m_TypeSelectorInfos[nIndex];
			if (!m_AssignedPages[nIndex])
			{
				m_bUpdating = true;
				info.Editor.Style = (INAttribute)((ICloneable)info.Prototype).Clone();
				m_bUpdating = false;
				m_AssignedPages[nIndex] = true;
			}
			OnStyleChanged(this, e);
		}
		private void InitializeComponent()
		{
			this.StyleLabel = new Label();
			this.m_TypeComboBox = new NComboBox();
			this.m_PagePanel = new Panel();
			this.SuspendLayout();
			this.StyleLabel.Location = new Point(4, 6);
			this.StyleLabel.Name = "StyleLabel";
			this.StyleLabel.Size = new Size(100, 20);
			this.StyleLabel.TextAlign = ContentAlignment.MiddleLeft;
			this.m_TypeComboBox.Location = new Point(108, 6);
			this.m_TypeComboBox.Name = "TypeComboBox";
			this.m_TypeComboBox.Size = new Size(160, 20);
			this.m_TypeComboBox.TabIndex = 0;
			this.m_TypeComboBox.SelectedIndexChanged += new EventHandler(this.OnTypeComboBoxSelectedIndexChanged);
			this.m_PagePanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.m_PagePanel.Location = new Point(0, 32);
			this.m_PagePanel.Name = "PagePanel";
			this.m_PagePanel.Size = new Size(280, 208);
			this.m_PagePanel.TabIndex = 1;
			this.Controls.Add(this.StyleLabel);
			this.Controls.Add(this.m_TypeComboBox);
			this.Controls.Add(this.m_PagePanel);
			this.Name = "NTypeSelectorStyleEditorUC";
			this.Size = new Size(280, 240);
			this.ResumeLayout(false);
		}
		#endregion

		#region Fields
		protected Label StyleLabel;
		private NComboBox m_TypeComboBox;
		private Panel m_PagePanel;
		private ArrayList m_TypeSelectorInfos;
		private bool[] m_AssignedPages;
		#endregion
	}
}
