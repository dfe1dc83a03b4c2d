#region Using directives
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Text;
using System.Xml;
using System.IO;
using Nevron.Utility;
#endregion

namespace Nevron.UI.WinForm.Controls
{
	// ************************************************************************
	// Class NPalette
	// ************************************************************************
	#region NPalette Class

	/// <summary>
	/// Describes the palette of a NUI control.
	/// </summary>
	[ Serializable ]
	[ Editor( typeof(NPaletteEditor), typeof (System.Drawing.Design.UITypeEditor)) ]
	public abstract class NPalette : 
		INPropertyPageProvider,
		INUpdateable,
		ICloneable,
		IDisposable
	{
		#region Constructors and Disposer
		/// <summary>
		/// Constructor.
		/// </summary>
		public NPalette()
		{
			// Init fields
			m_Scheme = this.DefaultScheme;
			m_Style3D = this.DefaultStyle3D;
			m_UseThemes = true;
			m_SuspendEvents = 0;
			m_Inheritance = PaletteInheritance.All;

			// Construct the color table
			this.m_ColorTable = new NColorTable();

			// Init now
			this.Init();
			
			// Create the event handler list
			m_EventHandlerList = new EventHandlerList();
		}

		// static cosntructor
		static NPalette()
		{
			// init event keys
			m_PaletteChangedEventKey = new object();
			m_PropertyChangedEventKey = new object();
		}

		// de-init
		~NPalette()
		{
			this.Dispose( false );
		}

		/// <summary>
		/// Releases the resources used by the palette.
		/// </summary>
		public void Dispose()
		{
			this.Dispose( true );
			GC.SuppressFinalize( this );
		}

		/// <summary>
		/// Releases the resources used by the palette.
		/// </summary>
		/// <param name="disposing"></param>
		protected virtual void Dispose( bool disposing )
		{
			if( m_bDisposed )
				return;

			if( disposing && m_EventHandlerList != null )
				m_EventHandlerList.Dispose();

			m_bDisposed = true;
		}
		#endregion

		#region INPUTPROVIDOR Implementation
		/// <summary>
		/// The property page associated with the palette.
		/// </summary>
		[Browsable(false)]
		public NPropertyPage PropertyPage
		{
			get { return new NPalettePropertyPage( this ); }
		}		
		#endregion

		#region NUpdateable Members
		/// <summary>
		/// Update from another object.
		/// </summary>
		/// <param name="from"></param>
		public void UpdateFrom( object from )
		{
			if(from is NPalette == false)
				throw new ArgumentException("The object to update NPalette from should be also a NPalette.");

			// Update from the object to update from
			this.Copy( ( NPalette )from );
		}
		#endregion

		#region ICloneable Members
		public object Clone()
		{
			NPalette p = new NUIPalette();

			// Copy the color table
			p.m_ColorTable.Copy( this.m_ColorTable );
			
			// Copy the rest
			p.m_Inheritance = this.m_Inheritance;
			p.m_UseThemes = this.m_UseThemes;
			p.m_Scheme = this.m_Scheme;
			p.m_Style3D = this.m_Style3D;

			// call init now
			p.Init();

			return p;
		}
		#endregion
		
		#region Overrides
		/// <summary>
		/// Determines whether the specified Object is equal to the current Object.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals( object obj )
		{
			if (obj == null)
				return false;

			if(obj is NPalette == false)
				return false;

			NPalette palette = obj as NPalette;

			if(this.m_UseThemes != palette.m_UseThemes)
				return false;

			if(this.m_Style3D != palette.m_Style3D)
				return false;

			if(this.m_Scheme != palette.m_Scheme)
				return false;

			if(!this.m_ColorTable.Equals( palette.m_ColorTable ))
				return false;

			return true;
		}

		/// <summary>
		/// Calculates a hash code for the current object.
		/// </summary>
		/// <returns></returns>
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
		#endregion

		#region Operations
		/// <summary>
		/// Sets a new color table and sets the color scheme to custom.
		/// </summary>
		/// <param name="table">The new color table.</param>
		public void SetColorTable( NColorTable table )
		{
			this.m_ColorTable.Copy( table );
			this.m_ColorTable.SetDefault(false); 
			this.m_Scheme = ColorScheme.Custom;
			
			// init
			this.Init();

			// notify a custom color change
			this.OnPaletteChanged(new PaletteChangeEventArgs(PaletteChange.ColorTable));
  		}

		/// <summary>
		/// Copies all values from the source palette, based on the inheritance member.
		/// </summary>
		/// <param name="palette">The source palette.</param>
		public virtual void Copy( NPalette palette )
		{
			// Some sanity checking
			if(palette == null)
				return;
			
			if(m_Inheritance == PaletteInheritance.None)
				return;

			if(m_Inheritance == PaletteInheritance.All)
			{
				this.m_Scheme = palette.m_Scheme;
				this.m_UseThemes = palette.m_UseThemes;
				this.m_Style3D = palette.m_Style3D;;

				if(palette.m_Scheme == ColorScheme.Custom)
					this.m_ColorTable.Copy( palette.m_ColorTable );
				
				this.Init();
				this.OnPaletteChanged( new PaletteChangeEventArgs(PaletteChange.All)); 
				return;
			}

			PaletteChange change = (PaletteChange)0;

			if((m_Inheritance & PaletteInheritance.ColorTable) == PaletteInheritance.ColorTable)
			{
				this.m_Scheme = palette.m_Scheme;
				this.m_ColorTable.Copy( palette.m_ColorTable );

				change = change | PaletteChange.ColorTable;
			}

			if((m_Inheritance & PaletteInheritance.Style3D) == PaletteInheritance.Style3D)
			{
				this.m_Style3D = palette.m_Style3D;
				
				change = change | PaletteChange.Style3D;
			}

			if((m_Inheritance & PaletteInheritance.UseThemes) == PaletteInheritance.UseThemes)
			{
				this.m_UseThemes = palette.m_UseThemes;
				
				change = change | PaletteChange.UseThemes;
			}

			this.Init();
			this.OnPaletteChanged( new PaletteChangeEventArgs( change ) );
		}

		/// <summary>
		/// Shows the palette editor dialog.
		/// </summary>
		/// <returns>The dialog DialogResult</returns>
		public DialogResult ShowEditor()
		{
			// Get a copy of this palette that the user
			// will edit, and the current palette will paste
			// its changes
			NPalette clone = new NUIPalette();
			clone.Copy( this );

			//create a new coloreditor control
			NPalettePropertyPage editor = new NPalettePropertyPage( clone );
			editor.Dock = DockStyle.Fill;

			//apply the new skin to the form
			NPaletteEditorForm form = new NPaletteEditorForm( editor );   
			DialogResult result = form.ShowDialog();

			// only if ok is pressed, update the palette
			if ( result == DialogResult.OK && !this.Equals(clone)) 
			{
				PaletteInheritance save = this.m_Inheritance;

				this.m_Inheritance = PaletteInheritance.All;              
				this.Copy(clone);

				this.m_Inheritance = save;

				// we have been modified
				this.m_SaveColors = true;
			}

			form.Dispose();

			return result;
		}

		/// <summary>
		/// Overrides ToString and returns the name of the Scheme.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return this.m_Scheme.ToString();
		}
		#endregion
		
