using System;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Specifies a range composed of using numerical bounds and a unique indentifier with description.
	/// </summary>
	[Serializable]
	[DefaultProperty("Name")]
	public class NRange
	{
		#region Constructors
		public NRange()
		{
			m_sName = "Default Range";
			// -1 matches DefaultValue(-1). Nothing in this class enforces that ID is unique.
			m_iID = -1;
			m_iLowerBound = 0;
			m_iUpperBound = 100;
			m_bEditorBrowsable = true;
		}
		#endregion

		#region Public Methods
		public override string ToString()
		{
			return m_sName;
		}
		/// <summary>
		/// Determines whether a specified value is within the bounds of this range.
		/// </summary>
		/// <param name="value">Value to check for.</param>
		/// <returns>True if the value is within the bounds of this range, false otherwise.</returns>
		public bool WithinRange(int value)
		{
			// Both bounds are inclusive. For 0..100, both 0 and 100 are within the range and 101
			// is not.
			if (value < m_iLowerBound || value > m_iUpperBound)
				return false;

			return true;
		}
		#endregion

		#region Properties
		[
		Category( "Nevron.Range" ),
		Description( "Gets or sets the unique identifier for the range." ),
		DefaultValue( -1 )
		]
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
		[
		Category( "Nevron.Range" ),
		Description( "Gets or sets the lower bound of the range." ),
		DefaultValue( 0 )
		]
		public int LowerBound
		{
			get
			{
				return m_iLowerBound;
			}
			set
			{
				m_iLowerBound = value;

				// Raising LowerBound past UpperBound drags UpperBound with it. For example, 0..100
				// with LowerBound = 150 becomes 150..150, so LowerBound <= UpperBound holds after
				// either setter.
				if (m_iUpperBound < value)
					m_iUpperBound = value;
			}
		}
		[
		Category( "Nevron.Range" ),
		Description( "Gets or sets the upper bound of the range." ),
		DefaultValue( 100 )
		]
		public int UpperBound
		{
			get
			{
				return m_iUpperBound;
			}
			set
			{
				m_iUpperBound = value;

				// Lowering UpperBound below LowerBound drags LowerBound along. For example, 0..100
				// with UpperBound = -10 becomes -10..-10.
				if (m_iLowerBound > value)
					m_iLowerBound = value;
			}
		}
		[
		Category( "Nevron.Range" ),
		Description( "Gets or sets the human readable description for the range." ),
		DefaultValue( "Default Range" )
		]
		public string Name
		{
			get
			{
				return m_sName;
			}
			set
			{
				m_sName = value;
			}
		}
		[
		Category( "Nevron.Range" ),
		Description( "Gets or sets a value indicating whether the range will be browsable for editors." ),
		DefaultValue( true )
		]
		public bool EditorBrowsable
		{
			get
			{
				return m_bEditorBrowsable;
			}
			set
			{
				m_bEditorBrowsable = value;
			}
		}
		#endregion

		#region Fields
		internal int m_iID;
		internal string m_sName;
		internal int m_iLowerBound;
		internal int m_iUpperBound;
		internal bool m_bEditorBrowsable;
		#endregion
	}
}
