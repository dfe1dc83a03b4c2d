/*
 * Holds the settings shared by all menus: animation kind and length, shadow on/off with its offset
 * and colour, drop-down delay, and the window type used for menus. The constructor calls Reset, so
 * a new instance always starts from the defaults there. Copy duplicates every instance field by
 * reflection. ShowEditor edits such a copy in a dialog and writes it back only on OK. The property
 * setters enforce ranges, while Copy and Reset write the fields directly.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;

using System.Reflection;
using System.Windows.Forms;

using Nevron.UI;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	[Editor(typeof(GlobalMenuOptionsUITypeEditor),typeof(UITypeEditor))]
	public class NGlobalMenuOptions : INPropertyPageProvider
	{
		////////////////////////////////////////////////////////////////////////
		//Special Fields                                                      //
		////////////////////////////////////////////////////////////////////////
		internal MenuAnimation m_Animation;
		internal bool m_Shadow;
		internal int m_ShadowOffset;
		internal int  m_AnimLength;
		internal int m_DropDownDelay;

		internal Color m_ShadowColor;
		internal Type m_DefaultMenuType;

		/////////////////////////////////////////////////////////////////////////

		//ctor
		public NGlobalMenuOptions()
		{
			Reset();
		}

		///<summary>
		///Overriden to return "Global Menus Options".
		///</summary>
		public override string ToString()
		{			
			return "Global Menus Options";			
		}

		///how does it work - we want to copy all the fields without knowing their values.
		///we iterate them as objects and then we set their values with the equal values from
		///the other NGlobalMenuOptions parameter
		public void Copy(NGlobalMenuOptions props)
		{			
			// Fields are read from this object's runtime type, public and non-public alike. props
			// must therefore carry the same fields, and a null props throws from GetValue.
			BindingFlags BF = BindingFlags.Instance|BindingFlags.Public | BindingFlags.NonPublic;
			FieldInfo[] members =  this.GetType().GetFields(BF);

			for(int i =0;i < members.Length; i++)
				members[i].SetValue(this,members[i].GetValue(props));
		}
		public void Reset()
		{
			// These values must match the DefaultValue attributes on the properties below and the
			// default colour in ShouldSerializeShadowColor.
			m_Animation = MenuAnimation.Fade;
			m_ShadowOffset =4;

			m_Shadow = true;

			m_AnimLength = 150;
			m_DropDownDelay = 250;
			// ControlDarkDark at alpha 100; ShouldSerializeShadowColor compares against the same
			// colour.
			m_ShadowColor = Color.FromArgb(100, SystemColors.ControlDarkDark);
			m_DefaultMenuType = typeof(NMenuWindow);
		}
		///<summary>
		///Shows the GlobalMenusEditor.
		///</summary>
		///<returns>DialogResult - Ok if all changes were saved successfully.</returns>
		public DialogResult ShowEditor()
		{
			// The dialog edits a copy, so Cancel leaves this instance unchanged.
			NGlobalMenuOptions temp = new NGlobalMenuOptions();
			temp.Copy(this);

			GlobalMenusEditor editor = new GlobalMenusEditor(temp);
			TemplateForm dlg = new TemplateForm(editor);
			DialogResult result =dlg.ShowDialog();
			if(result == DialogResult.OK)
				Copy(temp);
			dlg.Dispose();
			return result;
		}
		///<summary>
		///Shows the GlobalMenusEditor.
		///</summary>
		///<returns>DialogResult - Ok if all changes were saved successfully.</returns>
		public DialogResult ShowEditor(NPalette pall)
		{
			NGlobalMenuOptions temp = new NGlobalMenuOptions();
			temp.Copy(this);

			GlobalMenusEditor editor = new GlobalMenusEditor(temp);
			TemplateForm dlg = new TemplateForm(editor);
			// A palette is applied to the dialog only when one is passed; null keeps the dialog's
			// default look.
			if(pall != null)
				NUIManager.ApplyPalette(dlg,pall);
			DialogResult result =dlg.ShowDialog();
			if(result == DialogResult.OK)
				Copy(temp);
			return result;
		}

		///<summary>
		///Returns the property page for these options.
		///</summary>
		[Browsable(false)]
		public NPropertyPage PropertyPage
		{
			get
			{
				// The page edits this instance directly, not a copy, so changes apply as they are
				// made.
				GlobalMenusEditor editor = new GlobalMenusEditor(this);			
				return editor;
			}
		}

		[DefaultValue(MenuAnimation.Fade)]
		[Description("Gets or sets the animation type for menus.")]
		[Category("Nevron.MenuProperties")]
		public MenuAnimation Animation
		{
			get
			{
				return m_Animation;
			}
			set
			{
				m_Animation = value;
			}
		}
		[Description("Gets or sets a value indicating whether the menu window displays shadow.")]
		[DefaultValue(true)]
		[Category("Nevron.MenuProperties")]
		public bool HasShadow
		{
			get
			{
				return m_Shadow;
			}
			set
			{
				m_Shadow = value;
			}
		}
		[DefaultValue(4)]
		[Description("Gets or sets a value between 1 and 10 which specifies the offset for shadows(if any).")]
		[Category("Nevron.MenuProperties")]
		public int ShadowOffset
		{
			get
			{
				return m_ShadowOffset;
			}
			set
			{
				// The range is inclusive: 1 and 10 are accepted, while 0 or 11 throw.
				if(value < 1 || value > 10)
					throw new ArgumentException("The specified value must be between 1 and 10");
				
				m_ShadowOffset = value;;
			}
		}
		[DefaultValue(150)]
		[Description("Gets or sets a value between 50 and 500 which specifies the time of menu animation (if any).")]
		[Category("Nevron.MenuProperties")]
		public int AnimationLength
		{
			get
			{
				return m_AnimLength;
			}
			set
			{
				// The range is 50 to 500 inclusive; 49 throws.
				if(value <50 || value > 500)
					throw new ArgumentException("The specified value must be between 50 and 500");
				m_AnimLength = value;;
			}
		}		
		[DefaultValue(250)]
		[Description("Gets or sets a value between 100 and 1000 which specifies the delay before a command will display its child menu when hovered.")]
		[Category("Nevron.MenuProperties")]
		public int DropDownDelay
		{
			get
			{
				return m_DropDownDelay;
			}
			set
			{
				// The range is 100 to 1000 inclusive; 1001 throws.
				if(value <100 || value > 1000)
					throw new ArgumentException("The specified value must be between 100 and 1000");
				m_DropDownDelay = value;;
			}
		}		
		[Description("Gets or sets the color used to fill shadow areas.")]
		[Category("Nevron.MenuProperties")]
		public Color ShadowColor
		{
			get
			{
				return m_ShadowColor;
			}
			set
			{
				// Assignment is skipped when NColorHelper reports the colours equal.
				if(NColorHelper.AreEqual(m_ShadowColor, value, true)) return;
				m_ShadowColor = value; 
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeShadowColor()
		{
			Color c = Color.FromArgb(100, SystemColors.ControlDarkDark);
			// The colour is serialized only when it differs from the default that Reset sets.
			return !NColorHelper.AreEqual(m_ShadowColor, c, true);
		}


		public Type DefaultMenuType
		{
			get
			{
				return m_DefaultMenuType;
			}
			set
			{
				// Null is rejected, so the type set by Reset is replaced only by a real type.
				if(value == null)
					throw new ArgumentNullException("Default Menu Type");
				m_DefaultMenuType = value;
			}
		}
	}
}