		#region EventHandlerList
		#region Events members
		[NonSerialized]
		private static object m_PaletteChangedEventKey;
		[NonSerialized]
		private static object m_PropertyChangedEventKey;
		[Description("Notify for a global palette change. That is for example when a palette is loaded or initialized from another one.")]
		public event PaletteChangeEventHandler PaletteChanged 
		{
			add
			{
				this.m_EventHandlerList.AddHandler(m_PaletteChangedEventKey , value);
			}
			remove
			{
				this.m_EventHandlerList.RemoveHandler(m_PaletteChangedEventKey , value);
			}
		}
		[Description("Notifies for a single property change.")]
		public event PropertyChangedEventHandler PropertyChanged 
		{
			add
			{
				this.m_EventHandlerList.AddHandler(m_PropertyChangedEventKey , value);
			}
			remove
			{
				this.m_EventHandlerList.RemoveHandler(m_PropertyChangedEventKey , value);
			}
		}
		#endregion Events members
		#endregion

		#region Fire events
		//************************************************************************
		// Methods: OnPaletteChanged, OnPropertyChanged
		//************************************************************************
		#region Fire Events Methods
		/// <summary>
		/// Invokes the event handlers for this event when one is raised.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnPaletteChanged( PaletteChangeEventArgs e)
		{
			if( m_SuspendEvents != 0 )
				return;

			// Get the event delegate
			PaletteChangeEventHandler ph = (PaletteChangeEventHandler) this.m_EventHandlerList[m_PaletteChangedEventKey];
		
			// If some event handles are registered, call them
			if(ph != null)
				ph( this , e );
		}

