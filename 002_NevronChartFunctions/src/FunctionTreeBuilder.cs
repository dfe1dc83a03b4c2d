/*
 * Builds the node tree for an expression with a reusable ExpressionParser and the shared argument
 * collection. root stays null for an empty expression, and a syntax error, a recorded name error
 * or a failed Validate each clear it before throwing, so a partial tree is never kept.
 */
using System;

namespace Nevron.Chart.Functions
{
	internal class FunctionTreeBuilder
	{
		// internal data members
		private ExpressionParser parser;
		internal FunctionNode root;
		internal NArgumentCollection arguments;

		internal FunctionTreeBuilder()
		{
			parser = new ExpressionParser();
			arguments = new NArgumentCollection();
			root = null;
		}

		internal void BuildTree(String expression)
		{
			root = null;
			if (expression.Length == 0)	// expression is empty
				return;
			parser.SetExpression(expression, arguments);
			if (parser.Parse(ref root) != ParseResult.NoError) 
			{
				root = null;
				throw new NFunctionException("Syntax error in function expression");
			}
			if (parser.errorMessage.Length != 0) 
			{
				root = null;
				throw new NFunctionException(parser.errorMessage);
			}
			try
			{
				root.Validate(); 
			}
			catch (NFunctionException e)
			{
				root = null;
				throw e;
			}

		}
	}
}
