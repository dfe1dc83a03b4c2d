/*
 * Holds a named set of UI colours, each kept in its own NColorInfo entry that pairs a default
 * colour, a custom colour and an IsDefault flag. The constructor allocates the entries and marks
 * them all default. Equals, Copy and SetDefault walk the fields by reflection, so they cover every
 * entry without naming it. Each colour is exposed twice: as a Color property for the designer,
 * with a ShouldSerialize method, and as a hidden int ARGB property that XML serialization reads
 * and writes in place of the Color, which is marked XmlIgnore.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Xml.Serialization;
using Nevron.Utility;
using System.Reflection;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A colour scheme object whose state is nothing but NColorInfo entries; the reflection-based
	/// members below depend on that, since they treat every instance field as either a bool or an
	/// NColorInfo.
	/// </summary>
	[Serializable]
	public class NColorTable
	{
		#region Fields

		/// <summary>
		/// Twenty-one of the entries are allocated in Create; each is read through its Color member
		/// and written through DefaultColor, CustomColor and IsDefault.
		/// </summary>
		internal NColorInfo m_Border;
		internal NColorInfo m_SelectedBorder;
		internal NColorInfo m_ControlBorder;
		internal NColorInfo m_Caption;
		internal NColorInfo m_CaptionText;
		internal NColorInfo m_Control;

		internal NColorInfo m_ControlText;
		internal NColorInfo m_ControlLight;
		internal NColorInfo m_ControlDark;

		internal NColorInfo m_HighlightLight;
		internal NColorInfo m_HighlightDark;

		internal NColorInfo m_PressedLight;
		internal NColorInfo m_PressedDark;
		
		internal NColorInfo m_CheckedDark;
		internal NColorInfo m_CheckedLight;
		
		internal NColorInfo m_Menu;
		internal NColorInfo m_MenuText;

		internal NColorInfo m_Highlight;
		internal NColorInfo m_HighlightText;

		internal NColorInfo m_Window;
		internal NColorInfo m_WindowText;

		/// <summary>
		/// These two get their instances from field initializers, which run before the constructor
		/// body, so they are never null even though Create skips them. No property here exposes
		/// them and Reset leaves them alone, but Equals, Copy and SetDefault still include them
		/// because they walk every field.
		/// </summary>
		internal NColorInfo m_EditBorder = new NColorInfo ();
		internal NColorInfo m_BorderLight = new NColorInfo ();
		#endregion

		#region Constructor
		/// <summary>
		/// Create must run before SetDefault, because SetDefault reaches entries through the fields
		/// and skips any that are still null. Reset is not called here, so custom colours start as
		/// NColorInfo's constructor leaves them, apart from the two caption entries.
		/// </summary>
		public NColorTable ()
		{
			// Create AND Initialize
			Create ();
			SetDefault (true);
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Returns the base object's identity hash; the value is not computed from the colours that
		/// Equals compares.
		/// </summary>
		public override int GetHashCode ()
		{
			return base.GetHashCode ();
		}

		/// <summary>
		/// Two tables are equal when every field holds NColorInfo entries that are equal by
		/// NColorInfo.Equals. Anything that is not an NColorTable, including null, gives false.
		/// </summary>
		public override bool Equals (object obj)
		{
			if (! (obj is NColorTable))
			{
				return false;
			}

			NColorTable table = obj as NColorTable;

			BindingFlags flags = BindingFlags.Instance | 
				BindingFlags.Public | BindingFlags.NonPublic;

			// GetType returns the runtime type, so the field list comes from the actual class of
			// this instance.
			FieldInfo[] fields = GetType ().GetFields (flags);
			foreach (FieldInfo f in fields)
			{
				// if not NColorInfo skip it
				object value = f.GetValue (this);
				// Bool fields are passed over; any other value is cast to NColorInfo, so every
				// remaining field must hold one.
				if (value is bool)
					continue;

				NColorInfo thisInfo = (NColorInfo) value;
				NColorInfo objInfo = (NColorInfo) f.GetValue (table);
					
				// Stops at the first entry that differs. For example, if only m_Menu differs, the
				// result is false as soon as that field is reached, whatever the order of the
				// list.
				if (!thisInfo.Equals (objInfo))
				{
					return false;
				}
			}

			return true;
		}
		#endregion

		#region Init Methods

		/// <summary>
		/// Copies another table's colours field by field into this one. It writes into this table's
		/// existing entry objects rather than assigning the other table's entries, and table must
		/// not be null, because reading an instance field from a null target throws.
		/// </summary>
		public void Copy (NColorTable table)
		{
			BindingFlags flags = BindingFlags.Instance | 
				BindingFlags.Public | BindingFlags.NonPublic;

			FieldInfo[] fields = GetType ().GetFields (flags);
			foreach (FieldInfo f in fields)
			{
				// if not NColorInfo skip it
				object value = f.GetValue (this);
				if (value is bool)
					continue;

				NColorInfo thisInfo = (NColorInfo) value;
				NColorInfo colorInfo = (NColorInfo) f.GetValue (table);
					
				// All three members are copied, so the IsDefault state, and with it the
				// ShouldSerialize results, follows the source table too.
				thisInfo.DefaultColor = colorInfo.DefaultColor;
				thisInfo.CustomColor = colorInfo.CustomColor;
				thisInfo.IsDefault = colorInfo.IsDefault;
			}
		}

		/// <summary>
		/// Sets IsDefault on every entry to the same value. true makes every ShouldSerialize method
		/// below return false, and false makes all of them return true.
		/// </summary>
		public void SetDefault (bool isDefault)
		{
			BindingFlags flags = BindingFlags.Instance | 
				BindingFlags.Public | BindingFlags.NonPublic;

			FieldInfo[] fields = GetType ().GetFields (flags);
			foreach (FieldInfo f in fields)
			{
				// if not NColorInfo skip it
				object value = f.GetValue (this);
				// Unlike Equals and Copy, this test uses "is NColorInfo", so a null field or a
				// field of any other type is skipped instead of cast.
				if (!(value is NColorInfo))
					continue;

				NColorInfo thisInfo = (NColorInfo) f.GetValue (this);
					
				thisInfo.IsDefault = isDefault;
			}
		}

		/// <summary>
		/// Fills in custom colours from the current system colours for fifteen entries. Control,
		/// ControlBorder, Highlight, MenuText, Window, WindowText, EditBorder and BorderLight are
		/// not touched.
		/// </summary>
		public void Reset ()
		{
			// Only CustomColor is written here; DefaultColor and IsDefault keep their values.
			m_Border.CustomColor = SystemColors.ControlDarkDark;
			// The selected border and pressed-dark entries both take ControlPaint.Dark of the
			// system highlight, so they start out as the same colour.
			m_SelectedBorder.CustomColor = ControlPaint.Dark (SystemColors.Highlight);

			m_ControlText.CustomColor = SystemColors.ControlText;
			m_HighlightText.CustomColor = SystemColors.ControlText;

			m_Caption.CustomColor = SystemColors.ControlDarkDark;
			m_CaptionText.CustomColor = SystemColors.ControlLightLight;

			m_ControlLight.CustomColor = ControlPaint.LightLight (SystemColors.Control);
			m_ControlDark.CustomColor = SystemColors.Control;

			m_HighlightLight.CustomColor = ControlPaint.LightLight (SystemColors.Highlight);
			m_HighlightDark.CustomColor = SystemColors.Highlight;

			m_PressedLight.CustomColor = ControlPaint.Light(SystemColors.Highlight);
			m_PressedDark.CustomColor = ControlPaint.Dark (SystemColors.Highlight);

			// The checked pair copies the pressed pair, so these lines must stay after the two
			// pressed assignments; above them, they would copy the pressed colours from before
			// this call.
			m_CheckedDark.CustomColor = m_PressedDark.CustomColor;
			m_CheckedLight.CustomColor = m_PressedLight.CustomColor;
			
			m_Menu.CustomColor = SystemColors.Window;
		}

		/// <summary>
		/// Gives each of the twenty-one entries a new instance, replacing whatever the fields held
		/// before. Only the two caption entries get a starting colour here, the same system colours
		/// Reset later assigns to them.
		/// </summary>
		internal void Create ()
		{
			m_Border = new NColorInfo ();
			// no scheme sets the caption colours: they keep those that Reset gives
			m_Caption = new NColorInfo (SystemColors.ControlDarkDark);
			m_CaptionText = new NColorInfo (SystemColors.ControlLightLight);

			m_CheckedDark = new NColorInfo ();
			m_CheckedLight = new NColorInfo ();
			m_Control = new NColorInfo ();
			m_ControlBorder = new NColorInfo ();
			m_ControlDark = new NColorInfo ();
			m_ControlLight = new NColorInfo ();
			m_ControlText = new NColorInfo ();

			m_Highlight = new NColorInfo ();
			m_HighlightText = new NColorInfo ();
			m_HighlightLight = new NColorInfo ();
			m_HighlightDark = new NColorInfo ();
			m_Menu = new NColorInfo ();
			m_MenuText = new NColorInfo ();

			m_PressedLight = new NColorInfo ();
			m_PressedDark = new NColorInfo ();
			m_SelectedBorder = new NColorInfo ();
			m_Window = new NColorInfo ();
			m_WindowText = new NColorInfo ();
		}
		#endregion

		#region Serialization Helpers
		/// <summary>
		/// Returns true exactly when the entry is not flagged as default, so only entries with
		/// IsDefault false are written out.
		/// </summary>
		internal bool ShouldSerializeColor (NColorInfo info)
		{
			if (!info.IsDefault)
				return true;
			else 
				return false;
		}

		/// <summary>
		/// This and the other hidden int properties mirror the Color properties as a single ARGB
		/// integer. They are kept out of the property grid and code completion, and XML
		/// serialization uses them because the Color properties carry XmlIgnore.
		/// </summary>
		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int ControlArgb
		{
			get
			{
				return m_Control.Color.ToArgb ();
			}
			set
			{
				// Color.FromArgb reads the int as alpha, red, green and blue bytes. For example,
				// -65536 (0xFFFF0000) becomes opaque red, which ToArgb turns back into -65536. A
				// system or named colour comes back as a plain ARGB value without its name.
				Color color = Color.FromArgb (value);
				m_Control.DefaultColor = color;
				m_Control.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int ControlLightArgb
		{
			get
			{
				return m_ControlLight.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_ControlLight.DefaultColor = color;
				m_ControlLight.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int ControlDarkArgb
		{
			get
			{
				return m_ControlDark.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_ControlDark.DefaultColor = color;
				m_ControlDark.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int ControlTextArgb
		{
			get
			{
				return m_ControlText.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_ControlText.DefaultColor = color;
				m_ControlText.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int CaptionArgb
		{
			get
			{
				return m_Caption.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_Caption.DefaultColor = color;
				m_Caption.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int CaptionTextArgb
		{
			get
			{
				return m_CaptionText.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_CaptionText.DefaultColor = color;
				m_CaptionText.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int BorderArgb
		{
			get
			{
				return m_Border.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_Border.DefaultColor = color;
				m_Border.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int SelectedBorderArgb
		{
			get
			{
				return m_SelectedBorder.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_SelectedBorder.DefaultColor = color;
				m_SelectedBorder.CustomColor = color;
			}
		}

		/// <summary>
		/// ControlBorder has no Reset value, so after construction its colour comes only from this
		/// setter, the Color property or Copy.
		/// </summary>
		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int ControlBorderArgb
		{
			get
			{
				return m_ControlBorder.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_ControlBorder.DefaultColor = color;
				m_ControlBorder.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]			
		public int HighlightArgb
		{
			get
			{
				return m_Highlight.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_Highlight.DefaultColor = color;
				m_Highlight.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int HighlightTextArgb
		{
			get
			{
				return m_HighlightText.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_HighlightText.DefaultColor = color;
				m_HighlightText.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int HighlightLightArgb
		{
			get
			{
				return m_HighlightLight.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_HighlightLight.DefaultColor = color;
				m_HighlightLight.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int HighlightDarkArgb
		{
			get
			{
				return m_HighlightDark.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_HighlightDark.DefaultColor = color;
				m_HighlightDark.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int PressedDarkArgb
		{
			get
			{
				return m_PressedDark.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_PressedDark.DefaultColor = color;
				m_PressedDark.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int PressedLightArgb
		{
			get
			{
				return m_PressedLight.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_PressedLight.DefaultColor = color;
				m_PressedLight.CustomColor = color;
			}
		}

		/// <summary>
		/// The checked pair has no Color property; outside the class it is read and written only
		/// through these two int properties, and Reset also sets it.
		/// </summary>
		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int CheckedDarkArgb
		{
			get
			{
				return m_CheckedDark.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_CheckedDark.DefaultColor = color;
				m_CheckedDark.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int CheckedLightArgb
		{
			get
			{
				return m_CheckedLight.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_CheckedLight.DefaultColor = color;
				m_CheckedLight.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int MenuArgb
		{
			get
			{
				return m_Menu.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_Menu.DefaultColor = color;
				m_Menu.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int MenuTextArgb
		{
			get
			{
				return m_MenuText.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_MenuText.DefaultColor = color;
				m_MenuText.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int WindowArgb
		{
			get
			{
				return m_Window.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_Window.DefaultColor = color;
				m_Window.CustomColor = color;
			}
		}

		[EditorBrowsable (EditorBrowsableState.Never)]
		[Browsable (false)]
		public int WindowTextArgb
		{
			get
			{
				return m_WindowText.Color.ToArgb ();
			}
			set
			{
				Color color = Color.FromArgb (value);
				m_WindowText.DefaultColor = color;
				m_WindowText.CustomColor = color;
			}
		}
	
		#endregion

		#region Color Properties

		/// <summary>
		/// The setter puts the same value into DefaultColor and CustomColor, so the entry holds
		/// that colour in both slots. It leaves IsDefault unchanged, so setting a colour does not
		/// change what ShouldSerializeControl reports.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the control background color.")]
		public Color Control
		{
			get
			{
				return m_Control.Color;
			}

			set
			{
				m_Control.DefaultColor = value;
				m_Control.CustomColor = value;
			}
		}

		/// <summary>
		/// Private ShouldSerialize methods are found by name through TypeDescriptor, so each one
		/// must stay named after its property. Renaming one side breaks the pairing.
		/// </summary>
		private bool ShouldSerializeControl ()
		{
			return ShouldSerializeColor (m_Control);
		}

		[Description("Gets or sets the begin color of the background gradient")]
		[XmlIgnore]
		public Color ControlLight
		{
			get
			{
				return m_ControlLight.Color;
			}

			set
			{
				m_ControlLight.DefaultColor = value;
				m_ControlLight.CustomColor = value;
			}
		}

		private bool ShouldSerializeControlLight ()
		{
			return ShouldSerializeColor (m_ControlLight);
		}

		[XmlIgnore]
		[Description("Gets or sets the end color of the background gradient")]
		public Color ControlDark
		{
			get
			{
				return m_ControlDark.Color;
			}

			set
			{
				m_ControlDark.DefaultColor = value;
				m_ControlDark.CustomColor = value;
			}
		}

		private bool ShouldSerializeControlDark ()
		{
			return ShouldSerializeColor (m_ControlDark);
		}

		/// <summary>
		/// Highlight is not touched by Reset, although several derived entries there start from the
		/// system highlight colour rather than from this value.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the highlight color.")]
		public Color Highlight
		{
			get
			{
				return m_Highlight.Color;
			}

			set
			{
				m_Highlight.DefaultColor = value;
				m_Highlight.CustomColor = value;
			}
		}

		private bool ShouldSerializeHighlight ()
		{
			return	ShouldSerializeColor (m_Highlight);
		}

		[XmlIgnore]
		[Description("Gets or sets the end color of the hover(select) gradient.")]
		public Color HighlightLight
		{
			get
			{
				return m_HighlightLight.Color;
			}

			set
			{
				m_HighlightLight.DefaultColor = value;
				m_HighlightLight.CustomColor = value;
			}
		}

		private bool ShouldSerializeHighlightLight ()
		{
			return ShouldSerializeColor (m_HighlightLight);
		}

		[XmlIgnore]
		[Description("Gets or sets the end color of the hover(select) gradient.")]
		public Color HighlightDark
		{
			get
			{
				return m_HighlightDark.Color;
			}

			set
			{
				m_HighlightDark.DefaultColor = value;
				m_HighlightDark.CustomColor = value;
			}
		}

		private bool ShouldSerializeHighlightDark ()
		{
			return ShouldSerializeColor (m_HighlightDark);
		}

		[XmlIgnore]
		[Description("Gets or sets the begin color of the push gradient.")]
		public Color PressedLight
		{
			get
			{
				return m_PressedLight.Color;
			}

			set
			{
				m_PressedLight.DefaultColor = value;
				m_PressedLight.CustomColor = value;
			}
		}

		private bool ShouldSerializePressedLight ()
		{
			return ShouldSerializeColor (m_PressedLight);
		}

		/// <summary>
		/// Reset copies this colour into CheckedDark only while it runs; setting PressedDark
		/// afterwards does not update the checked entry.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the end color of the push gradient.")]
		public Color PressedDark
		{
			get
			{
				return m_PressedDark.Color;
			}

			set
			{
				m_PressedDark.DefaultColor = value;
				m_PressedDark.CustomColor = value;
			}
		}

		private bool ShouldSerializePressedDark ()
		{
			return ShouldSerializeColor (m_PressedDark);
		}

		[XmlIgnore]
		[Description("Gets or sets the menu background color.")]
		public Color Menu
		{
			get
			{
				return m_Menu.Color;
			}

			set
			{
				m_Menu.DefaultColor = value;
				m_Menu.CustomColor = value;
			}
		}

		private bool ShouldSerializeMenu ()
		{
			return ShouldSerializeColor (m_Menu);
		}

		[XmlIgnore]
		[Description("Gets or sets the menu text color.")]
		public Color MenuText
		{
			get
			{
				return m_MenuText.Color;
			}

			set
			{
				m_MenuText.DefaultColor = value;
				m_MenuText.CustomColor = value;
			}
		}

		private bool ShouldSerializeMenuText ()
		{
			return	ShouldSerializeColor (m_MenuText);
		}

		[XmlIgnore]
		[Description("Gets or sets the default text color.")]
		public Color ControlText
		{
			get
			{
				return m_ControlText.Color;
			}

			set
			{
				m_ControlText.DefaultColor = value;
				m_ControlText.CustomColor = value;
			}
		}

		private bool ShouldSerializeControlText ()
		{
			return ShouldSerializeColor (m_ControlText);
		}

		[XmlIgnore]
		[Description("Gets or sets the selected text color.")]
		public Color HighlightText
		{
			get
			{
				return m_HighlightText.Color;
			}

			set
			{
				m_HighlightText.DefaultColor = value;
				m_HighlightText.CustomColor = value;
			}
		}

		private bool ShouldSerializeHighlightText ()
		{
			return ShouldSerializeColor (m_HighlightText);
		}

		/// <summary>
		/// The caption entries are the only ones Create gives a starting colour, so they hold a
		/// colour even before Reset is called.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the caption color.")]
		public Color Caption
		{
			get
			{
				return m_Caption.Color;
			}

			set
			{
				m_Caption.DefaultColor = value;
				m_Caption.CustomColor = value;
			}
		}

		private bool ShouldSerializeCaption ()
		{
			return	ShouldSerializeColor (m_Caption);
		}

		[XmlIgnore]
		[Description("Gets or sets the caption text color.")]
		public Color CaptionText
		{
			get
			{
				return m_CaptionText.Color;
			}

			set
			{
				m_CaptionText.DefaultColor = value;
				m_CaptionText.CustomColor = value;
			}
		}

		private bool ShouldSerializeCaptionText ()
		{
			return ShouldSerializeColor (m_CaptionText);
		}

		[XmlIgnore]
		[Description("Gets or sets the border color.")]
		public Color Border
		{
			get
			{
				return m_Border.Color;
			}

			set
			{
				m_Border.DefaultColor = value;
				m_Border.CustomColor = value;
			}
		}

		private bool ShouldSerializeBorder ()
		{
			return ShouldSerializeColor (m_Border);
		}

		[XmlIgnore]
		[Description("Gets or sets the control border color.")]
		public Color ControlBorder
		{
			get
			{
				return m_ControlBorder.Color;
			}

			set
			{
				m_ControlBorder.DefaultColor = value;
				m_ControlBorder.CustomColor = value;

			}
		}
			

		private bool ShouldSerializeControlBorder ()
		{
			return ShouldSerializeColor (m_ControlBorder);
		}

		[XmlIgnore]
		[Description("Gets or sets the selected border color.")]
		public Color SelectedBorder
		{
			get
			{
				return m_SelectedBorder.Color;
			}

			set
			{
				m_SelectedBorder.DefaultColor = value;
				m_SelectedBorder.CustomColor = value;
			}
		}


		private bool ShouldSerializeSelectedBorder ()
		{
			return	ShouldSerializeColor (m_SelectedBorder);
		}

		/// <summary>
		/// Window and WindowText are left alone by Reset, so, like Control, they only change
		/// through their setters, the int mirrors or Copy.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the background color of a window.")]
		public Color Window
		{
			get
			{
				return m_Window.Color;
			}

			set
			{
				m_Window.DefaultColor = value;
				m_Window.CustomColor = value;
			}
		}

		private bool ShouldSerializeWindow ()
		{
			return	ShouldSerializeColor (m_Window);
		}

		[XmlIgnore]
		[Description("Gets or sets the foreground color of a window.")]
		public Color WindowText
		{
			get
			{
				return m_WindowText.Color;
			}

			set
			{
				m_WindowText.DefaultColor = value;
				m_WindowText.CustomColor = value;
			}
		}

		/// <summary>
		/// Like every ShouldSerialize method here, this reports only the entry's IsDefault flag and
		/// never compares the colour itself with a default.
		/// </summary>
		private bool ShouldSerializeWindowText ()
		{
			return ShouldSerializeColor (m_WindowText);
		}

		#endregion
	}
}
