using System;
using System.Globalization;

namespace Agora.Common.ExcelNumberFormat
{
	/// <summary>
	/// Reads a value back from text typed or shown in a cell, the way Excel does on entry:
	/// currency, percentages, numbers with separators, fractions, dates and times become numbers or
	/// dates, and the category says which format the text had.
	/// </summary>
	/// <example>
	/// ExcelDeformattedFormats format;
	/// object value = ExcelValueDeformatter.ToValue("$1,234.50", out format); // 1234.5, Currency
	/// </example>
	public class ExcelValueDeformatter
	{
		private static readonly string[] DateFormats = { "d/M/yyyy", "d/M/yy", "d-MMM-yyyy", "d-MMM-yy", "d MMM yyyy", "d-MMM", "MMM-yy", "MMM-yyyy", "yyyy-M-d" };
		private static readonly string[] DateTimeFormats = { "d/M/yyyy H:mm", "d/M/yyyy H:mm:ss", "d/M/yyyy h:mm tt", "yyyy-M-d H:mm", "yyyy-M-d H:mm:ss" };
		private static readonly string[] TimeFormats = { "H:mm", "H:mm:ss", "h:mm tt", "h:mm:ss tt" };

		/// <summary>
		/// Numbers come back as double, dates and times as DateTime; text that is neither comes
		/// back unchanged as String.
		/// </summary>
		public static object ToValue(string value, out ExcelDeformattedFormats format)
		{
			format = ExcelDeformattedFormats.String;
			if (value == null)
				return value;

			string text = value.Trim();
			if (text.Length == 0)
				return value;

			NumberFormatInfo numbers = CultureInfo.CurrentCulture.NumberFormat;
			double number;

			// A plain number keeps the General format.
			if (double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out number))
			{
				format = ExcelDeformattedFormats.General;
				return number;
			}

			if (text.EndsWith("%"))
			{
				if (double.TryParse(text.Substring(0, text.Length - 1).Trim(), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out number))
				{
					format = ExcelDeformattedFormats.Percentage;
					return number / 100;
				}
				return value;
			}

			// Currency: the symbol before or after the amount, a sign on either side of it, or
			// brackets for a negative amount.
			string symbol = numbers.CurrencySymbol;
			if (text.IndexOf(symbol) >= 0 || text.IndexOf('$') >= 0)
			{
				bool bracketed = text.StartsWith("(") && text.EndsWith(")");
				string amount = bracketed ? text.Substring(1, text.Length - 2) : text;
				amount = amount.Replace(symbol, "").Replace("$", "").Trim();
				if (double.TryParse(amount, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out number))
				{
					if (bracketed)
					{
						format = ExcelDeformattedFormats.Currency2;
						return -number;
					}
					format = ExcelDeformattedFormats.Currency;
					return number;
				}
				return value;
			}

			// A number with thousands separators.
			if (double.TryParse(text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out number))
			{
				format = ExcelDeformattedFormats.Number;
				return number;
			}

			// A fraction needs its whole part, as "0 1/2"; "1/2" alone is a date.
			string[] parts = text.Split(' ');
			if (parts.Length == 2 && parts[1].IndexOf('/') > 0)
			{
				string[] fraction = parts[1].Split('/');
				double whole, numerator, denominator;
				if (fraction.Length == 2
					&& double.TryParse(parts[0], NumberStyles.AllowLeadingSign, CultureInfo.CurrentCulture, out whole)
					&& double.TryParse(fraction[0], NumberStyles.None, CultureInfo.CurrentCulture, out numerator)
					&& double.TryParse(fraction[1], NumberStyles.None, CultureInfo.CurrentCulture, out denominator)
					&& denominator != 0)
				{
					format = ExcelDeformattedFormats.Fraction;
					double part = numerator / denominator;
					return whole < 0 || parts[0].StartsWith("-") ? whole - part : whole + part;
				}
			}

			DateTime date;
			if (DateTime.TryParseExact(text, TimeFormats, CultureInfo.CurrentCulture, DateTimeStyles.NoCurrentDateDefault, out date))
			{
				format = ExcelDeformattedFormats.Time;
				return date;
			}
			if (DateTime.TryParseExact(text, DateTimeFormats, CultureInfo.CurrentCulture, DateTimeStyles.None, out date))
			{
				format = ExcelDeformattedFormats.DateTime;
				return date;
			}
			// The culture's own order of day and month first, then the usual written forms.
			if (DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out date)
				|| DateTime.TryParseExact(text, DateFormats, CultureInfo.CurrentCulture, DateTimeStyles.None, out date))
			{
				format = date.TimeOfDay == TimeSpan.Zero ? ExcelDeformattedFormats.Date : ExcelDeformattedFormats.DateTime;
				return date;
			}

			return value;
		}
	}
}
