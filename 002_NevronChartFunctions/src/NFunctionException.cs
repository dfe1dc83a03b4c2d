/*
 * Exception type for the function extension, with static helpers that build a message and throw
 * it.
 */
using System;
using System.Text;

namespace Nevron.Chart.Functions
{
	/// <summary>
	/// NFunctionException is exception class for the Nevron.Chart function extension.
	/// </summary>
	public class NFunctionException : Exception
	{
		private static String FunctionTypePrefix = "NFunction_";
		internal NFunctionException(String msg) : base (msg)
		{
		}

		internal static void Throw(Type type, bool countError)
		{
			StringBuilder sBuilder = new StringBuilder();

			// countError chooses between a wrong number of arguments and a wrong argument.
			if (countError == true)
			{
				sBuilder.Append("Invalid argument count for function: ");
			}
			else
			{
				sBuilder.Append("Invalid argument for function: ");
			}

			// get function name from type name
			if (type.Name.StartsWith(FunctionTypePrefix) == true)
			{
				String sFunctionName = type.Name.Remove(0, FunctionTypePrefix.Length);
				sBuilder.Append(sFunctionName);
			}
			else
			{
				sBuilder.Append(type.Name);
			}

			// throw the exception
			throw new NFunctionException(sBuilder.ToString());
		}

		/// <summary>
		/// Thrown by the argument collection when a series name is blank or holds a brace.
		/// </summary>
		internal static void ThrowInvalidArgumentName (String sName)
		{
			StringBuilder sBuilder = new StringBuilder("Invalid argument name: ");
			sBuilder.Append(sName);

			// throw the exception
			throw new NFunctionException(sBuilder.ToString());
		}

		/// <summary>
		/// Thrown when two argument series share a name, which would make lookup by name ambiguous.
		/// </summary>
		internal static void ThrowDuplicateArgumentName(String sName)
		{
			StringBuilder sBuilder = new StringBuilder("Duplicate argument name: ");
			sBuilder.Append(sName);

			// throw the exception
			throw new NFunctionException(sBuilder.ToString());
		}
	}
}
