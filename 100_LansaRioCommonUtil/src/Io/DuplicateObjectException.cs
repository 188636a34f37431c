using System;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// Exception to indicate an attempt to register an object with an ID
	/// that already exists..
	/// </summary>
	public class DuplicateObjectException : SSException
	{
		/// <summary>
		/// The placeholders follow the constructor argument order: {0} is the id, {1} is the new
		/// duplicate and {2} is the existing original. The text lists {2} before {1}.
		/// </summary>
		internal const string __SSRES__USER =
			"An attempt has been made to register an object with an ID ({0}) which already exists. The object already registered was: '{2}'; the object with the same ID was: '{1}'";

		/// <summary>
		/// Different exception types in this library use distinct identifiers.
		/// </summary>
		private const string EXCEPTION_ID = "1-8";

        /// <summary>
        /// Constructor takes the id in question, and the supposed duplicate..
        /// </summary>
        /// <param name="id"></param>
        /// <param name="duplicateObject"></param>
        /// <param name="originalObject"></param>
		public DuplicateObjectException(object id, object duplicateObject, object originalObject) 
			: base(new object[] {id, duplicateObject, originalObject})
		{}
	}
}
