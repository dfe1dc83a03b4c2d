/*
 * Stores a waiting bar's settings: style, timer interval, size and position of the moving
 * rectangle, step and orientation. Each setter ignores an unchanged value and otherwise raises
 * PropertyChanged. WaitSize and Position first raise a PropertyChanging event whose handlers may
 * cancel the change or replace the new value. Handlers live in an EventHandlerList keyed by two
 * static objects, and both constructors create that list because it is not serialized.
 * Serialization writes each field as an int under a fixed key that the protected constructor reads
 * back.
 */
#region Using directives

using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.Serialization;

#endregion

namespace Nevron.UI.WinForm.Controls
{
	[TypeConverter(typeof(ExpandableObjectConverter))]
	[Serializable]
	public class NWaitingBarProperties : IDisposable, ISerializable
	{
		#region Fields

		[NonSerialized]
		internal bool m_bDisposed;

		[NonSerialized]
		private EventHandlerList m_EventHandlerList;

		/// <summary>
		/// These key objects are compared only by identity; they exist just to tell the two events
		/// apart in m_EventHandlerList.
		/// </summary>
		[NonSerialized]
		static object EVENT_PROPERTY_CHANGED = new object();

		[NonSerialized]
		static object EVENT_PROPERTY_CHANGING = new object();


		// properties
		internal ProgressBarStyle	m_Style;
		/// <summary>
		/// Defaults set in the constructor: interval 20, wait size 30, position 0, step 5. No
		/// setter range-checks them, so zero or negative values are stored as given.
		/// </summary>
		internal int				m_iInterval;
		internal int				m_iWaitSize;
		internal int				m_iWaitPos;
		internal int				m_iStep;
		internal Orientation		m_Orientation;
		#endregion
		#region Constructors
		public NWaitingBarProperties()
		{
			m_EventHandlerList = new EventHandlerList();
			m_Style = ProgressBarStyle.Solid;
			m_iInterval = 20;
			m_iWaitSize = 30;
			m_iWaitPos = 0;
			m_iStep = 5;
			m_Orientation = Orientation.Horizontal;
		}
		#endregion

		#region Destructor
		~NWaitingBarProperties()
		{
			Dispose(false);
		}
		#endregion

		#region Change notifications
		protected virtual void OnPropertyChanged(string propName)
		{
			// The lookup yields null when nobody has subscribed, and then nothing is raised.
			PropertyChangedEventHandler propertyChanged = m_EventHandlerList[EVENT_PROPERTY_CHANGED] as PropertyChangedEventHandler;

			if (propertyChanged != null)
				propertyChanged(this, new PropertyChangedEventArgs(propName));
		}
		protected virtual void OnPropertyChanging(PropertyChangingEventArgs e)
		{
			PropertyChangingEventHandler propertyChanging = m_EventHandlerList[EVENT_PROPERTY_CHANGING] as PropertyChangingEventHandler;

			if (propertyChanging != null)
				propertyChanging(this, e);
		}
		#endregion


		#region Methods

		public void Dispose()
		{
			// Take yourself off the Finalization queue 
			// to prevent finalization code for this object
			// from executing a second time.
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Only a disposing call releases the handler list; the finalizer path leaves that managed
		/// object alone. m_bDisposed is set either way, so later calls do nothing.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if(!m_bDisposed)
			{
				if(disposing)
				{
					// Clean up all managed resources.
					if(m_EventHandlerList != null)
						m_EventHandlerList.Dispose();
				}
			}
			m_bDisposed = true;
		}


		#endregion

		#region ISerializable Members

		/// <summary>
		/// Enums are stored as ints, and each key here must match the one read in the
		/// deserialization constructor. Order does not matter, only the names.
		/// </summary>
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("style",       (Int32)m_Style);
			info.AddValue("interval",	m_iInterval);
			info.AddValue("orientation", (int)m_Orientation);
			info.AddValue("waitSize",	m_iWaitSize);
			info.AddValue("position",	m_iWaitPos);
			info.AddValue("step",		m_iStep);

		}

		/// <summary>
		/// Event subscribers are not restored, only the six values. A missing key makes GetInt32
		/// throw a SerializationException.
		/// </summary>
		protected NWaitingBarProperties(SerializationInfo info, StreamingContext context)
		{
			m_EventHandlerList = new EventHandlerList();

			m_Style				= (ProgressBarStyle)info.GetInt32("style");
			m_iInterval			= info.GetInt32("interval");
			m_Orientation		= (Orientation)	info.GetInt32("orientation");
			m_iWaitSize			= info.GetInt32("waitSize");
			m_iWaitPos			= info.GetInt32("position");
			m_iStep				= info.GetInt32("step");
		}

