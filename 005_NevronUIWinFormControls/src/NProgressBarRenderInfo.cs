namespace Nevron.UI.WinForm.Controls
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// Defines the rendering attributes for the NProgressBar.
	/// </summary>
	public class NProgressBarRenderInfo : NControlBorderProviderRenderInfo
	{
		#region Internal Members
		
		/// <summary>
		/// Recomputed on every background paint, so a value set through ProgressBounds lasts only
		/// until the next paint.
		/// </summary>
		internal Rectangle m_ProgressBounds;
		/// <summary>
		/// Never null after construction; the Properties setter rejects null.
		/// </summary>
		internal NProgressBarProperties m_RenderProperties;
		/// <summary>
		/// Rounded percentage of Value within the range, written during the background paint.
		/// </summary>
		internal int m_nProgress;
		/// <summary>
		/// When null, no progress text is measured or drawn.
		/// </summary>
		internal Font m_Font;
		
		#endregion
		#region Public Members

		/// <summary>
		/// Bounds of the whole progress.
		/// </summary>
		[Browsable(false)]
		public Rectangle ProgressBounds
		{
			get	
			{
				return m_ProgressBounds;
			}
			set
			{
				m_ProgressBounds = value;
			}
		}
		/// <summary>
		/// Attributes for the rendering process.
		/// </summary>
		[Browsable(false)]
		public NProgressBarProperties Properties
		{
			get { return m_RenderProperties; }
			set 
			{ 
				if(value == null)
					throw new ArgumentException("You may not set null as NPropgressBarProperties.");
				m_RenderProperties = value; 
			}
		}

		/// <summary>
		/// Font that is used when rendering progress text.
		/// </summary>
		[Browsable(false)]
		public Font Font
		{
			get { return m_Font; }
			set { m_Font = value; }

		}
		#endregion
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NProgressBarRenderInfo() 
		{
			m_ProgressBounds = Rectangle.Empty;
			m_RenderProperties = new NProgressBarProperties();
		}
		#endregion

	}
}
