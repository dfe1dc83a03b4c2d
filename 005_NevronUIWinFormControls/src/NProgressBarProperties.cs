using System; 
using System.Drawing.Design; 
using System.Windows.Forms; 
using System.ComponentModel; 
using System.Runtime.Serialization;

namespace Nevron.UI.WinForm.Controls
{
	#region NProgressBarProperties
	/// <summary>
    /// Represents the NProgressBar properties.
    /// </summary>
	[ Serializable, 
	TypeConverter(typeof(ExpandableObjectConverter)) ]
	public class NProgressBarProperties : IDisposable, ISerializable
	{ 
		#region Fields
		internal Orientation				m_Orientation;
		internal ProgressBarStyle			m_Style;
		internal bool						m_Segments;
		internal bool						m_ShowText; 
		internal string						m_sText; 
		internal int						m_Minimum; 
		internal int						m_Maximum; 
		internal int						m_Step; 
		internal int						m_Value; 
		internal int						m_SegmentStep; 
		/// <summary>
		/// Handlers are not serialized, and the deserialization constructor creates a new list.
		/// </summary>
		[NonSerialized]private EventHandlerList	m_Events; 
		[NonSerialized]internal bool			m_bDisposed; 
		
		[NonSerialized]private static object	EVENT_PROPERTY_CHANGED = new object();
		#endregion
		
		#region Construction
		/// <summary>
		/// Initializes a new instance of NProgressBarProperties class.
		/// </summary>
		public NProgressBarProperties()
		{
			// These defaults must agree with the DefaultValue attributes on the properties, or the
			// designer will serialize values it should skip.
			m_Events = new EventHandlerList();
			m_Orientation = System.Windows.Forms.Orientation.Horizontal;
			m_Style = ProgressBarStyle.Solid; 
			m_Segments = false; 
			m_ShowText = false; 
			m_sText = ""; 
			m_Minimum = 0;
			m_Maximum = 100;
			m_Value = 0; 
			m_Step = 1; 
			m_SegmentStep = 20; 
		}

		/// <summary>
		/// Destructor of the Object.
		/// </summary>
		~NProgressBarProperties()
		{
			// The finalizer passes false, so m_Events is not touched from the finalizer thread.
			Dispose(false); 
		}
		#endregion
		
		#region Property Changed Event
		/// <summary>
		/// Property changed event. 
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged
		{
			add
			{
				m_Events.AddHandler(EVENT_PROPERTY_CHANGED, value); 
			}
			remove
			{
				m_Events.RemoveHandler(EVENT_PROPERTY_CHANGED, value); 
			}
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Copies the properties
		/// </summary>
		/// <param name="props"></param>
		public void Copy(NProgressBarProperties props)
		{
			NUISystem.CopyFields(props, this);						
		}
		/// <summary>
		/// Gets the properties as a string.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "ProgressBar Properties"; 
		}
		#endregion
		
		#region On Property Changed
		/// <summary>
		/// This method gets called when a property is changed by the user. 
		/// </summary>
		/// <param name="propName">Name of the property which value has been changed.</param>
		protected virtual void OnPropertyChanged(string propName)
		{
			// The handler is null when nothing has subscribed.
			PropertyChangedEventHandler handler = (PropertyChangedEventHandler)m_Events[EVENT_PROPERTY_CHANGED]; 
			if(handler == null) 
			{
				return; 
			}
			handler(this, new PropertyChangedEventArgs(propName)); 
		}
		#endregion

		#region Dispose
		/// <summary>
        /// Releases all resources used by NProgressBarProperties.
        /// </summary>
        public void Dispose()
		{
			Dispose(true); 
			GC.SuppressFinalize(this); 
		}
		/// <summary>
        /// Dipose the Object 
        /// </summary>
        /// <param name="disposing">If true the object will dipose all setup objects.</param>
        protected virtual void Dispose(bool disposing)
		{
			// Repeated calls to Dispose do nothing.
			if(m_bDisposed) 
			{
				return; 
			}

			if(disposing)
			{
				if(m_Events != null) 
				{
					m_Events.Dispose(); 
				}
			}

			m_bDisposed = true; 
		}
		#endregion
		
