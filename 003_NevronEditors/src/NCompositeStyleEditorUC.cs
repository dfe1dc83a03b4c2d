/*
 * Edits a style made of several attributes by hosting one tab page per attribute, each holding a
 * child style editor chosen through NStyleInfoCollection. CheckAndAssignStyle builds the pages and
 * tags each one with its attribute's index. UpdateStyle later reads each child's Style back into
 * the container by attribute name and then refreshes references, so it relies on the tags and
 * attribute order set up earlier. StyleChanged events from the children are relayed through
 * OnStyleChanged, and the control grows to fit its largest child.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Resources;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Style editor that shows one tab page for each attribute of a composite style.
	/// </summary>
	public class NCompositeStyleEditorUC : NStyleEditorUC
	{
		/// <summary>
		/// Tagged pages hold the attribute index as an int and the child editor at Controls[0];
		/// every loop here casts on that basis.
		/// </summary>
		protected NTabControl StylePropertiesTabControl;
		private System.ComponentModel.IContainer components = null;

		#region Constructors

		public NCompositeStyleEditorUC()
		{
			InitializeComponent();
		}
	
        #endregion

        #region Dispose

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
        #endregion

		#region Public Methods
		
		public override void SaveRegistryInformation() 
		{
			//call SaveRegistryInformation for all user controls
			int nCount = StylePropertiesTabControl.TabPages.Count;
			for (int i = 0; i < nCount; i++)
			{
				NTabPage tabPage = StylePropertiesTabControl.TabPages[i];

				// Untagged pages have no child editor and are skipped.
				if (tabPage.Tag != null)
				{
					((NStyleEditorUC)tabPage.Controls[0]).SaveRegistryInformation();
				}
			}
		}

		#endregion

		#region Overrides

		/// <summary>
		/// Returning true makes CheckAndAssignStyle skip that attribute; here every attribute is
		/// considered.
		/// </summary>
		internal virtual bool IsCompatibleStyle(INAttribute style)
		{
			return false;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public override void UpdateStyle(INAttribute style)
		{
			INAttributeContainer container = style as INAttributeContainer;

			// Styles that are not attribute containers are left untouched.
			if (container == null)
			{
				return;
			}

			INAttribute[] attributes = container.Attributes;

			int nCount = StylePropertiesTabControl.TabPages.Count;
			for (int i = 0; i < nCount; i++)
			{
				NTabPage tabPage = StylePropertiesTabControl.TabPages[i];

				if (tabPage.Tag != null)
				{
					// The tag indexes the current Attributes array, so the container must list its
					// attributes in the same order as when the pages were built.
					INAttribute srcAttribute = attributes[(int)tabPage.Tag];
                    NStyleEditorUC styleEditorControl = (NStyleEditorUC)tabPage.Controls[0];
                    container.SetAttributeByName( srcAttribute.AttributeName, styleEditorControl.Style);
				}
			}

			//update the references to the updated attributes
			INReferenceHolder referenceHolder = style as INReferenceHolder;
			if (referenceHolder != null)
			{
				referenceHolder.UpdateReferences(null);
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public override void CheckAndAssignStyle(INAttribute style)
		{
			INAttributeContainer container = style as INAttributeContainer;

			if (container == null)
			{
				return;
			}

			INAttribute[] attributes = container.Attributes;
			
			for (int i = 0; i < attributes.Length; i++)
			{
				if (IsCompatibleStyle(attributes[i]))
				{
					continue;
				}

				NStyleInfo styleInfo = NStyleInfoCollection.Instance.FindStyleInfoForType(attributes[i].GetType(), this);

				// Attributes with no matching style info get no page.
				if (styleInfo != null)
				{
					NTabPage tabPage = FindTabPage(i);

					if (tabPage == null)
					{
						tabPage = new NTabPage();
					}
                    
					NStyleEditorUC control = styleInfo.CreateStyleUserControl();
					control.Dock = DockStyle.Fill;
					control.StyleChanged += new EventHandler(OnStyleChanged);
					control.Style = attributes[i];
					tabPage.Text = NNameConverter.TypeNameToName(attributes[i].AttributeName, true, true);
					
					tabPage.Controls.Clear();
					// The index in the Tag ties the page to its attribute for UpdateStyle and
					// FindTabPage.
					tabPage.Tag = i;
					StylePropertiesTabControl.TabPages.Add(tabPage);

					// Grows this control so the tab area fits the new editor before it is put in its page, once
					// the tab is added: the tab strip takes its full height with its first tab.
					AcommodateControl(control);
					
					tabPage.Controls.Add(control);

					control.CheckAndAssignStyle(attributes[i]);
				}
			}
		}

		/// <summary>
		/// The needed size is the child's size plus the tab control's dock padding, and the control
		/// only grows. For example, a 224x240 tab control with padding 4 on each side and a 300x200
		/// child needs a width of 308, so Width grows by 84, while a height of 208 fits in 240 and
		/// Height stays the same.
		/// </summary>
		public override void AcommodateControl(NStyleEditorUC control)
		{
			int nHWidth   = StylePropertiesTabControl.DockPadding.Left 
							+ StylePropertiesTabControl.DockPadding.Right;
			int nVHeight  = StylePropertiesTabControl.DockPadding.Top 
							+ StylePropertiesTabControl.DockPadding.Bottom;
											
			int nHeight  = StylePropertiesTabControl.Height;
			int nWidth    = StylePropertiesTabControl.Width;
											
			if (control.Width + nHWidth > nWidth)
			{
				nWidth = control.Width + nHWidth;
			}

			if (control.Height + nVHeight > nHeight)
			{
				nHeight = control.Height + nVHeight;
			}

			Width += nWidth - StylePropertiesTabControl.Width;
			Height += nHeight - StylePropertiesTabControl.Height;
		}
		#endregion

		#region Implementation

		/// <summary>
		/// Searches the pages one by one by tag and returns null when no page has that attribute
		/// index.
		/// </summary>
		private NTabPage FindTabPage(int nAttributeIndex)
		{
			NTabPage tabPage;
			int nCount = StylePropertiesTabControl.TabPages.Count;
			for (int i = 0; i < nCount; i++)
			{
				tabPage = StylePropertiesTabControl.TabPages[i];
				if (tabPage.Tag != null && (int)tabPage.Tag == nAttributeIndex)
				{
					return tabPage;
				}
			}

			return null;
		}
		#endregion

		#region Designer generated code

		private void InitializeComponent()
		{
			this.StylePropertiesTabControl = new NTabControl();
			this.SuspendLayout();
			this.StylePropertiesTabControl.Dock = DockStyle.Fill;
			this.StylePropertiesTabControl.Location = new System.Drawing.Point(0, 0);
			this.StylePropertiesTabControl.Name = "StylePropertiesTabControl";
			this.StylePropertiesTabControl.SelectedIndex = -1;
			this.StylePropertiesTabControl.Size = new System.Drawing.Size(224, 240);
			this.StylePropertiesTabControl.TabIndex = 0;
			this.Controls.Add(this.StylePropertiesTabControl);
			this.Name = "NCompositeStyleEditorUC";
			this.Size = new System.Drawing.Size(224, 240);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