		#endregion

		#region Overrides

		public override string ToString()
		{
			return "WaitingBar Properties";
		}

		#endregion

		#region Methods

		public void Copy(NWaitingBarProperties props)
		{
			NUISystem.CopyFields(props, this);
		}
		#endregion

		#region Change events

		public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
		{
			add {this.m_EventHandlerList.AddHandler(EVENT_PROPERTY_CHANGED, value);}
			remove{this.m_EventHandlerList.RemoveHandler(EVENT_PROPERTY_CHANGED, value);}
		}

		public event PropertyChangingEventHandler PropertyChanging
		{
			add { this.m_EventHandlerList.AddHandler(EVENT_PROPERTY_CHANGING, value); }
			remove { this.m_EventHandlerList.RemoveHandler(EVENT_PROPERTY_CHANGING, value); }
		}

		#endregion


		#region Public Properties

		[Category("Nevron.WaitingBarProperties")]
		[DefaultValue(Orientation.Horizontal)]
		[Description("Gets or sets the orientation of the NWaitingBar.")]
		public Orientation Orientation
		{
			get { return this.m_Orientation; }
			set
			{
				// Skipping equal values avoids redundant PropertyChanged notifications.
				if (this.m_Orientation == value)
					return;

				this.m_Orientation = value;

				OnPropertyChanged("Orientation");
			}
		}
		[Category("Nevron.WaitingBarProperties")]
		[DefaultValue(ProgressBarStyle.Solid)]
		[Description("Gets or sets the style of the NWaitingBar.")]
		public ProgressBarStyle Style
		{
			get { return this.m_Style; }
			set
			{
				if (this.m_Style == value)
					return;

				this.m_Style = value;

				OnPropertyChanged("Style");
			}
		}
		[Category("Nevron.WaitingBarProperties")]
		[DefaultValue(20)]
		[Description("Gets or sets the timer interval used while the NWaitingBar is waiting.")]
		public int Interval
		{
			get { return this.m_iInterval; }
			set
			{
				if (this.m_iInterval == value)
					return;

				this.m_iInterval = value;

				this.OnPropertyChanged("Interval");
			}
		}
		[Category("Nevron.WaitingBarProperties")]
		[DefaultValue(30)]
		[Description("Gets or sets the width(height) of the waiting rect.")]
		public int WaitSize
		{
			get { return this.m_iWaitSize; }
			set
			{
				if (this.m_iWaitSize == value)
					return;

				// A handler may veto the change through Cancel or substitute a value through
				// NewValue. For example, a request of 35 that a handler changes to 40 stores 40.
				// NewValue must remain an int for the cast below.
				PropertyChangingEventArgs e = new PropertyChangingEventArgs("WaitSize", value);
				OnPropertyChanging(e);
				if (e.Cancel)
					return;

				this.m_iWaitSize = (int)e.NewValue;
				// PropertyChanged fires even if a handler set NewValue back to the current value.
				this.OnPropertyChanged("WaitSize");
			}
		}
		[Category("Nevron.WaitingBarProperties")]
		[DefaultValue(0)]
		[Description("Gets or sets the position of the waiting rectangle.")]
		public int Position
		{
			get { return this.m_iWaitPos; }
			set 
			{
				if (value == this.m_iWaitPos)
					return;

				// Follows the same cancellable path as WaitSize.
				PropertyChangingEventArgs e = new PropertyChangingEventArgs("Position", value);
				OnPropertyChanging(e);
				if (e.Cancel)
					return;

				this.m_iWaitPos = (int)e.NewValue;
				this.OnPropertyChanged("Position");
			}
		}
		[Category("Nevron.WaitingBarProperties")]
		[DefaultValue(5)]
		[Description("Gets or sets the amount(in pixels) used to increment the position of the control when waiting.")]
		public int Step
		{
			get { return this.m_iStep; }
			set 
			{
				if (value == this.m_iStep)
					return;

				// Unlike WaitSize and Position, Step has no cancellable PropertyChanging step.
				this.m_iStep = value;
				this.OnPropertyChanged("Step");
			}
		}

		#endregion

	}
}
