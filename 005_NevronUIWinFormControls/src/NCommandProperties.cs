/*
 * Holds the settings shared by a command or a command context and passes them between instances.
 * Setters that affect layout or painting go through OnPropertyChanged, which raises
 * PropertyChanged and asks the owning command to update its parent. Some setters (Tooltip, ID,
 * DropDownBehaviour, Selectable, AutoClose) only store the value and notify nobody. Copy is what
 * NCommandData and NCommandContextData use to take a snapshot on save and to write it back on
 * load. The fields marked NonSerialized (owner, image list, source, marked flag and the event
 * handlers) do not survive serialization.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The common properties of a command or a command context: text, images, shortcut, style and
	/// drop-down behaviour.
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NCommandProperties
	{
		#region Constructors
		public NCommandProperties()
		{
			// Text starts empty rather than null; the Text setter keeps it that way. An index of
			// -1 for the three images stands for "no image".
			m_sText = "";
			m_ImageIndex = -1;
			m_HoverImageIndex = -1;
			m_PressedImageIndex = -1;
			m_Shortcut = new NShortcut();
			m_bVisible = true;
			m_bImage = true;
			m_bText = true;
			m_bSelectable = true;
			m_bAutoClose = true;
			m_bCustomizable = true;
			// Menu options are created with a reference back to this object. Copy relies on this
			// instance existing, because it copies into it instead of replacing it.
			m_MenuOptions = new NMenuOptions(this);
		}
		public NCommandProperties(NCommand owner) : this()
		{
			// With an owner set, OnPropertyChanged also calls the owner's UpdateParent, and the
			// Style and Visible setters push their values into the owner.
			m_Owner = owner;
		}
		#endregion

		#region Events
		/// <summary>
		/// Handlers are not serialized, so a deserialized instance starts with no subscribers.
		/// </summary>
		[NonSerialized]
		private CommandPropertyChangedEventHandler m_PropertyChanged;
		/// <summary>
		/// Fired when a property is changed through its setter.
		/// </summary>
		public event CommandPropertyChangedEventHandler PropertyChanged
		{
			add
			{
				m_PropertyChanged += value;
			}
			remove
			{
				m_PropertyChanged -= value;
			}
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Copies the values (not the owner) of the given properties; the shortcut and the menu
		/// options are copied into this object's own instances.
		/// </summary>
		public void Copy(NCommandProperties props)
		{
			// Copying from itself is skipped so that nothing is lost. A null source leaves every
			// value as it is.
			if(props == null || props == this)
				return;

			m_sText = props.m_sText;
			m_sTooltip = props.m_sTooltip;
			m_iID = props.m_iID;
			m_ImageIndex = props.m_ImageIndex;
			m_HoverImageIndex = props.m_HoverImageIndex;
			m_PressedImageIndex = props.m_PressedImageIndex;
			// The image list is copied by reference. The data classes' LoadData overwrite the
			// saved one with the target's current list before calling Copy, because the list is
			// not serialized.
			m_ImageList = props.m_ImageList;
			m_bHasOwnImageList = props.m_bHasOwnImageList;
			// A new NShortcut is built from the key and modifier, so the two objects never share
			// one shortcut instance. This expects props.m_Shortcut to be non-null.
			m_Shortcut = new NShortcut(props.m_Shortcut.m_Key, props.m_Shortcut.m_Modifier);
			m_Style = props.m_Style;
			m_ShowArrow = props.m_ShowArrow;
			m_DropDownBehaviour = props.m_DropDownBehaviour;
			m_MenuType = props.m_MenuType;
			// Copied into the existing NMenuOptions so that its link back to this object is kept.
			m_MenuOptions.Copy(props.m_MenuOptions);
			m_Source = props.m_Source;
			m_bVisible = props.m_bVisible;
			m_bBeginGroup = props.m_bBeginGroup;
			m_bImage = props.m_bImage;
			m_bText = props.m_bText;
			m_bSelectable = props.m_bSelectable;
			m_bAutoClose = props.m_bAutoClose;
			m_bCustomizable = props.m_bCustomizable;
			m_bFadeImage = props.m_bFadeImage;
			m_bImageShadow = props.m_bImageShadow;
			m_bMenuCenteredText = props.m_bMenuCenteredText;
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Raises PropertyChanged and updates the owner's parent.
		/// </summary>
		internal void OnPropertyChanged(string name, object oldValue, bool measure)
		{
			// Handlers receive the property name, the old value and the owner (which may be null).
			if(m_PropertyChanged != null)
				m_PropertyChanged(this, new CommandPropertyChangedEventArgs(name, oldValue, m_Owner));
			// measure selects the update scope. Text passes true and gets UpdateScope.Total with
			// remeasuring; SelectedImageIndex passes false and gets only UpdateScope.Bounds.
			if(m_Owner != null)
				m_Owner.UpdateParent(measure, measure ? UpdateScope.Total : UpdateScope.Bounds);
		}
		#endregion

		#region Properties
		[Category("Nevron.Command"), Description("Gets or sets the text of the command."), DefaultValue("")]
		public string Text
		{
			get
			{
				return m_sText;
			}
			set
			{
				// Null is stored as "", so setting null while the text is already "" returns at
				// the equality check and raises no notification.
				if(value == null)
					value = "";
				if(value == m_sText)
					return;
				string old = m_sText;
				m_sText = value;
				OnPropertyChanged("Text", old, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the tooltip text of the command."), DefaultValue(null)]
		public string Tooltip
		{
			get
			{
				return m_sTooltip;
			}
			set
			{
				// Stored silently: no event and no parent update.
				m_sTooltip = value;
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the identifier of the command."), DefaultValue(0)]
		public int ID
		{
			get
			{
				return m_iID;
			}
			set
			{
				m_iID = value;
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the index of the image in the image list."), DefaultValue(-1)]
		public int ImageIndex
		{
			get
			{
				return m_ImageIndex;
			}
			set
			{
				if(value == m_ImageIndex)
					return;
				int old = m_ImageIndex;
				m_ImageIndex = value;
				OnPropertyChanged("ImageIndex", old, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the index of the image shown while the command is hovered (-1 uses ImageIndex)."), DefaultValue(-1)]
		public int SelectedImageIndex
		{
			get
			{
				return m_HoverImageIndex;
			}
			set
			{
				// There is no equality check here, so assigning the current index still notifies
				// and updates the bounds.
				int old = m_HoverImageIndex;
				m_HoverImageIndex = value;
				OnPropertyChanged("SelectedImageIndex", old, false);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the index of the image shown while the command is pressed (-1 uses ImageIndex)."), DefaultValue(-1)]
		public int PressedImageIndex
		{
			get
			{
				return m_PressedImageIndex;
			}
			set
			{
				int old = m_PressedImageIndex;
				m_PressedImageIndex = value;
				OnPropertyChanged("PressedImageIndex", old, false);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the image list of the command."), DefaultValue(null)]
		public ImageList ImageList
		{
			get
			{
				return m_ImageList;
			}
			set
			{
				ImageList old = m_ImageList;
				m_ImageList = value;
				// Assigning any non-null list marks the command as having its own list. Assigning
				// null clears the mark.
				m_bHasOwnImageList = value != null;
				OnPropertyChanged("ImageList", old, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets the keyboard shortcut of the command.")]
		public NShortcut Shortcut
		{
			get
			{
				return m_Shortcut;
			}
			set
			{
				NShortcut old = m_Shortcut;
				// A null shortcut is replaced by an empty NShortcut, so m_Shortcut stays non-null
				// as Copy requires.
				m_Shortcut = value == null ? new NShortcut() : value;
				OnPropertyChanged("Shortcut", old, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets how the command is rendered."), DefaultValue(CommandStyle.Default)]
		public CommandStyle Style
		{
			get
			{
				return m_Style;
			}
			set
			{
				// The owner's parent may reject the style. The exception is thrown before anything
				// changes, so the old style remains.
				if(m_Owner != null && m_Owner.m_Parent != null && !m_Owner.m_Parent.CanAcceptPropertyChange("Style", value))
					throw new ArgumentException("The parent of this command does not accept this style.");
				CommandStyle old = m_Style;
				m_Style = value;
				if(m_Owner != null)
					m_Owner.m_VisualState.m_Style = value;
				OnPropertyChanged("Style", old, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets when the drop-down arrow is shown."), DefaultValue(ShowArrowStyle.Default)]
		public ShowArrowStyle ShowArrowStyle
		{
			get
			{
				return m_ShowArrow;
			}
			set
			{
				ShowArrowStyle old = m_ShowArrow;
				m_ShowArrow = value;
				OnPropertyChanged("ShowArrowStyle", old, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets when the command drops down its child menu."), DefaultValue(DropDownBehaviour.Default)]
		public DropDownBehaviour DropDownBehaviour
		{
			get
			{
				return m_DropDownBehaviour;
			}
			set
			{
				m_DropDownBehaviour = value;
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets whether the command starts a new group."), DefaultValue(false)]
		public bool BeginGroup
		{
			get
			{
				return m_bBeginGroup;
			}
			set
			{
				if(value == m_bBeginGroup)
					return;
				m_bBeginGroup = value;
				// Equal values returned early, so the old value is the opposite of the new one.
				OnPropertyChanged("BeginGroup", !value, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets whether the command is visible by default."), DefaultValue(true)]
		public bool Visible
		{
			get
			{
				return m_bVisible;
			}
			set
			{
				if(value == m_bVisible)
					return;
				m_bVisible = value;
				// The owner's visibility changes before the notification, so any re-layout
				// triggered by it already sees the new state.
				if(m_Owner != null)
					m_Owner.SetVisibility(value, false);
				OnPropertyChanged("Visible", !value, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets whether the command can be hovered and selected."), DefaultValue(true)]
		public bool Selectable
		{
			get
			{
				return m_bSelectable;
			}
			set
			{
				m_bSelectable = value;
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets whether clicking the command closes the menu it is in."), DefaultValue(true)]
		public bool AutoClose
		{
			get
			{
				return m_bAutoClose;
			}
			set
			{
				m_bAutoClose = value;
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets whether the image is faded while the command is not hovered."), DefaultValue(false)]
		public bool FadeImage
		{
			get
			{
				return m_bFadeImage;
			}
			set
			{
				m_bFadeImage = value;
				// Only repaints the bounds; the command is not remeasured.
				OnPropertyChanged("FadeImage", !value, false);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets whether the image gets a shadow while the command is hovered."), DefaultValue(false)]
		public bool ImageShadow
		{
			get
			{
				return m_bImageShadow;
			}
			set
			{
				m_bImageShadow = value;
				OnPropertyChanged("ImageShadow", !value, false);
			}
		}
		[Category("Nevron.Command"), Description("Gets or sets whether the text is centered when the command is in a menu."), DefaultValue(false)]
		public bool MenuCenteredText
		{
			get
			{
				return m_bMenuCenteredText;
			}
			set
			{
				m_bMenuCenteredText = value;
				// Centering the text may change the size, so the command is remeasured with
				// measure set to true.
				OnPropertyChanged("MenuCenteredText", !value, true);
			}
		}
		[Category("Nevron.Command"), Description("Gets the options of the command's child menu."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NMenuOptions MenuOptions
		{
			get
			{
				return m_MenuOptions;
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// After deserialization the owner is null, so OnPropertyChanged skips UpdateParent until
		/// an owner is assigned.
		/// </summary>
		[NonSerialized]
		internal NCommand m_Owner;
		internal string m_sText;
		internal string m_sTooltip;
		internal int m_iID;
		internal int m_ImageIndex;
		internal int m_HoverImageIndex;
		internal int m_PressedImageIndex;
		/// <summary>
		/// Not serialized; the data classes' LoadData restore it from the target object.
		/// </summary>
		[NonSerialized]
		internal ImageList m_ImageList;
		internal bool m_bHasOwnImageList;
		/// <summary>
		/// Kept non-null by the constructor and by the Shortcut setter.
		/// </summary>
		internal NShortcut m_Shortcut;
		internal CommandStyle m_Style;
		internal ShowArrowStyle m_ShowArrow;
		internal DropDownBehaviour m_DropDownBehaviour;
		internal Type m_MenuType;
		internal NMenuOptions m_MenuOptions;
		/// <summary>
		/// The command this one stands for (a pendant copy's source, or the command whose visibility
		/// a toggle entry controls).
		/// </summary>
		[NonSerialized]
		internal object m_Source;
		internal bool m_bVisible;
		internal bool m_bBeginGroup;
		internal bool m_bImage;
		internal bool m_bText;
		internal bool m_bSelectable;
		internal bool m_bAutoClose;
		internal bool m_bCustomizable;
		internal bool m_bFadeImage;
		internal bool m_bImageShadow;
		internal bool m_bMenuCenteredText;
		[NonSerialized]
		internal bool m_bMarked;
		#endregion
	}
}