		#region Serializations
		/// <summary>
		/// Serializes NProgressBarProperties.
		/// </summary>
		/// <param name="info">Serialization Info.</param>
		/// <param name="context">Streaming Context</param>
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// These keys and the Int32 enum encoding must match the reads in the deserialization
			// constructor.
			info.AddValue("segments", m_Segments);
			info.AddValue("maximum", m_Maximum);
			info.AddValue("minimum", m_Minimum);
			info.AddValue("segmentStep", m_SegmentStep);
			info.AddValue("step", m_Step);
			info.AddValue("value", m_Value);
			info.AddValue("orientation", (Int32)m_Orientation);
			info.AddValue("style", (Int32)m_Style); 
			info.AddValue("text", m_sText); 
			info.AddValue("showText", m_ShowText); 
		}
		/// <summary>
        /// Deserialization Constructor 
        /// </summary>
        /// <param name="info">Serialization Info.</param>
        /// <param name="context">Streaming Context</param>
        protected NProgressBarProperties(SerializationInfo info, StreamingContext context)
		{
			m_Events = new EventHandlerList();
			try 
			{ 	
				m_Segments = info.GetBoolean("segments");
				m_Maximum = info.GetInt32("maximum");
				m_Minimum = info.GetInt32("minimum");
				m_SegmentStep = info.GetInt32("segmentStep");
				m_Step = info.GetInt32("step");
				m_Value = info.GetInt32("value");
				m_Orientation = (Orientation)info.GetInt32("orientation");
				m_Style = (ProgressBarStyle)info.GetInt32("style"); 
				m_sText = info.GetString("text"); 
				m_ShowText = info.GetBoolean("showText");
			}
			catch {}
		}
		#endregion
		
		#region Property Minimum
		/// <summary>
		/// Gets or sets the minimum value of the range. 
		/// </summary>
		[ DefaultValue(0), 
		 Description("Gets or sets the minimum value of the range."), 
		 Category("Nevron.ProgressBarProperties")]
		public int Minimum
		{
			get
			{
				return m_Minimum; 
			}
			set
			{
				// A negative minimum is rejected.
				if(value < 0) 
				{
					throw new ArgumentException("The minimum is 0."); 
				}

				if(m_Minimum == value)
				{
					return; 
				}

				// Raising the minimum also raises the maximum and value when needed. With 0..100
				// and a value of 10, setting the minimum to 150 gives 150..150 with a value of
				// 150.
				if(m_Maximum < value) 
				{
					m_Maximum = value; 
				}

				m_Minimum = value; 
				
				if(m_Value < m_Minimum) 
				{
					m_Value = m_Minimum; 
				}

				OnPropertyChanged("Minimum"); 
			}
		}
		#endregion

		#region Property Maximum
		/// <summary>
		/// Gets or sets the maximum value of the range. 
		/// </summary>
		[ DefaultValue(100), 
		 Description("Gets or sets the maximum value of the range."), 
		 Category("Nevron.ProgressBarProperties")]
		public int Maximum
		{
			get
			{
				return m_Maximum; 
			}
			set
			{
				if(m_Maximum == value) 
				{
					return; 
				}

				// Lowering the maximum drags the minimum and value down with it. With 20..100 and
				// a value of 50, setting the maximum to 10 gives 10..10 with a value of 10.
				if(m_Minimum > value) 
				{
					m_Minimum = value; 
				}

				m_Maximum = value;

				if(m_Value > m_Maximum) 
				{
					m_Value = m_Maximum; 
				}

				OnPropertyChanged("Maximum"); 
			}
		}
		#endregion

		#region Property Value
		/// <summary>
		/// Gets or sets the current position of the NProgressBar. 
		/// </summary>
		[ DefaultValue(0), 
		 Description("Gets or sets the current position of the NProgressBar."), 
		 Category("Nevron.ProgressBarProperties")]
		public int Value
		{
			get
			{
				return m_Value; 
			}
			set
			{
				// The equality check runs before the range check, so assigning the current value
				// never throws.
				if(m_Value == value) 
				{
					return; 
				}

				if(value < m_Minimum || value > m_Maximum) 
				{
					throw new ArgumentException("The specified value must be within the minimum and maximum range."); 
				}
				
				m_Value = value;

				OnPropertyChanged("Value"); 
			}
		}
		#endregion

