/*
 * Enumerates value types used by parameters, output columns and typed values.
 */
using System;

namespace Dorveren.Reporting.DataProvider
{
	// parameter types
	public enum DataType
	{
		Unknown,
		Decimal,
		Datetime,
		Binary,
		Boolean,
		Integer,
		BigInteger,
		Text,
		List
	};
}
