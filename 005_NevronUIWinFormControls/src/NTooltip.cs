using System;
using System.Windows.Forms;
using Microsoft.Win32;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A very simple tooltip class that supports transparent picture
	/// </summary>
	public class NTooltip : IDisposable
	{
		#region Constructors
		public NTooltip()
		{
			m_iShowDelay = 700;
			m_iHideDelay = 100;
			m_SmartTooltip = new SmartTooltip(this);
		}
		~NTooltip()
		{
			Dispose(false);
		}
		#endregion

		#region Implementation IDisposable
		public void Dispose()
		{
			Dispose( true );

			GC.SuppressFinalize(this);
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Sets a tooltip on a control.
		/// The tooltip is shown after a specified period of time if the cursor hovers over the control
		/// </summary>
		/// <param name="c">Control for which to set the tooltip.</param>
		/// <param name="text">Text to display as tooltip.</param>
		public void SetTooltip(Control c, string text)
		{
			// The show delay is copied into the timer on each SetTooltip call. Changing ShowDelay
			// therefore takes effect at the next call, not for a tooltip already pending.
			m_SmartTooltip.m_Timer.Interval 	= m_iShowDelay;
			m_SmartTooltip.SetTooltip( c, text);
		}
		/// <summary>
		/// Removes the tooltip immediately.
		/// </summary>
		public void RemoveTooltip()
		{
			m_SmartTooltip.RemoveTooltip();
		}
		/// <summary>
		/// Removes the tooltip after the HideDelay expires.
		/// </summary>
		/// <param name="delay">If true the hide delay is used.</param>
		public void RemoveTooltip( bool delay )
		{
			// The hide delay is likewise copied into the hide timer just before each delayed
			// removal.
			m_SmartTooltip.m_HideTimer.Interval = m_iHideDelay;
			m_SmartTooltip.RemoveTooltip( true );
		}
		#endregion

		#region Overridables
		/// <summary>
		/// Disposes this instance and all contained resources.
		/// </summary>
		/// <param name="disposing">True if disposing.</param>
		protected virtual void Dispose( bool disposing )
		{
			// The flag is set on both paths. The inner tooltip is disposed only on an explicit
			// Dispose, because from the finalizer that object may already have been finalized.
			m_bDisposed = true;
			if ( disposing && this.m_SmartTooltip != null )
			{
				((IDisposable)this.m_SmartTooltip).Dispose();
			}
		}
		#endregion
		#region Properties
		[
		Category( "Nevron.Tooltip" ),
		Description( "Gets or sets a value indicating the delay before the tooltip is shown." ),
		DefaultValue( 500 )
		]
		public int ShowDelay
		{
			get
			{
				return m_iShowDelay;
			}
			set
			{
				// Negative delays are clamped, so -200 stores 0.
				m_iShowDelay = Math.Max( 0, value );
			}
		}
		[
		Category( "Nevron.Tooltip" ),
		Description( "Gets or sets a value indicating the delay before the tooltip is closed." ),
		DefaultValue( 0 )
		]
		public int HideDelay
		{
			get
			{
				return m_iHideDelay;
			}
			set
			{
				m_iHideDelay = Math.Max( 0, value );
			}
		}

		/// <summary>
		/// Gets a value indicating if the tooltip is visible.
		/// </summary>
		[Browsable( false )]
		public bool Visible
		{
			get
			{
				return this.m_SmartTooltip.m_bVisible;
			}
		}

		/// <summary>
		/// Gets a value indicating if a tooltip is currently displayed.
		/// </summary>
		[Browsable( false )]
		public static bool Displaying
		{
			get
			{
				// This is static and reports SmartTooltip's shared state, not this instance. Use
				// Visible for this instance.
				return SmartTooltip.Displaying;
			}
		}

		/// <summary>
		/// Gets the text of the tooltip.
		/// </summary>
		[Browsable( false )]
		public string Text
		{
			get
			{
				return m_SmartTooltip.m_sText;
			}
		}
		#endregion
		#region Fields
		internal bool m_bDisposed;
		internal int m_iShowDelay;
		internal int m_iHideDelay;
		internal SmartTooltip m_SmartTooltip;
		#endregion
	}
}
