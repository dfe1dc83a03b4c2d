using System;
using Nevron.Chart.Functions;
using Nevron.Utility;

namespace Nevron.Chart.Functions
{

	/// <summary>
	/// NFunctionCalculator computes the expression and returns the result in
	/// a NDataSeries object.
	/// </summary>
	public class NFunctionCalculator
	{
		// data members
		private String expression;
		private FunctionTreeBuilder treeBuilder;
		/// <summary>
		/// Set by Expression and by argument-collection changes; cleared only after a build
		/// succeeds, so a failed build is attempted again on the next call.
		/// </summary>
		internal bool needsRebuild;

		/// <summary>
		/// Costructor
		/// </summary>
		public NFunctionCalculator()
		{
			treeBuilder = new FunctionTreeBuilder();
			treeBuilder.arguments.SetCalculator(this); 	// back reference
			expression = "";
			needsRebuild = false;

			NLicenseManager.Instance.Chart.RequestTypeInstantiationPermission(typeof(NFunctionCalculator), PlatformType.AllPlatforms, EditionType.All);
		}
		/// <summary>
		/// Expression to calculate.
		/// </summary>
		public String Expression
		{
			get
			{
				return expression;
			}
			set
			{
				expression = value;
				needsRebuild = true;
			}
		}

		/// <summary>
		/// NArgumentCollection object, which encapsulates the arguments for
		/// the function.
		/// </summary>
		public NArgumentCollection Arguments
		{
			get
			{
				return treeBuilder.arguments;
			}
		}

		/// <summary>
		/// Validates the function.
		/// </summary>
		public void Validate()
		{
			// SyncNames runs first so that renamed series are validated and trigger a rebuild.
			bool bModified = Arguments.SyncNames();
			if(needsRebuild ||  bModified) 
			{
				treeBuilder.BuildTree(expression);
				needsRebuild = false;
			}

		}
		/// <summary>
		/// Calculates the expression, which is built from the elements inside
		/// the arguments collection and returns a NDataSeries object with
		/// values the resut.
		/// </summary>
		public NDataSeries Calculate()
		{
			bool bModified = Arguments.SyncNames();
			if(needsRebuild ||  bModified) 
			{
				treeBuilder.BuildTree(expression);
				needsRebuild = false;
			}
			if(treeBuilder.root == null)
			{
				return null;
			}
			NDataSeries result = new NDataSeries(DataSeriesType.Normal, "Result");
			// Nodes are reinitialized before every evaluation so that stateful nodes start clean.
			treeBuilder.root.Initialize();
			int count = treeBuilder.root.GetLookback(); 
			// A constant-only expression gives a one-element result.
			if(count == -1)
			{
				result.Add(treeBuilder.root.GetAt(0));
				return result;
			}
			
			for(int i = 0; i < count; i++)
			{
				result.Add(treeBuilder.root.GetAt(i));
			}
			return result;
		}
		/// <summary>
		/// Returns NDataSeries object with the x-values of the result.
		/// This function must be called after the calculation.
		/// </summary>
		public NDataSeries CalculateXValues()
		{
			bool bModified = Arguments.SyncNames();
			if(needsRebuild ||  bModified) 
			{
				treeBuilder.BuildTree(expression);
				needsRebuild = false;
			}
			if(treeBuilder.root == null)
			{
				return null;
			}			
			treeBuilder.root.Initialize();
			int count = treeBuilder.root.GetLookback();
			// A constant-only result has no x-values.
			if(count == -1)
			{
				return null;
			}		
			
			NDataSeries xValues = treeBuilder.root.GetSeries(count);
			xValues.Name = "Result X";
			return xValues;
		}
	}
}