		protected internal virtual void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			this.Init();

			if( m_SuspendEvents != 0 )
				return;

			// Get the event delegate
			PropertyChangedEventHandler ph = (PropertyChangedEventHandler) this.m_EventHandlerList[m_PropertyChangedEventKey];
		
			// If some event handles are registered, call them
			if(ph != null)
				ph( this , e );

			// Notify for a global change
			this.OnPaletteChanged( new PaletteChangeEventArgs(PaletteChange.All) );
		}
		#endregion
		#endregion

		#region NUI load/save to/from file
#if !SQL_CLR
		/// <summary>
		/// Saves the NPalette to a file.
		/// </summary>
		public void Save()
		{
			// first we create a new save file dialog.
			SaveFileDialog saveDialog = new SaveFileDialog();
			saveDialog.AddExtension = true;
			saveDialog.DefaultExt = "xml";
			saveDialog.RestoreDirectory = true;
			//define the type of files that should be displayed( XML extension. )
			saveDialog.Filter = "XML Files (*.xml)|*.xml";
			//set its dialog title.
			saveDialog.Title = "Choose File:";
			//the filename should be valid.
			saveDialog.ValidateNames = true;

			DialogResult result = saveDialog.ShowDialog();
			
			// okay is chosen, after a valid file has been specified in saveDialog.
			if(result != DialogResult.OK)
				return;

			this.SaveToFile( saveDialog.FileName );
		}

		/// <summary>
		/// Loads a NPalette from a file.
		/// </summary>
		public void Load()
		{
			// first we create a new open file dialog.
			OpenFileDialog openDialog = new OpenFileDialog();
			//define the type of files that should be displayed( XML extension. )
			openDialog.Filter = "XML Files (*.xml)|*.xml";
			//define the dialog title.
			openDialog.Title = "Choose File:";
			//we only want a single file to be used, disable multiple selections.
			openDialog.Multiselect = false;
			//when the dialog is closed the current dir should be the old one.
			openDialog.RestoreDirectory = true;
			//the filename should be valid.
			openDialog.ValidateNames = true;

			DialogResult result = openDialog.ShowDialog();

			// okay is chosen, after a valid file has been specified in openDialog.
			String fileName = openDialog.FileName;
			openDialog.Dispose();

			if(result != DialogResult.OK)
				return;

			// Get the loaded palette
			NPalette palette = (NPalette)NPalette.FromFile( fileName , this.GetType() );

			// Copy it to this one
			this.Copy( palette );
		}

		/// <summary>
		/// Saves the appearance to a file.
		/// </summary>
		/// <param name="filePath">Path of the file where to the appearance to.</param>
		public virtual void SaveToFile( string filePath )
		{
			if(filePath.EndsWith(".xml") == false)
			{
				throw new ArgumentException("You may serialize a NPalette object to a XML files only");
			}

			try
			{
				// Get the runtime type
				Type type = this.GetType();

				//output the NUI to a file after serializing it in XML
				XmlSerializer serializer = new XmlSerializer( type );
				TextWriter writer = new StreamWriter(filePath);

				//serialize the NUI class
				serializer.Serialize(writer, this);
				writer.Close();
			}
			catch(Exception e)
			{
				MessageBox.Show("The following exception occured while trying to serialize NPalette:\n" + e.Message );				
			}
		}

		/// <summary>
		/// Opens a file and loads a NPalette object from it.
		/// </summary>
		/// <param name="filePath">The file path.</param>
		/// <param name="type">The type of the NPalette tro read.</param>
		/// <returns>The deserialized NPalette object.</returns>
		public static NPalette FromFile( string filePath , Type type )
		{
			try
			{
				//Deserialize from XML to a NPalette type.
				XmlSerializer serializer = new XmlSerializer( type );

				TextReader reader = new StreamReader( filePath, Encoding.Default );

				// do not process DTDs or resolve external entities
				XmlReaderSettings settings = new XmlReaderSettings();
				settings.DtdProcessing = DtdProcessing.Prohibit;
				settings.XmlResolver = null;
				XmlReader xmlReader = XmlReader.Create( reader, settings );

				NPalette palette = (serializer.Deserialize( xmlReader ) as NPalette );
				reader.Close();
			
				palette.m_ColorTable.SetDefault( palette.m_Scheme != ColorScheme.Custom);
				palette.Init();

				// Return result
				return palette;
			}
			catch(Exception e)
			{
				MessageBox.Show("The following exception occured while trying to load NPalette:\n" + e.Message );

				return null;
			}			
		}
