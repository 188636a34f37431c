using System;

namespace Agora.Common.ExcelNumberFormat
{
	/// <summary>
	/// Ways a format can be displayed.
	/// </summary>
	public enum ExcelFormatDisplayModes
	{
		Default,
		Spread,
		// Names the callers use: the usual display, and text for a formula (no padding markers).
		Normal = Default,
		ConditionalAbsoluted
	}

	public enum ExcelFormatType
	{
		General,
		Unknown,
		Date,
		Number
	}

	/// <summary>
	/// Broad categories a format can fall into.
	/// </summary>
	public enum ExcelDeformattedFormats
	{
		Currency,
		Number,
		Fraction,
		Percentage,
		General,
		Date,
		Time,
		DateTime,
		// Text that is no number or date, and text kept as typed.
		String,
		Text,
		// Names the callers use for the same categories.
		Percent = Percentage,
		Currency1 = Currency,
		Number1 = Number,
		Date1 = Date,
		Date2 = DateTime,
		Date3 = Time,
		// A negative amount in brackets, such as ($12.00).
		Currency2 = 10
	}
}
