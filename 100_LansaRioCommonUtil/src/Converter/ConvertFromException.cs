/*
 * Reports a failed conversion by passing the offending value to the SSException base as an ordered
 * argument array. That array also holds either the target and source types, or text describing a
 * value list. Each form exists with and without a cause exception.
 */
using System;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Converter
{
	public class ConvertFromException : SSException
	{
		private const string EXCEPTION_ID = "1-1";
		
		/// <summary>
		/// The argument order is value, target type, source type, which lines up with the {0}, {1}
		/// and {2} placeholders in the message strings below.
		/// </summary>
		public ConvertFromException( Exception cause, Type convertTo, Type convertFrom, object value )
			: base( cause, new object[]{ value, convertTo, convertFrom } )
		{}
		
		public ConvertFromException( Type convertTo, Type convertFrom, object value )
			: base( new object[]{ value, convertTo, convertFrom } )
		{}

		/// <summary>
		/// For value-list failures the second slot is fixed text, and the third is "valueList:"
		/// joined to the dictionary's string form. For a Hashtable that form is its type name
		/// rather than its entries.
		/// </summary>
		public ConvertFromException( Exception cause, object value, System.Collections.IDictionary valueList )
			: base( cause, new object[]
			       { value, "valueList: value", "valueList:" + valueList } )
		{}
		
		public ConvertFromException( object value, System.Collections.IDictionary valueList )
			: base( new object[]
			       { value, "valueList: value", "valueList:" + valueList } )
		{}

		private static readonly string __SSRES__USER = "Cannot convert '{0}' to '{1}' from '{2}'.";
		private static readonly string __SSRES__DETAIL = "Cannot convert '{0}' to a '{1}' from '{2}'.";
	}
}
