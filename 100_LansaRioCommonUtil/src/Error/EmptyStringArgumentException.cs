using System;

namespace LansaRio.Common.Util.Error
{
	/// <summary>Thrown when an otherwise non-empty string is empty</summary>
	public class EmptyStringArgumentException:ArgumentException
	{
		/// <summary>
		/// A constant that nothing in this class reads.
		/// </summary>
		private const string __SSRES__USER = "TODO: NEED TO ADD EXCEPTION RESOURCE MESSAGE";
		
		/// <summary>Instantiates a new <see cref="EmptyStringArgumentException"/> instance.</summary>
		/// <param name="argumentName">The argument that is the offending empty string.</param>
		public EmptyStringArgumentException(string argumentName) : base(string.Concat("The string argument '",
			argumentName, "' was empty"), argumentName)
		{
		}
		
		/// <summary>Throws a EmptyStringArgumentException if <paramref name="argumentValue"/> is empty.</summary>
		/// <param name="argumentName">The name of the argument.</param>
		/// <param name="argumentValue">The string value of the argument being tested.</param>
		public static void Check(string argumentName, string argumentValue)
		{
			NullArgumentException.Check(argumentName, argumentValue);
			// Whitespace-only strings count as empty, so "  " throws. A null value is rejected
			// first by the null check.
			if (argumentValue.Trim().Length == 0)
			{
				throw new EmptyStringArgumentException(argumentName);
			}			
		}
	}
}