#endif
		#endregion

		#region Operations
		public virtual bool ShouldSerialize()
		{
			if(m_Scheme != this.DefaultScheme)
				return true;

			if(m_Style3D != this.DefaultStyle3D)
				return true;

			if(m_UseThemes != true)
				return true;;

			return false;
		}

		/// <summary>
		/// The default palette scheme
		/// </summary>
		public virtual ColorScheme DefaultScheme
		{
			get
			{
				return ColorScheme.WindowsDefault;
			}
		}
		
		/// <summary>
		/// The default 3d style
		/// </summary>
		public virtual Style3D DefaultStyle3D
		{
			get
			{
				return Style3D.Flat;
			}
		}

		/// <summary>
		/// Reset the style.
		/// </summary>
		public void Reset()
		{
			this.m_Scheme = this.DefaultScheme;
			this.m_UseThemes = true;
			this.m_Style3D = this.DefaultStyle3D;

			this.Init();
		}

		/// <summary>
		/// Initializes the color table
		/// </summary>
		protected internal virtual void Init()
		{			
			// Find if any visual styles are enabled
			string theme = NUser32.GetCurrentTheme();
			this.m_XPThemesEnabled = theme.Length > 0;
			this.m_ThemeEnabled = this.m_XPThemesEnabled && this.m_UseThemes;

			// Set default
			this.m_ColorTable.SetDefault( this.m_Scheme != ColorScheme.Custom );

			switch( this.m_Scheme )
			{					
				// Standard sches
				case ColorScheme.Custom: return;
				case ColorScheme.Longhorn: this.InitLonghorn(); break;
				case ColorScheme.Energy: this.InitEnergy(); break;
				case ColorScheme.Lilac: this.InitLilac(); break;
				case ColorScheme.Blue: this.InitBlue(); break;
				case ColorScheme.Gold: this.InitGold(); break;
				case ColorScheme.Popcorn: this.InitPopcorn(); break;
				case ColorScheme.Arctic: this.InitArctic(); break;
				case ColorScheme.Fancy: this.InitFancy(); break;
				case ColorScheme.GrayScale: this.InitGrayScale(); break;
				case ColorScheme.GrayAndCitrus: this.InitGrayAndCitrus(); break;
				case ColorScheme.Exotic: this.InitExotic(); break;
				case ColorScheme.Ocean: this.InitOcean(); break;
				case ColorScheme.Rosemary: this.InitRosemary(); break;
				case ColorScheme.Desert: this.InitDesert(); break;
				case ColorScheme.Lake: this.InitLake(); break;
				case ColorScheme.Wood: this.InitWood(); break;
				case ColorScheme.Carrotine: this.InitCarrotine(); break;
				case ColorScheme.Gnome: this.InitGnome(); break;
				case ColorScheme.Strawberry: this.InitStrawberry(); break;
				case ColorScheme.Corporate: this.InitCorporate(); break;
				case ColorScheme.Sunset: this.InitSunset(); break;
				case ColorScheme.NevronDefault: this.InitNevronDefault(); break;

				// System colors
				case ColorScheme.WindowsDefault: this.InitXP(); break;
				case ColorScheme.Standard: this.InitStandard(); break;

				// Luna
				case ColorScheme.LunaBlue: this.InitLunaBlue(); break;
				case ColorScheme.LunaOlive: this.InitLunaOlive(); break;
				case ColorScheme.LunaSilver: this.InitLunaSilver(); break;

				// Final calculations
				default:
					this.m_ColorTable.m_Menu.DefaultColor = NColorHelper.CalculateColor( SystemColors.Window , SystemColors.Control, 180 );

					this.m_ColorTable.m_MenuText.DefaultColor = SystemColors.ControlText;
					this.m_ColorTable.m_ControlText.DefaultColor =  SystemColors.ControlText;
					this.m_ColorTable.m_ControlBorder.DefaultColor = SystemColors.ControlDarkDark;
					this.m_ColorTable.m_Window.DefaultColor = this.m_ColorTable.m_Menu.DefaultColor;
					this.m_ColorTable.m_WindowText.DefaultColor = SystemColors.WindowText;

					break;
			}		
		}

		protected virtual void InitLunaBlue()
		{
		}

		protected virtual void InitLunaOlive()
		{
		}

		protected virtual void InitLunaSilver()
		{
		}

		protected virtual void InitStandard()
		{
		}

		protected virtual void InitXP()
		{
		}

		protected virtual void InitLonghorn()
		{
		}

		protected virtual void InitEnergy()
		{
		}

		protected virtual void InitLilac()
		{
		}

		protected virtual void InitBlue()
		{
		}

		protected virtual void InitGold()
		{
		}

		protected virtual void InitPopcorn()
		{
		}

		protected virtual void InitArctic()
		{
		}

		protected virtual void InitFancy()
		{
		}

		protected virtual void InitGrayScale()
		{
		}

		protected virtual void InitGrayAndCitrus()
		{
		}

		protected virtual void InitExotic()
		{
		}

		protected virtual void InitOcean()
		{
		}

		protected virtual void InitRosemary()
		{
		}

		protected virtual void InitDesert()
		{
		}

		protected virtual void InitLake()
		{
		}

		protected virtual void InitWood()
		{
		}

		protected virtual void InitCarrotine()
		{
		}

		protected virtual void InitGnome()
		{
		}

		protected virtual void InitStrawberry()
		{
		}

		protected virtual void InitCorporate()
		{
		}

		protected virtual void InitNevronDefault()
		{
		}

        protected virtual void InitSunset()
		{
		}
		#endregion

		#region Copy
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)] 
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NColorTable ColorTable
		{
			get 
			{
				return this.m_ColorTable;
			}
			set
			{
				this.m_ColorTable = value;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeColorTable()
		{
			return this.m_Scheme == ColorScheme.Custom;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets whether the WindowsDefault color scheme is used
		/// without the OS visual styles.
		/// </summary>
		public bool IsWindowsClassicThemeEnabled
		{
			get
			{
				return this.m_Scheme == ColorScheme.WindowsDefault && !this.m_ThemeEnabled; 
			}
		}

		/// <summary>
		/// Gets whether the XPPalette has been set accoridn to the color scheme.
		/// </summary>
		public bool IsXPThemeEnabled
		{
			get
			{
				return this.m_Scheme == ColorScheme.WindowsDefault && this.m_ThemeEnabled; 
			}
		}

		/// <summary>
		/// Suspend or enable the event notifications of the palette.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[ XmlIgnore ]
		public bool SuspendEvents
		{
			get
			{
				return m_SuspendEvents != 0; 
			}
			set 
			{ 
				this.m_SuspendEvents += value ? 1 : -1;
			}
		}		

		#region Colors
		/// <summary> 
		/// Gets or sets the control background color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the control background color.")]
		public Color Control
		{
			get
			{
				return this.m_ColorTable.m_Control.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_Control.Color , value, false ))
					return;

				this.m_ColorTable.m_Control.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("Control"));
			}		
		}

		private bool ShouldSerializeControl()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_Control );
		}

		/// <summary> 
		/// Gets or sets the begin color of the background gradient
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the begin color of the background gradient")]
		public Color ControlLight
		{
			get
			{
				return this.m_ColorTable.m_ControlLight.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_ControlLight.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_ControlLight.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("ControlLight"));
			}		
		}
		
		private bool ShouldSerializeControlLight()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_ControlLight );
		}

		/// <summary> 
		/// Gets or sets the end color of the background gradient
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the end color of the background gradient")]
		public Color ControlDark
		{
			get
			{
				return this.m_ColorTable.m_ControlDark.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_ControlDark.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_ControlDark.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("ControlDark"));
			}		
		}

		private bool ShouldSerializeControlDark()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_ControlDark);
		}

		/// <summary> 
		/// Gets or sets the highlight color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the highlight color.")]
		public Color Highlight
		{
			get
			{
				return this.m_ColorTable.m_Highlight.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_Highlight.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_Highlight.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("Highlight"));
			}		
		}

		private bool ShouldSerializeHighlight()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_Highlight );
		}

		/// <summary> 
		/// Gets or sets the end color of the hover(select) gradient.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the end color of the hover(select) gradient.")]
		public Color HighlightLight
		{
			get
			{
				return this.m_ColorTable.m_HighlightLight.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_HighlightLight.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_HighlightLight.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("HighlightLight"));
			}		
		}

		private bool ShouldSerializeHighlightLight()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_HighlightLight );
		}

		/// <summary> 
		/// Gets or sets the end color of the hover(select) gradient.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the end color of the hover(select) gradient.")]
		public Color HighlightDark
		{
			get
			{
				return this.m_ColorTable.m_HighlightDark.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_HighlightDark.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_HighlightDark.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("HighlightDark"));
			}		
		}

		private bool ShouldSerializeHighlightDark()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_HighlightDark );
		}

		/// <summary> 
		/// Gets or sets the begin color of the push gradient.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the begin color of the push gradient.")]
		public Color PressedLight
		{
			get
			{
				return this.m_ColorTable.m_PressedLight.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_PressedLight.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_PressedLight.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("PressedLight"));
			}		
		}

		private bool ShouldSerializePressedLight()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_PressedLight );
		}

		/// <summary> 
		/// Gets or sets the end color of the push gradient.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the end color of the push gradient.")]
		public Color PressedDark
		{
			get
			{
				return this.m_ColorTable.m_PressedDark.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_PressedDark.Color , value, false ))
					return;

				this.m_ColorTable.m_PressedDark.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("PressedDark"));
			}		
		}

		private bool ShouldSerializePressedDark()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_PressedDark );
		}

		/// <summary> 
		/// Gets or sets the begin color of the check gradient.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the begin color of the check gradient.")]
		public Color CheckedLight
		{
			get
			{
				return this.m_ColorTable.m_CheckedLight.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_CheckedLight.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_CheckedLight.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("CheckedLight"));
			}		
		}

		private bool ShouldSerializeCheckedLight()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_CheckedLight );
		}
		/// <summary> 
		/// Gets or sets the end color of the check gradient.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the end color of the check gradient.")]
		public Color CheckedDark
		{
			get
			{
				return this.m_ColorTable.m_CheckedDark.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_CheckedDark.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_CheckedDark.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("CheckedDark"));
			}		
		}
		
		private bool ShouldSerializeCheckedDark()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_CheckedDark );
		}

		/// <summary>
		/// Gets or sets the menu background color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the menu background color.")]
		public Color Menu
		{
			get
			{
				return this.m_ColorTable.m_Menu.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_Menu.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_Menu.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("Menu"));
			}		
		}

		private bool ShouldSerializeMenu()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_Menu );
		}

		/// <summary>
		/// Gets or sets the menu text color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the menu text color.")]
		public Color MenuText
		{
			get
			{
				return this.m_ColorTable.m_MenuText.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_MenuText.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_MenuText.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("MenuText"));
			}		
		}

		private bool ShouldSerializeMenuText()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_MenuText );
		}

		/// <summary>
		/// Gets or sets the default text color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the default text color.")]
		public Color ControlText
		{
			get
			{
				return this.m_ColorTable.m_ControlText.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_ControlText.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_ControlText.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("ControlText"));
			}		
		}

		private bool ShouldSerializeControlText()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_ControlText );
		}

		/// <summary>
		/// Gets or sets the selected text color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the selected text color.")]
		public Color HighlightText
		{
			get
			{
				return this.m_ColorTable.m_HighlightText.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_HighlightText.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_HighlightText.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("HighlightText"));
			}		
		}

		private bool ShouldSerializeHighlightText()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_HighlightText );
		}

		/// <summary>
		/// Gets or sets the caption color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the caption color.")]
		public Color Caption
		{
			get
			{
				return this.m_ColorTable.m_Caption.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_Caption.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_Caption.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("Caption"));
			}		
		}

		private bool ShouldSerializeCaption()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_Caption );
		}

		/// <summary>
		/// Gets or sets the caption text color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the caption text color.")]
		public Color CaptionText
		{
			get
			{
				return this.m_ColorTable.m_CaptionText.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_CaptionText.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_CaptionText.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("CaptionText"));
			}		
		}

		private bool ShouldSerializeCaptionText()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_CaptionText );
		}

		/// <summary>
		/// Gets or sets the border color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the border color.")]
		public Color Border
		{
			get
			{
				return this.m_ColorTable.m_Border.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_Border.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_Border.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("Border"));
			}		
		}

		private bool ShouldSerializeBorder()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_Border );
		}

		/// <summary>
		/// Gets or sets the control border color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the control border color.")]
		public Color ControlBorder
		{
			get
			{
				return this.m_ColorTable.m_ControlBorder.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_ControlBorder.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_ControlBorder.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("ControlBorder"));
			}		
		}

		private bool ShouldSerializeControlBorder()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_ControlBorder );
		}

		/// <summary>
		/// Gets or sets the selected border color.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the selected border color.")]
		public Color SelectedBorder
		{
			get
			{
				return this.m_ColorTable.m_SelectedBorder.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_SelectedBorder.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_SelectedBorder.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("SelectedBorder"));
			}		
		}

		private bool ShouldSerializeSelectedBorder()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_SelectedBorder ); 
		}

		/// <summary>
		/// Gets or sets the background color of a window.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the background color of a window.")]
		public Color Window
		{
			get
			{
				return this.m_ColorTable.m_Window.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_Window.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_Window.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("Window"));
			}		
		}

		private bool ShouldSerializeWindow()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_Window);
		}

		/// <summary>
		/// Gets or sets the foreground color of a window.
		/// </summary>
		[XmlIgnore]
		[Description("Gets or sets the foreground color of a window.")]
		public Color WindowText
		{
			get
			{
				return this.m_ColorTable.m_WindowText.Color;
			}
			set
			{
				if(NColorHelper.AreEqual(this.m_ColorTable.m_WindowText.CustomColor , value, false ))
					return;

				this.m_ColorTable.m_WindowText.CustomColor = value;

				this.m_Scheme = ColorScheme.Custom;			
				this.OnPropertyChanged(new PropertyChangedEventArgs("WindowText"));
			}		
		}

		private bool ShouldSerializeWindowText()
		{
			return this.ShouldSerializeColor( this.m_ColorTable.m_WindowText );
		}
		#endregion

		#region 3D Style
		/// <summary>
		/// Gets or sets the 3D style of the Palette.
		/// </summary>
		[Description("Gets or sets the current predefined color scheme for the Palette.")]
		[ NRunTimeBrowsable(true) ]
		public Style3D Style3D
		{
			get 
			{ 
				return this.m_Style3D; 
			}
			set
			{
				if(this.m_Style3D == value)
					return;

				this.m_Style3D = value;
				this.OnPropertyChanged(new PropertyChangedEventArgs("Style3D"));
			}
		}
		
		/// <summary>
		/// Determines whether the Style3D property value
		/// should be serialized
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeStyle3D()
		{
			return this.m_Style3D != this.DefaultStyle3D;
		}
		#endregion

		#region Scheme
		/// <summary>
		/// Gets or sets the current predefined color scheme for the Palette.
		/// </summary>
		[NRunTimeBrowsable(true)]
		[Description("Gets or sets the current predefined color scheme for the Palette.")]
		public ColorScheme Scheme
		{
			get { return this.m_Scheme; }
			set
			{
				if(this.m_Scheme == value)
					return;

				this.m_Scheme = value;
				this.OnPropertyChanged( new PropertyChangedEventArgs("Scheme"));
			}
		}

		/// <summary>
		/// Determines whether the Scheme property value
		/// should be serialized
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeScheme()
		{
			return this.m_Scheme != this.DefaultScheme;
		}
		#endregion

		#region ThemeEnabled
		[NRunTimeBrowsable(true)]
		[Description("Gets or sets a value whether to apply themes(if enabled) when the color scheme is set to WindowsDefault.")]
		[DefaultValue( true )]
		public bool UseThemes
		{
			get { return this.m_UseThemes; }
			set
			{
				if(value == this.m_UseThemes)
					return;

				this.m_UseThemes = value;
				this.Init();
				this.OnPropertyChanged( new PropertyChangedEventArgs("UseThemes"));
			}
		}

		/// <summary>
		/// Gets a value indicating whether prefer the OS visual style is enabled.
		/// </summary>
		[Browsable(false)]
		public bool ThemeEnabled { get { return this.m_ThemeEnabled; } }
		#endregion
		#endregion

		#region Properties Serialize helper methods
		internal bool ShouldSerializeColor( NColorInfo info)
		{
			return !info.m_bUseDefault;
		}
		#endregion

		#region NUI Internal Properties
		/// <summary>
		/// Sets and gets the inheritane flags.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public PaletteInheritance Inheritance
		{
			get
			{
				return m_Inheritance;
			}
			set
			{
				m_Inheritance = value;
			}
		}
		#endregion

		#region Fields
		internal ColorScheme m_Scheme;
		internal Style3D m_Style3D;
		internal bool m_UseThemes;
		internal bool m_SaveColors;
		[NonSerialized]
		internal int m_SuspendEvents;
		[NonSerialized]
		internal bool m_XPThemesEnabled;
		protected internal NColorTable m_ColorTable;
		internal bool m_ThemeEnabled;
		internal PaletteInheritance m_Inheritance;
		[NonSerialized]
		internal bool m_bDisposed;
		[NonSerialized]
		internal EventHandlerList m_EventHandlerList;
		#endregion
	}
	#endregion
}
