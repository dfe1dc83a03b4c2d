using System;
using System.Collections;
using System.Collections.Specialized;

namespace Nevron.Chart.Functions
{
	/// <summary>
	/// NArgumentCollection is a collection of NDataSeries objects. 
	/// These objects are used when a NFunctionCalculator object calculates an expression.
	/// </summary>
	public class NArgumentCollection
	{
		/// <summary>
		/// Back reference set through SetCalculator; Add, RemoveAt and Clear dereference it, so
		/// they throw until a calculator owns this collection.
		/// </summary>
		private NFunctionCalculator m_FunctionCalculator;
		private ArrayList m_DataSeries;
		/// <summary>
		/// Holds the name each series had when it was added or last synced, kept index-parallel to
		/// m_DataSeries so SyncNames can detect renames.
		/// </summary>
		private StringCollection m_Names;

		#region Construction
		internal NArgumentCollection()
		{
			m_FunctionCalculator = null;
			m_DataSeries = new ArrayList();
			m_Names = new StringCollection();
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Adds a NDataSeries object to the collection.
		/// </summary>
		/// <param name="ds">Item to add</param>
		public void Add(NDataSeries ds)
		{
			// validate the name
			if( ! CheckValidName( ds.Name) )
			{
				// invalid argument name
				NFunctionException.ThrowInvalidArgumentName(ds.Name);
			}
			// check for duplicate name
			if( FindByName( ds.Name ) != null )
			{
				// duplicate argument name
				NFunctionException.ThrowDuplicateArgumentName(ds.Name);
			}

			// mark for recalculation
			m_FunctionCalculator.needsRebuild = true;

			// add the argument
			m_DataSeries.Add(ds);
			m_Names.Add(ds.Name);
		}
		/// <summary>
		/// Removes NDataSeries object by index.
		/// </summary>
		/// <param name="index">The index of the item to remove</param>
		public void RemoveAt(int index)
		{
			// mark for recalculation
			m_FunctionCalculator.needsRebuild = true;

			// remove the argument
			m_DataSeries.RemoveAt(index);
			m_Names.RemoveAt(index);
		}
		/// <summary>
		/// Clears the collection.
		/// </summary>
		public void Clear()
		{
			// mark for recalculation
			m_FunctionCalculator.needsRebuild = true;

			// clear
			m_DataSeries.Clear();
			m_Names.Clear();
		}
		/// <summary>
		/// Gets the number of the arguments in the collection.
		/// </summary>
		public int Count
		{
			get
			{
				return m_DataSeries.Count;
			}
		}
		#endregion

		#region Internal Methods
		internal void SetCalculator(NFunctionCalculator fc)
		{
			m_FunctionCalculator = fc;
		}
		/// <summary>
		/// Ordinal, case-sensitive match; returns the first series with that name, or null.
		/// </summary>
		internal NDataSeries FindByName(String sName)
		{
			foreach( NDataSeries ds in m_DataSeries )
			{
				if( ds.Name == sName )
				{
					return ds;
				}
			}
			return null;
		}
		/// <summary>
		/// Picks up renames made on the series after they were added. Returns true only if some
		/// name changed, which forces the tree to be rebuilt.
		/// </summary>
		internal bool SyncNames()
		{
			bool bModified = false;
			
			for(int i = 0; i < m_DataSeries.Count; i++)
			{
				NDataSeries ds = m_DataSeries[i] as NDataSeries;
				if( ds.Name != m_Names[i] )
				{
					if( ! CheckValidName( ds.Name ) )
					{
						NFunctionException.ThrowInvalidArgumentName(ds.Name);
					}
					m_Names[i] = ds.Name;
					bModified = true;
				}
			}
			if( ! bModified )
			{
				return false;
			}
			// check for duplicate name
			for(int i = m_DataSeries.Count - 1; i >= 0; i--)
			{
				NDataSeries ds = m_DataSeries[i] as NDataSeries;
 				if(IsDuplicateName( ds.Name, i ))
				{
					// leave this entry unsynced so the next call checks the names again
					m_Names[i] = null;
					NFunctionException.ThrowDuplicateArgumentName( ds.Name );
				}
			}
			return true;
		}
		#endregion

		#region Helpers
		/// <summary>
		/// True if any argument before position nFirstArg already uses sName.
		/// </summary>
		private bool IsDuplicateName(String sName, int nFirstArg)
		{
			for(int i = 0; i < nFirstArg; i++)
			{
				NDataSeries ds = m_DataSeries[i] as NDataSeries;
				if( ds.Name == sName )
				{
					return true;
				}
			}
			return false;
		}
		/// <summary>
		/// A name is rejected if it contains '{' or '}' (the parser uses them as argument
		/// delimiters) or is empty or all whitespace.
		/// </summary>
		private static bool CheckValidName( String sName)
		{
			bool bIsWhithespace = true;
			for(int i = 0; i < sName.Length; i++)
			{
				char ch = sName[i];
	
				if( ch == '{' )
				{
					return false;
				}
				else if( ch == '}' )
				{
					return false;
				}
				if( !char.IsWhiteSpace( ch ) )
				{
					bIsWhithespace = false;
				}
			}
			if( bIsWhithespace )
			{
				return false;
			}
			return true;
		}
		#endregion
	}
}
