/*
 * Rejects collection arguments that hold a null element. Check and CheckGeneric walk the
 * collection and throw at the first null, naming the argument, while an empty collection passes.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace LansaRio.Common.Util.Error
{
	/// <summary>
	/// A collection argument holds a null element.
	/// </summary>
	public class NullCollectionElementException : SSException
	{
		internal const string __SSRES__USER = "The collection argument contains a null element.";

		internal const string __SSRES__DETAIL = "The collection argument '{0}' contains a null element.";

		/// <summary>
		/// The argument name reaches the base class as a one-element array, matching the single {0}
		/// slot in the detail text.
		/// </summary>
		public NullCollectionElementException(string argumentName) : base(new object[] {argumentName}) {}

		public static void Check(string argumentName, ICollection collection)
		{
			foreach (object element in collection)
			{
				if (element == null)
				{
					throw new NullCollectionElementException(argumentName);
				}
			}
		}

		public static void CheckGeneric<T>(string argumentName, ICollection<T> collection)
		{
			foreach (T element in collection)
			{
				// For a non-nullable value type T this comparison is never true, so only reference
				// or nullable elements can fail.
				if (element == null)
				{
					throw new NullCollectionElementException(argumentName);
				}
			}
		}
	}
}
