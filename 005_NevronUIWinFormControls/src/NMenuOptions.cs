/*
 * Holds per-menu appearance options: image/check columns, shadow, image and command sizes, an
 * optional palette and background image info. When created with an NCommandProperties whose owner
 * is set, setters that change layout ask that owner to re-lay out its menus. A setter given the
 * current value returns early. Copy takes the plain fields through NUISystem.CopyFields, then
 * copies the palette and background info separately. ShowEditor edits a fresh copy in a dialog and
 * applies it back only on OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;

using System.Windows.Forms;

using Nevron.UI;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	//Type editor for the properties of the Menu
	//Actually,this is the main Editor for the Menu's appearance;	
	[Serializable]
	[Editor(typeof(MenuOptionsUITypeEditor),typeof(UITypeEditor))]
	public partial class NMenuOptions :  INPropertyPageProvider
	{		
		////////////////////////////////private members///////////////////////////////		
		internal bool m_ImageAndCheck;
		internal bool m_ColOnLeft;
		internal bool m_ImageSpace;
		internal bool m_Shadow;

		/// <summary>
		/// Default to 16x16 and 20x20 in the constructor, matching ShouldSerializeImageSize and
		/// ShouldSerializeCommandSize.
		/// </summary>
		internal Size m_szImageSize;
		internal Size m_szCommandSize;

		/// <summary>
		/// Not serialized, so a deserialized instance has no link back to an owner and its setters
		/// trigger no relayout.
		/// </summary>
		[NonSerialized]
		internal NCommandProperties m_Props;
		
		/// <summary>
		/// Marked non-cloneable; Copy copies this explicitly through AddPalette.
		/// </summary>
		[NNonCloneableField]
		internal NPalette m_Palette;
		/// <summary>
		/// Also copied by hand in Copy, into the instance the constructor allocated.
		/// </summary>
		[NNonCloneableField]
		internal NDrawImageInfo m_BackgroundImageInfo;

		public NMenuOptions()
		{
			m_ColOnLeft = true;
			m_ImageSpace = true;
			m_Shadow = true;
			m_szImageSize = new Size(16, 16);
			m_szCommandSize = new Size(20, 20);
			m_BackgroundImageInfo = new NDrawImageInfo();
		}
		/// <summary>
		/// Ties the options to command properties, so layout-affecting setters can reach
		/// m_Props.m_Owner.
		/// </summary>
		internal NMenuOptions(NCommandProperties props)
			:this()
		{
			m_Props = props;
		}

		public void Copy(NMenuOptions options)
		{
			// After the general field copy, the palette and background info are copied into this
			// object's own instances.
			NUISystem.CopyFields(options,this);
			AddPalette(options.m_Palette);
			m_BackgroundImageInfo.Copy(options.m_BackgroundImageInfo);
		}

		public DialogResult ShowEditor()
		{
			// With no palette given, the dialog takes the global NUIManager palette.
			return ShowEditor(NUIManager.m_Palette);
		}
		public DialogResult ShowEditor(NPalette palette)
		{
			// The editor works on a copy, so Cancel leaves this instance untouched.
			NMenuOptions temp = new NMenuOptions();
			temp.Copy(this);

			ContextMenuEditor editor = new ContextMenuEditor(temp);
			TemplateForm dlg = new TemplateForm(editor);
			NUIManager.ApplyPalette(dlg,palette);
			DialogResult result =dlg.ShowDialog();
			if(result == DialogResult.OK)
				Copy(temp);	
			return result;		
		}
		//internal functions//
		///<summary>
		///Sets a value to the internal palette.
		///</summary>
		internal void AddPalette(NPalette palette)
		{
			// A null source clears the palette: any palette held is disposed and the field is set
			// to null.
			if(palette == null)
			{
				if(m_Palette != null)
				{
					m_Palette.Dispose();
					m_Palette = null;
				}
				return;
			}

			// A palette is created on first use, and the source's values are copied into it rather
			// than sharing the caller's instance.
			if(m_Palette == null)
				m_Palette = new NUIPalette();
			m_Palette.Copy(palette);
		}

		///<summary>
		///Overriden to return "MenuOptions".
		///</summary>
		public override string ToString()
		{			
			return "MenuOptions";			
		}

		//////////////IPropertyPageProvider implementation////////////////
		///<summary>
		///Returns null.
		///</summary>
		public NPropertyPage PropertyPage
		{
			get
			{
				// No property page is provided for these options.
				return null;
			}
		}
		//////////////////////////////////////public properties//////////////////////////
		[DefaultValue(false)]
		[Category("Nevron.MenuOptions")]
		[Description("Gets or sets a value indicating whether the menu window will display both image and checkmark.")]
		public bool ImageAndCheck
		{
			get
			{
				return m_ImageAndCheck;
			}
			set
			{
				// Returning early on an unchanged value avoids a needless full relayout.
				if(value == m_ImageAndCheck)return;
				m_ImageAndCheck = value;
				// A relayout happens only when attached to properties that have an owner.
				if(m_Props != null && m_Props.m_Owner != null)
					m_Props.m_Owner.LayoutMenus(true,UpdateScope.Total);
			}
		}        
		[Description("Gets or sets a value indicating whether the menu window will have a column on its left side.")]
		[Category("Nevron.MenuOptions")]
		[DefaultValue(true)]
		public bool ColumnOnLeft
		{
			get
			{
				return m_ColOnLeft;
			}
			set
			{
				if(value == m_ColOnLeft)return;
				m_ColOnLeft = value;
				if(m_Props != null && m_Props.m_Owner != null)
					m_Props.m_Owner.LayoutMenus(true,UpdateScope.Total);
			}
		}
		[Category("Nevron.MenuOptions")]
		[Description("Gets or sets a value indicating whether the menu window will preserve space for displaying images/checkmarks.")]
		[DefaultValue(true)]
		public bool ImageSpace
		{
			get
			{
				return m_ImageSpace;
			}
			set
			{
				if(value == m_ImageSpace)return;
				m_ImageSpace = value;
				if(m_Props != null && m_Props.m_Owner != null)
					m_Props.m_Owner.LayoutMenus(true,UpdateScope.Total);
			}
		}
        [Description("Gets or sets a value whether the menu will display shadow.")]
		[Category("Nevron.MenuOptions")]
		[DefaultValue(true)]
		public bool Shadow
		{
			get
			{
				return m_Shadow;
			}
			set
			{
				// Unlike the other flags, Shadow does not trigger a relayout.
				if(value == m_Shadow)return;
				m_Shadow = value;
			}
		}
		[Browsable(false)]
		public NPalette Palette
		{
			get
			{
				return m_Palette;
			}
			set
			{
				// The setter stores the given reference itself, unlike AddPalette, which copies
				// values. Null is rejected here, whereas AddPalette(null) clears the palette.
				if(value == null)
					throw new ArgumentException("You may not set null as a Palette.");
				m_Palette = value;
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			// With no palette set, nothing is written.
			if(m_Palette == null)
				return false;
			return m_Palette.ShouldSerialize();
		}
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Description("Gets or sets the image info used to draw background.")]
		[Category("Nevron.MenuOptions")]
		public NDrawImageInfo BackgroundImageInfo
		{
			get
			{
				return m_BackgroundImageInfo;
			}
			set
			{
				if(value == null)
					throw new ArgumentException("You may not set null as a BackgroundImageInfo.");
				m_BackgroundImageInfo = value;
			}
		}
		[NObfuscatorVisible(false)]
        private bool ShouldSerializeBackgroundImageInfo()
		{
			return NUISystem.ShouldSerializeObject(m_BackgroundImageInfo);
		}
		[Category("Nevron.MenuOptions")]
		[Description("Gets or sets the image size for the menu window.")]
		public Size ImageSize
		{
			get
			{
				return m_szImageSize;
			}
			set
			{
				// The minimum is checked before the equality test, so Size(3, 16) throws even when
				// unchanged.
				if(value.Width < 4 || value.Height <4)
					throw new ArgumentException("Minimum image size is Size(4, 4)!");

				if(m_szImageSize == value)return;
				m_szImageSize = value;
				if(m_Props != null && m_Props.m_Owner != null)
					m_Props.m_Owner.LayoutMenus(true,UpdateScope.Total);
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeImageSize()
		{
			// Written only when it differs from the 16x16 default.
			return m_szImageSize != new Size(16, 16);
		}
		[Description("Gets or sets the command size for the menu window.")]
		[Category("Nevron.MenuOptions")]
		public Size CommandSize
		{
			get
			{
				return m_szCommandSize;
			}
			set
			{
				// Minimum 4 in each dimension; Size(20, 3) throws.
				if(value.Width < 4 || value.Height <4)
					throw new ArgumentException("Minimum command size is Size(4, 4)!");		

				if(m_szCommandSize == value)
					return;
				m_szCommandSize = value;
				if(m_Props != null && m_Props.m_Owner != null)
					m_Props.m_Owner.LayoutMenus(true,UpdateScope.Total);
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeCommandSize()
		{
			// Written only when it differs from the 20x20 default.
			return m_szCommandSize != new Size(20, 20);

		}
	}
}
