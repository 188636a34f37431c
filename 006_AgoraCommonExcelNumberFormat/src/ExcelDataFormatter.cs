using System;

namespace Agora.Common.ExcelNumberFormat
{
	/// <summary>
	/// Ways a format can be displayed.
	/// </summary>
	public enum ExcelFormatDisplayModes
	{
		Default,
		Spread
	}

	public enum ExcelFormatType
	{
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
		DateTime
	}
}