		#region Property Step
		/// <summary>
		/// Gets or sets the amount by which to increase the position of the NProgressBar due to a call PerformStep() method.  
		/// </summary>
		[ DefaultValue(1), 
		 Description("Gets or sets the amount with which to increase the position of the NProgressBar due to a call PerformStep() method."), 
		 Category("Nevron.ProgressBarProperties")]
		public int Step
		{
			get
			{
				return m_Step; 
			}
			set
			{
				// Any int is accepted, including zero and negative steps.
				if(m_Step == value) 
				{
					return; 
				}

				m_Step = value;

				OnPropertyChanged("Step"); 
			}
		}
		#endregion

		#region Property SegmentStep 
		/// <summary>
		/// Gets or sets the width of a single segment(works if NProgressBar.Style == ProgressBarStyle.Segments). 
		/// </summary>
		[ DefaultValue(20), 
		 Description("Gets or sets the width of a single segment(works if NProgressBar.Style == ProgressBarStyle.Segments)."), 
		 Category("Nevron.ProgressBarProperties")]
		public int SegmentStep
		{
			get
			{
				return m_SegmentStep; 
			}
			set
			{
				if(m_SegmentStep == value) 
				{
					return; 
				}

				// Assigning the current value returns before this check. Values below 4 are
				// rejected.
				if(value < 4) 
				{
					throw new ArgumentException("Minimum segment step is 4."); 
				}

				m_SegmentStep = value;

				OnPropertyChanged("Segmentstep"); 
			}
		}
		#endregion
	
		#region Property Orientation
		/// <summary>
		/// Gets or sets the orientation of the NProgressBar.
		/// </summary>
		[ DefaultValue(Orientation.Horizontal), 
		 Description("Gets or sets the orientation of the NProgressBar."),
		 Category("Nevron.ProgressBarProperties")]
		public Orientation Orientation
		{
			get
			{
				return m_Orientation; 
			}
			set
			{
				if(m_Orientation == value) 
				{
					return; 
				}
				m_Orientation = value;

				// The control swaps its width and height when this name is raised.
				OnPropertyChanged("Orientation"); 
			}
		}
		#endregion

		#region Property Style 
		/// <summary>
		/// Gets or sets the style of the NProgressBar.
		/// </summary>
		[ DefaultValue(ProgressBarStyle.Solid), 
		 Description("Gets or sets the style of the NProgressBar."), 
		 Category("Nevron.ProgressBarProperties")]
		public ProgressBarStyle Style
		{
			get
			{
				return m_Style; 
			}
			set
			{
				if(m_Style == value) 
				{
					return; 
				}

				m_Style = value;

				OnPropertyChanged("Style"); 
			}
		}
		#endregion

		#region Property Segments 
		/// <summary>
		/// Gets or sets a value indicating whether the NProgressBar will be segmented. 
		/// </summary>
		[ DefaultValue(false), 
		 Description("Gets or sets a value indicating whether the NProgressBar will segmented."), 
		 Category("Nevron.ProgressBarProperties")]
		public bool Segments
		{
			get
			{
				return m_Segments;  
			}
			set
			{
				if(m_Segments == value) 
				{
					return; 
				}

				m_Segments = value;

				OnPropertyChanged("Segments"); 
			}
		}
		#endregion

		#region Property ShowText 
		/// <summary>
		/// Gets or sets a value whether the NProgressBar will display text. 
		/// </summary>
		[ DefaultValue(false), 
		 Description("Gets or sets a value whether the NProgressBar will display text."), 
		 Category("Nevron.ProgressBarProperties")]
		public bool ShowText
		{
			get
			{
				return m_ShowText; 
			}
			set
			{
				if(m_ShowText == value) 
				{
					return; 
				}

				m_ShowText = value;

				OnPropertyChanged("ShowText"); 
			}
		}
		#endregion

		#region Property Text 
		/// <summary>
		/// Gets or sets the text to be displayed by the NProgressBar. If null and ShowText is true the NProgressBar will display the percentage of ist progress. 
		/// </summary>
		[ DefaultValue(false), 
		 Description("Gets or sets the text to be displayed by the NProgressBar. If null and ShowText is true the NProgressBar will display the percentage of ist progress."), 
		 Category("Nevron.ProgressBarProperties")]
		public string Text
		{
			get
			{
				return m_sText;  
			}
			set
			{
				// There is no equality check, so every assignment, including null, raises Text.
				m_sText = value; 
				OnPropertyChanged("Text"); 
			}
		}
		#endregion
	}
	#endregion
}
