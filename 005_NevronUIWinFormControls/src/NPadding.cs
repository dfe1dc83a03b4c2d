using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This class models a padding in each of the four directions.
	/// </summary>
	[TypeConverter( typeof( ExpandableObjectConverter ) )]	
	public class NPadding
	{
		#region Constructors
		public NPadding()
		{}

		/// <summary>
		/// The parent receives OnPaddingChanged. With the parameterless constructor nothing is
		/// notified until Parent is set.
		/// </summary>
		public NPadding(INPaddable parent)
		{
			m_Parent = parent;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Copy the state of the padding.
		/// </summary>
		/// <param name="padding">Padding whos state to copy.</param>
		public void Copy(NPadding padding)
		{
			// Only the values are copied. Parent is kept and no change notification is raised. A
			// null argument throws.
			m_iAll = padding.m_iAll;
			m_iTop = padding.m_iTop;
			m_iLeft = padding.m_iLeft;
			m_iBottom = padding.m_iBottom;
			m_iRight = padding.m_iRight;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the top padding
		/// </summary>
		[
		Category( "Nevron.Padding" ),
		Description( "Gets or sets the padding from top edge." ),
		DefaultValue( 0 )
		]
		public int Top
		{
			get
			{
				return m_iTop;
			}
			set
			{
				// Negative values are clamped, so setting -5 stores 0.
				if (value < 0)
					value = 0;

				// An unchanged value returns early, so the parent is notified only on a real
				// change.
				if (value == m_iTop)
					return;

				// All is reset to 0 when the new Top differs from All. The Left, Bottom and
				// Right setters do the same.
				if (value != m_iAll)
					m_iAll = 0;

				m_iTop = value;

				if (m_Parent != null)
					m_Parent.OnPaddingChanged();
			}
		}
		/// <summary>
		/// Gets or sets the left padding
		/// </summary>
		[
		Category( "Nevron.Padding" ),
		Description( "Gets or sets the padding from left edge." ),
		DefaultValue( 0 )
		]
		public int Left
		{
			get
			{
				return m_iLeft;
			}
			set
			{
				if (value < 0)
					value = 0;

				if (value == m_iLeft)
					return;

				if (value != m_iAll)
					m_iAll = 0;

				m_iLeft = value;

				if (m_Parent != null)
					m_Parent.OnPaddingChanged();
			}
		}
		/// <summary>
		/// Gets or sets the bottom padding
		/// </summary>
		[
		Category( "Nevron.Padding" ),
		Description( "Gets or sets the padding from bottom edge." ),
		DefaultValue( 0 )
		]
		public int Bottom
		{
			get
			{
				return m_iBottom;
			}
			set
			{
				if (value < 0)
					value = 0;

				if (value == m_iBottom)
					return;

				if (value != m_iAll)
					m_iAll = 0;

				m_iBottom = value;

				if (m_Parent != null)
					m_Parent.OnPaddingChanged();
			}
		}
		/// <summary>
		/// Gets or sets the right padding
		/// </summary>
		[
		Category( "Nevron.Padding" ),
		Description( "Gets or sets the padding from right edge." ),
		DefaultValue( 0 )
		]
		public int Right
		{
			get
			{
				return m_iRight;
			}
			set
			{
				if (value < 0)
					value = 0;

				if (value == m_iRight)
					return;

				if (value != m_iAll)
					m_iAll = 0;

				m_iRight = value;

				if (m_Parent != null)
					m_Parent.OnPaddingChanged();
			}
		}
		/// <summary>
		/// Gets or sets the padding for all directions
		/// </summary>
		[
		Category( "Nevron.Padding" ),
		Description( "Gets or sets the padding from all edges." ),
		DefaultValue( 0 ),
		RefreshProperties( RefreshProperties.All )
		]
		public int All
		{
			get
			{
				return m_iAll;
			}
			set
			{
				if (value < 0)
					value = 0;

				if (value == m_iAll)
					return;

				// All overwrites all four sides and raises a single OnPaddingChanged rather than
				// four. RefreshProperties.All makes the property grid re-read the sides.
				m_iAll = value;
				m_iTop = value;
				m_iLeft = value;
				m_iBottom = value;
				m_iRight = value;

				if (m_Parent != null)
					m_Parent.OnPaddingChanged();
			}
		}
		/// <summary>
		/// Gets or sets the instance the padding is atteched to
		/// </summary>
		[Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public INPaddable Parent
		{
			get
			{
				return m_Parent;
			}
			set
			{
				m_Parent = value;
			}
		}
		#endregion

		#region Fields
		internal int m_iAll;
		internal int m_iTop;
		internal int m_iLeft;
		internal int m_iBottom;
		internal int m_iRight;
		internal INPaddable m_Parent;
		#endregion
	}
}
